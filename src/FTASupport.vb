' Acts as the Enterprise Architect add-in class for fault tree analysis diagrams, registered under
' a COM ProgId so EA can call its event methods. EA_Connect and EA_FileOpen can set the shared
' _disabled flag, and once it is set the later callbacks do little or nothing. EA_FileOpen stores
' the repository in Common.g_rep and creates the Layouter that the menu methods use, so it must
' run before any menu state or click is handled. Double-clicking an FTA element opens a dialog
' that rewrites its stereotype, name and tagged values. Transfer marks can jump to a matching mark
' on another diagram, found by direct SQL on the repository tables.
Imports System.Windows.Forms

<System.Runtime.InteropServices.ProgId("FTA.FTASupport")> _
Public Class FTASupport

    ''' <summary>
    ''' Set when the library is too old or the FTA technology is not enabled; no shown code clears
    ''' it again.
    ''' </summary>
    Private _disabled As Boolean
    ''' <summary>
    ''' Created anew on each EA_FileOpen and cleared on close; it holds the layout undo state that
    ''' the Undo menu item checks.
    ''' </summary>
    Private _layouter As Layouter

    ' Called before the Add-Ins main UI is displayed
    Public Sub EA_Connect(ByRef Repository As EA.Repository)
        ' Japanese culture is left as is; every other culture is forced to English, so resource
        ' strings such as menu names come from one of those two resource sets.
        Select Case My.Application.UICulture.Name
            Case "ja-JP"
            Case Else
                My.Application.ChangeUICulture("en")
        End Select

        ' Exit Sub skips the settings upgrade, so a disabled add-in leaves saved settings
        ' untouched.
        If (Repository.LibraryVersion < 1400) Then
            MsgBox(My.Resources.MSG_NECESSARYADDINVERSION, vbCritical, My.Resources.TITLE_MESSAGEBOX)
            _disabled = True
            Exit Sub
        End If

        ' Upgrade carries user settings over from a previous install; FITmode is then reset, so
        ' the probability toggle always starts off in each session.
        My.Settings.Upgrade()
        My.Settings.FITmode = False
        My.Settings.Save()
    End Sub

    'Called Before EA starts to check Add-In Exists
    'Nothing will happen until this Function is implemented and returns a valid value
    Public Function EA_OnInitializeTechnologies(ByRef Repository As EA.Repository)
        ' An empty string hands EA no technology definition while the add-in is disabled.
        If _disabled Then Return ""
        Return My.Resources.FTA_Tech
    End Function

    'Called when user opens project in Enterprise Architect
    Public Sub EA_FileOpen(ByRef repository As EA.Repository)
        If Not _disabled _
        And Not repository.IsTechnologyEnabled("FTA") Then
            MsgBox(My.Resources.MSG_NOTACTIVATED, vbCritical, My.Resources.TITLE_MESSAGEBOX)
            _disabled = True
        End If

        ' These two steps run even when the add-in is disabled, so g_rep and _layouter exist for
        ' any later callback.
        Common.g_rep = repository
        _layouter = New Layouter()
    End Sub

    'Called when user closes the project in Enterprise Architect
    Public Sub EA_FileClose(ByRef repository As EA.Repository)
        ' g_rep is cleared before the disabled check, so it never outlives the open project.
        Common.g_rep = Nothing
        If _disabled Then Return
        If _layouter Is Nothing Then Return
        _layouter.Clear()
    End Sub

    ''' <summary>
    ''' EA first calls with an empty MenuName and gets back "-FTA", a submenu name; EA then calls
    ''' again with "-FTA" to get its items. Diagrams get four items, other places outside the tree
    ''' view get only About.
    ''' </summary>
    Public Function EA_GetMenuItems(ByRef Repository As EA.Repository, _
                                    ByVal MenuLocation As String, _
                                    ByVal MenuName As String) As Object

        If MenuLocation = "TreeView" Then Return Nothing ' ツリービュー上では非表示

        If MenuName = "-FTA" Then

            If MenuLocation = "Diagram" Then Return {My.Resources.MENU_CALCULATE, My.Resources.MENU_AUTOLAYOUT, My.Resources.MENU_UNDOLAYOUT, My.Resources.MENU_PROBABILITY_OVER_1} ' ダイアグラムの場合

            Return {My.Resources.MENU_ABOUT} ' それ以外の場合

        End If

        Return "-FTA"
    End Function

    Public Sub EA_GetMenuState(ByRef Repository As EA.Repository, _
                               ByVal MenuLocation As String, _
                               ByVal MenuName As String, _
                               ByVal ItemName As String, _
                               ByRef IsEnabled As Boolean, _
                               ByRef IsChecked As Boolean)

        ' Each Exit Sub below leaves the item greyed out; only a case that falls through to the
        ' end enables it, for example About, which has no case.
        IsEnabled = False ' 一端無効にする
        If _disabled Then Exit Sub
        ' An empty connection string means no project is open.
        If Repository.ConnectionString = "" Then Exit Sub

        Select Case ItemName
            Case My.Resources.MENU_CALCULATE, My.Resources.MENU_AUTOLAYOUT
                If Repository.GetCurrentDiagram Is Nothing Then Exit Sub
            Case My.Resources.MENU_UNDOLAYOUT
                ' Undo is enabled only when the layouter reports a layout it can roll back.
                If Not _layouter.IsUndoable Then Exit Sub
            Case My.Resources.MENU_PROBABILITY_OVER_1
                ' The check mark mirrors the saved FITmode; this item stays enabled.
                IsChecked = My.Settings.FITmode
        End Select

        IsEnabled = True ' ここまでに処理されていない場合は有効にする
    End Sub

    Public Sub EA_MenuClick(ByRef Repository As EA.Repository, _
                            ByVal MenuLocation As String, _
                            ByVal MenuName As String, _
                            ByVal ItemName As String)

        ' Any error in a handler jumps to Err_ and is shown with its description instead of
        ' reaching EA.
        On Error GoTo Err_

        If _disabled Then Exit Sub

        Select Case ItemName
            Case My.Resources.MENU_CALCULATE
                ' A new Calculator is built on every click, so no calculation state carries over
                ' between clicks.
                Dim calculator As New Calculator()

                calculator.CalculateProbability()

            Case My.Resources.MENU_AUTOLAYOUT
                _layouter.AutoLayout()

            Case My.Resources.MENU_UNDOLAYOUT
                _layouter.UndoLayout()

            Case My.Resources.MENU_ABOUT
                Dim aboutBox As New MyAboutBox()
                aboutBox.ShowDialog()
            Case My.Resources.MENU_PROBABILITY_OVER_1
                ' The new value is saved at once, so EA_GetMenuState shows the changed check mark
                ' on the next menu open.
                My.Settings.FITmode = Not My.Settings.FITmode
                My.Settings.Save()
        End Select

        Exit Sub
Err_:
        MsgBox(My.Resources.MSG_INTERNALERROR + vbCrLf + Err.Description, vbCritical, My.Resources.TITLE_MESSAGEBOX)
    End Sub

    'Notify Add-Ins that something has happened in the repository
    'Return "True" if an action should not be performed
    Public Function EA_OnPostNewElement(ByRef Repository As EA.Repository, ByVal Info As EA.EventProperties) As Boolean
        If _disabled Then Return False
        ' The handler is set up only after the disabled check, so a disabled add-in returns False
        ' without touching the repository.
        On Error GoTo Err_

        ' Return - if not in an FTA diagram
        Dim diagram As EA.Diagram = Repository.GetCurrentDiagram
        If diagram Is Nothing Then Return False
        ' An FTA diagram is recognised by the MDG type name inside its StyleEx text.
        If Not diagram.StyleEx.Contains(My.Resources.STRING_MDGTYPENAME) Then Return False

        ' Make the Action Element Name Blank even if the name is no-null default
        Dim elem As EA.Element = Repository.GetElementByID(Info.Get(0).Value)
        If elem.Type <> "Action" Then Return False

        ' Gate and transfer stereotypes get their default name cleared; other Action elements keep
        ' their name, but both branches still return True.
        If elem.Stereotype = "ANDgate" Or _
            elem.Stereotype = "ORgate" Or _
            elem.Stereotype = "INHIBITgate" Or _
            elem.Stereotype = "transfer" Then
            ' Already FTA-GATES
            elem.Name = ""
            elem.Update()

            Return True
        Else
            Return True
        End If


        Exit Function
Err_:
        ' The error path reports the problem and returns False.
        MsgBox(My.Resources.MSG_INTERNALERROR + vbCrLf + Err.Description, vbCritical, My.Resources.TITLE_MESSAGEBOX)

        Return False
    End Function

    ' Notifies Add-Ins that the user has double-clicked on an element in the Model View (Project Browser) 
    ' Return True if the Add-In is handling the Model View element
    Public Function EA_OnContextItemDoubleClicked(ByRef Repository As EA.Repository, ByVal GUID As String, ByVal ot As EA.ObjectType) As Boolean
        If _disabled Then Return False
        On Error GoTo Err_

        ' Return - if Not an Element
        If ot <> EA.ObjectType.otElement Then Return False

        Dim elem As EA.Element = Repository.GetElementByGuid(GUID)
        ' Each handled stereotype opens its own dialog and the method returns True; any other
        ' stereotype returns False.
        Select Case elem.Stereotype
            Case "ANDgate", "ORgate"
                ShowGateDialog(elem)
            Case "event", "normalevent", "basicfault", "undevelopedfault", "condition"
                ShowEventDialog(elem)
            Case "INHIBITgate"
                ShowNameOnlyDialog(elem)
            Case "transfer"
                MoveOrShowTransferDialog(elem)
            Case Else
                Return False
        End Select
        Return True

        Exit Function
Err_:
        MsgBox(My.Resources.MSG_INTERNALERROR + vbCrLf + Err.Description, vbCritical, My.Resources.TITLE_MESSAGEBOX)

        Return False
    End Function

    ' Get the TaggedValue
    Private Function GetTag(ByRef elem As EA.Element, ByVal tagName As String) As String
        ' A missing tag and a tag with an empty value both come back as "", so callers cannot tell
        ' them apart.
        Dim res As EA.TaggedValue
        res = elem.TaggedValues.GetByName(tagName)
        If Not res Is Nothing Then
            Return res.Value
        Else
            Return ""
        End If
    End Function

    'Set the TaggedValue
    Private Sub UpdateTag(ByRef elem As EA.Element, ByVal tagName As String, ByVal value As String)
        Dim res As EA.TaggedValue
        res = elem.TaggedValues.GetByName(tagName)

        ' A missing tag is created with an empty type, so after this call the tag always exists
        ' with the given value.
        If res Is Nothing Then
            res = elem.TaggedValues.AddNew(tagName, "")
        End If

        res.Value = value
        res.Update()
    End Sub

    ' Return the Type Name
    Private Function GetTypeName(ByVal stereotype As String) As String
        ' Maps a stereotype to its localized display name; GetStereotypeName is the reverse, and
        ' "ORgate" goes to ELEMENTTYPE_ORGATE and back. Unknown input gives "".
        Select Case stereotype
            Case "ANDgate"
                Return My.Resources.ELEMENTTYPE_ANDGATE
            Case "ORgate"
                Return My.Resources.ELEMENTTYPE_ORGATE
            Case "INHIBITgate"
                Return My.Resources.ELEMENTTYPE_INHIBITGATE
            Case "event"
                Return My.Resources.ELEMENTTYPE_INTERMEDIATEEVENT
            Case "normalevent"
                Return My.Resources.ELEMENTTYPE_EXTERNALEVENT
            Case "basicfault"
                Return My.Resources.ELEMENTTYPE_BASICEVENT
            Case "undevelopedfault"
                Return My.Resources.ELEMENTTYPE_UNDEVELOPEDEVENT
            Case "condition"
                Return My.Resources.ELEMENTTYPE_CONDITION
            Case "transfer"
                Return My.Resources.ELEMENTTYPE_TRANSFER
        End Select
        Return ""
    End Function

    ' Convert localed type name to stereo-type
    Private Function GetStereotypeName(ByVal stereotype As String) As String
        ' Combo text that matches none of these names gives "", and the dialogs then write that
        ' empty stereotype onto the element.
        Select Case stereotype
            Case My.Resources.ELEMENTTYPE_ANDGATE
                Return "ANDgate"
            Case My.Resources.ELEMENTTYPE_ORGATE
                Return "ORgate"
            Case My.Resources.ELEMENTTYPE_INHIBITGATE
                Return "INHIBITgate"
            Case My.Resources.ELEMENTTYPE_INTERMEDIATEEVENT
                Return "event"
            Case My.Resources.ELEMENTTYPE_EXTERNALEVENT
                Return "normalevent"
            Case My.Resources.ELEMENTTYPE_BASICEVENT
                Return "basicfault"
            Case My.Resources.ELEMENTTYPE_UNDEVELOPEDEVENT
                Return "undevelopedfault"
            Case My.Resources.ELEMENTTYPE_CONDITION
                Return "condition"
            Case My.Resources.ELEMENTTYPE_TRANSFER
                Return "transfer"
        End Select
        Return ""
    End Function


    ' Move Another TRANSFER MARK
    Private Function MoveAnotherTransferMark(ByRef elem As EA.Element) As Boolean
        ' A blank name has nothing to match, so it counts as done and no message is shown.
        If Trim(elem.Name) = "" Then Return True

        Dim dgmID As Long = 0
        ' dgmID comes back ByRef holding the diagram where the partner mark was found.
        Dim otherTransferID As Long = GetRelatedTransferMark(elem, dgmID)

        ' Zero means no partner element; the second branch means a partner was found but with no
        ' diagram to open.
        If otherTransferID = 0 Then
            MsgBox(My.Resources.MSG_NOTFOUNDTRANSFER, vbExclamation, My.Resources.TITLE_MESSAGEBOX)
            Return False
        ElseIf Not otherTransferID = 0 And dgmID = 0 Then
            MsgBox(My.Resources.MSG_NOTFUONDTRANSFERINDIAGRAM, vbExclamation, My.Resources.TITLE_MESSAGEBOX)
            Return False
        End If

        On Error GoTo Err_
        ' Opens the partner's diagram, drops the current selection and selects the partner object
        ' there.
        Common.g_rep.OpenDiagram(CInt(dgmID))
        Dim diagram As EA.Diagram
        diagram = Common.g_rep.GetDiagramByID(CInt(dgmID))
        Dim selObjs As EA.Collection = diagram.SelectedObjects
        If selObjs.Count > 0 Then
            Dim i As Integer
            For i = 0 To selObjs.Count - 1
                selObjs.DeleteAt(CShort(i), False)
            Next
        End If
        diagram.SelectedObjects.AddNew(CStr(otherTransferID), "")

' Success falls through into Err_ as well, so this returns True whether or not an error happened,
' and no message is shown.
Err_:
        Return True
    End Function

    ' Get Related Transfer Mark
    Private Function GetRelatedTransferMark(ByRef elem As EA.Element, ByRef dgmID As Long) As Long
        ' The first query, using the current diagram's ID, looks for this same element placed on a
        ' different diagram. If that finds nothing, dgmID is reset to 0 and the second query looks
        ' for any other transfer Action with the same name.
        Dim dgm As EA.Diagram = Common.g_rep.GetCurrentDiagram()
        If Not dgm Is Nothing Then dgmID = dgm.DiagramID
        If dgmID <> 0 Then
            Dim id As Integer = CInt(GetIDsOfTransfer(elem, dgmID))
            If id <> 0 And dgmID <> 0 Then Return id
        End If
        dgmID = 0
        Return GetIDsOfTransfer(elem, dgmID)
    End Function


    ' Get Transfer ID
    Private Function GetIDsOfTransfer(ByRef elem As EA.Element, ByRef dgmID As Long) As Long
        ' Single quotes in the name are doubled so the name stays one SQL string literal; the join
        ' with t_diagramobjects limits matches to elements placed on some diagram.
        Dim sql As String
        sql = "SELECT t_object.Object_ID As OID, t_diagramobjects.Diagram_ID As DID FROM t_object,t_diagramobjects " & _
                "WHERE t_diagramobjects.Object_ID = t_object.Object_ID " & _
                  "AND t_object.Name = '" & Replace(elem.Name, "'", "''") & "' " & _
                  "AND t_object.Stereotype = 'transfer' " & _
                  "AND t_object.Object_Type = 'Action' "
        If dgmID <> 0 Then
            sql = sql & "AND t_object.Object_ID = " & elem.ElementID & " " & _
                        "AND NOT t_diagramobjects.Diagram_ID = " & dgmID & ";"
        Else
            sql = sql & "AND NOT t_object.Object_ID = " & elem.ElementID & ";"
        End If

        Dim ret As String = Common.g_rep.SQLQuery(sql)
        ' Only the first OID and DID in the result text are read; with no rows both come back 0.
        dgmID = GetParam(ret, "DID")

        Return GetParam(ret, "OID")
    End Function

    ' Get Param from SQL Query Result
    Private Function GetParam(ByVal source As String, ByVal tagname As String) As Integer
        ' Reads the first value between <tag> and </tag>. With "<OID>42</OID>", size is 5 and the
        ' value starts at p1+5 with length p2-p1-5, giving 42; an absent tag gives 0.
        Dim p1 As Integer = InStr(source, "<" & tagname & ">")
        If p1 > 0 Then
            Dim p2 As Integer = InStr(source, "</" & tagname & ">")
            Dim size As Integer = Len(tagname) + 2
            Return CInt(Mid(source, p1 + size, p2 - p1 - size))
        Else
            Return 0
        End If
    End Function

    ' Save the Current Diagram 
    Private Sub SaveCurrentDiagram()
        ' Each dialog calls this after OK and before changing the element, so the open diagram is
        ' saved first.
        Dim dgm As EA.Diagram = Common.g_rep.GetCurrentDiagram
        If dgm Is Nothing Then Return
        Common.g_rep.SaveDiagram(dgm.DiagramID)
    End Sub

    ' Show GATE Dialog
    Private Sub ShowGateDialog(ByRef elem As EA.Element)
        Dim dlg As New GateDialog()

        ' Any value other than "Yes", including a missing tag, leaves the box unchecked.
        If GetTag(elem, "showMark") = "Yes" Then
            dlg.CheckBoxShow.Checked = True
        Else
            dlg.CheckBoxShow.Checked = False
        End If
        dlg.ComboBoxType.Text = GetTypeName(elem.Stereotype)
        dlg.Text = dlg.ComboBoxType.Text

        If dlg.ShowDialog <> DialogResult.OK Then Return

        SaveCurrentDiagram()

        With elem
            .Stereotype = GetStereotypeName(dlg.ComboBoxType.Text)
            .StereotypeEx = GetStereotypeName(dlg.ComboBoxType.Text)
            ' Gates carry no name; the combo box can turn one gate kind into another.
            .Name = ""
            .Update()
        End With
        ' The tag collection is refreshed after Update so that UpdateTag's lookup sees the
        ' element's current tags.
        elem.TaggedValues.Refresh()


        If dlg.CheckBoxShow.Checked Then
            UpdateTag(elem, "showMark", "Yes")
        Else
            UpdateTag(elem, "showMark", "No")
        End If

        ' Tells EA the element changed so its display is refreshed.
        Common.g_rep.AdviseElementChange(elem.ElementID)

    End Sub

    ' Show Event Dialog
    Private Sub ShowEventDialog(ByRef elem As EA.Element)
        Dim dlg As New EventDialog()
        dlg.Text = Me.GetTypeName(elem.Stereotype) + " : " + elem.Name
        dlg.TextBoxName.Text = elem.Name
        dlg.TextBoxINDEX.Text = GetTag(elem, "INDEX")
        dlg.TextBoxNUMBER.Text = GetTag(elem, "NUMBER")
        dlg.ComboBoxType.Text = GetTypeName(elem.Stereotype)

        If dlg.ShowDialog <> DialogResult.OK Then Return

        SaveCurrentDiagram()

        With elem
            .Name = dlg.TextBoxName.Text
            ' The alias is the name with line breaks removed; for example "Pump" CRLF "fails"
            ' becomes "Pumpfails".
            .Alias = Replace(dlg.TextBoxName.Text, vbCrLf, "")
            .Stereotype = GetStereotypeName(dlg.ComboBoxType.Text)
            .StereotypeEx = GetStereotypeName(dlg.ComboBoxType.Text)
            .Update()
        End With
        elem.TaggedValues.Refresh()

        UpdateTag(elem, "INDEX", dlg.TextBoxINDEX.Text)
        UpdateTag(elem, "NUMBER", dlg.TextBoxNUMBER.Text)

        Common.g_rep.AdviseElementChange(elem.ElementID)

    End Sub

    ' Show Name Only Dialog
    Private Sub ShowNameOnlyDialog(ByRef elem As EA.Element)
        Dim dlg As New NameDialog()

        dlg.Text = My.Resources.TITLE_ENTERNAME + elem.Name
        dlg.TextBoxName.Text = elem.Name

        If dlg.ShowDialog <> DialogResult.OK Then Return

        SaveCurrentDiagram()
        ' Only the name changes here; no tags are written and no change notice is sent.
        elem.Name = dlg.TextBoxName.Text
        elem.Update()
    End Sub

    ' Show Move or show Transfer Dialog
    Private Sub MoveOrShowTransferDialog(ByRef elem As EA.Element)

        ' Only Alt on its own jumps straight to the partner mark; Alt with Shift or Ctrl opens the
        ' dialog instead.
        If (System.Windows.Forms.Control.ModifierKeys = Keys.Alt) Then
            MoveAnotherTransferMark(elem)
            Return
        End If

        Dim dlg As New TransferDialog()

        dlg.Text = My.Resources.ELEMENTTYPE_TRANSFER + " : " + elem.Name
        dlg.TextBoxName.Text = elem.Name

        ' Cancel leaves without changes. OK saves the name and exits. Retry saves the name and
        ' then tries the jump; if the jump returns False, for example when no partner is found,
        ' the dialog is shown again.
        Do
            Dim ret = dlg.ShowDialog
            If ret = DialogResult.Cancel Then Exit Do

            SaveCurrentDiagram()
            elem.Name = dlg.TextBoxName.Text
            elem.Update()
            If ret <> DialogResult.Retry OrElse _
                    MoveAnotherTransferMark(elem) Then Exit Do

        Loop
    End Sub
End Class
