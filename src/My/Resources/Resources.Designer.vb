Option Strict On
Option Explicit On


Namespace My.Resources
    
    <Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Resources.Tools.StronglyTypedResourceBuilder", "4.0.0.0"),  _
     Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
     Global.System.Runtime.CompilerServices.CompilerGeneratedAttribute(),  _
     Global.Microsoft.VisualBasic.HideModuleNameAttribute()>  _
    Friend Module Resources
        
        Private resourceMan As Global.System.Resources.ResourceManager
        
        Private resourceCulture As Global.System.Globalization.CultureInfo
        
        '<summary>
        '  Returns the cached ResourceManager instance used by this class.
        '</summary>
        <Global.System.ComponentModel.EditorBrowsableAttribute(Global.System.ComponentModel.EditorBrowsableState.Advanced)>  _
        Friend ReadOnly Property ResourceManager() As Global.System.Resources.ResourceManager
            Get
                If Object.ReferenceEquals(resourceMan, Nothing) Then
                    Dim temp As Global.System.Resources.ResourceManager = New Global.System.Resources.ResourceManager("FTA.Resources", GetType(Resources).Assembly)
                    resourceMan = temp
                End If
                Return resourceMan
            End Get
        End Property
        
        '<summary>
        '  Overrides the current thread's CurrentUICulture property for all
        '  resource lookups using this strongly typed resource class.
        '</summary>
        <Global.System.ComponentModel.EditorBrowsableAttribute(Global.System.ComponentModel.EditorBrowsableState.Advanced)>  _
        Friend Property Culture() As Global.System.Globalization.CultureInfo
            Get
                Return resourceCulture
            End Get
            Set
                resourceCulture = value
            End Set
        End Property
        
        Friend ReadOnly Property ELEMENTTYPE_ANDGATE() As String
            Get
                Return ResourceManager.GetString("ELEMENTTYPE_ANDGATE", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property ELEMENTTYPE_BASICEVENT() As String
            Get
                Return ResourceManager.GetString("ELEMENTTYPE_BASICEVENT", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property ELEMENTTYPE_CONDITION() As String
            Get
                Return ResourceManager.GetString("ELEMENTTYPE_CONDITION", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property ELEMENTTYPE_EXTERNALEVENT() As String
            Get
                Return ResourceManager.GetString("ELEMENTTYPE_EXTERNALEVENT", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property ELEMENTTYPE_INHIBITGATE() As String
            Get
                Return ResourceManager.GetString("ELEMENTTYPE_INHIBITGATE", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property ELEMENTTYPE_INTERMEDIATEEVENT() As String
            Get
                Return ResourceManager.GetString("ELEMENTTYPE_INTERMEDIATEEVENT", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property ELEMENTTYPE_ORGATE() As String
            Get
                Return ResourceManager.GetString("ELEMENTTYPE_ORGATE", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property ELEMENTTYPE_TRANSFER() As String
            Get
                Return ResourceManager.GetString("ELEMENTTYPE_TRANSFER", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property ELEMENTTYPE_UNDEVELOPEDEVENT() As String
            Get
                Return ResourceManager.GetString("ELEMENTTYPE_UNDEVELOPEDEVENT", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property FTA_Tech() As String
            Get
                Return ResourceManager.GetString("FTA_Tech", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property LABEL_VERSION() As String
            Get
                Return ResourceManager.GetString("LABEL_VERSION", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property LABEL_VERSIONINFO() As String
            Get
                Return ResourceManager.GetString("LABEL_VERSIONINFO", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property MENU_ABOUT() As String
            Get
                Return ResourceManager.GetString("MENU_ABOUT", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property MENU_AUTOLAYOUT() As String
            Get
                Return ResourceManager.GetString("MENU_AUTOLAYOUT", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property MENU_CALCULATE() As String
            Get
                Return ResourceManager.GetString("MENU_CALCULATE", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property MENU_PROBABILITY_OVER_1() As String
            Get
                Return ResourceManager.GetString("MENU_PROBABILITY_OVER_1", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property MENU_UNDOLAYOUT() As String
            Get
                Return ResourceManager.GetString("MENU_UNDOLAYOUT", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property MSG_CANTUSEFEATURE() As String
            Get
                Return ResourceManager.GetString("MSG_CANTUSEFEATURE", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property MSG_CHANGEPROBERBILITY() As String
            Get
                Return ResourceManager.GetString("MSG_CHANGEPROBERBILITY", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property MSG_COMPLETECALCULATE() As String
            Get
                Return ResourceManager.GetString("MSG_COMPLETECALCULATE", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property MSG_CONFIRMUNDO_1() As String
            Get
                Return ResourceManager.GetString("MSG_CONFIRMUNDO_1", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property MSG_CONFIRMUNDO_2() As String
            Get
                Return ResourceManager.GetString("MSG_CONFIRMUNDO_2", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property MSG_FOUNDCIRCULATION() As String
            Get
                Return ResourceManager.GetString("MSG_FOUNDCIRCULATION", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property MSG_INTERNALERROR() As String
            Get
                Return ResourceManager.GetString("MSG_INTERNALERROR", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property MSG_LAYOUTFINISHED() As String
            Get
                Return ResourceManager.GetString("MSG_LAYOUTFINISHED", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property MSG_NECESSARYADDINVERSION() As String
            Get
                Return ResourceManager.GetString("MSG_NECESSARYADDINVERSION", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property MSG_NOSPACE_1() As String
            Get
                Return ResourceManager.GetString("MSG_NOSPACE_1", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property MSG_NOSPACE_2() As String
            Get
                Return ResourceManager.GetString("MSG_NOSPACE_2", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property MSG_NOSPACE_3() As String
            Get
                Return ResourceManager.GetString("MSG_NOSPACE_3", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property MSG_NOTACTIVATED() As String
            Get
                Return ResourceManager.GetString("MSG_NOTACTIVATED", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property MSG_NOTFOUNDTRANSFER() As String
            Get
                Return ResourceManager.GetString("MSG_NOTFOUNDTRANSFER", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property MSG_NOTFUONDTRANSFERINDIAGRAM() As String
            Get
                Return ResourceManager.GetString("MSG_NOTFUONDTRANSFERINDIAGRAM", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property MSG_NOTSPECIFIEDPROBERBILITY() As String
            Get
                Return ResourceManager.GetString("MSG_NOTSPECIFIEDPROBERBILITY", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property MSG_OPENDIAGRAM() As String
            Get
                Return ResourceManager.GetString("MSG_OPENDIAGRAM", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property MSG_PROBERBILITYERROR() As String
            Get
                Return ResourceManager.GetString("MSG_PROBERBILITYERROR", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property MSG_SELECTTARGETOBJECT() As String
            Get
                Return ResourceManager.GetString("MSG_SELECTTARGETOBJECT", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property MSG_TARGETTYPE() As String
            Get
                Return ResourceManager.GetString("MSG_TARGETTYPE", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property STRING_MDGTYPENAME() As String
            Get
                Return ResourceManager.GetString("STRING_MDGTYPENAME", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property TITLE_ENTERNAME() As String
            Get
                Return ResourceManager.GetString("TITLE_ENTERNAME", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property TITLE_MESSAGEBOX() As String
            Get
                Return ResourceManager.GetString("TITLE_MESSAGEBOX", resourceCulture)
            End Get
        End Property
    End Module
End Namespace
