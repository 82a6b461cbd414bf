' Stand-in for the host modelling tool, which can't run here. It does the host's part and no more:
' it loads a model file into the stand-in repository, loads the add-in FTA.FTASupport, drives it
' through the steps given, closes the file and saves the model back.
'     EAHost.exe MODEL.xml STEP...
' Steps: open N | select ID... | menu | click ITEM | dblclick ID | new ID
Public Module Program

    ' The host is no .NET program, so it runs the add-in where no entry assembly is known.
    <STAThread>
    Public Sub Main(args As String())
        Dim domain As AppDomain = AppDomain.CreateDomain("host")
        domain.SetData("args", args)
        domain.DoCallBack(AddressOf RunInDomain)
    End Sub

    Private Sub RunInDomain()
        Run(AppDomain.CurrentDomain.GetData("args"))
    End Sub

    Public Sub Run(args As String())
        Dim repository As New EA.Repository()
        repository.OpenFile(args(0))
        Dim addIn As New FTA.FTASupport()
        addIn.EA_Connect(repository)
        repository.AddTechnology(addIn.EA_OnInitializeTechnologies(repository))
        addIn.EA_FileOpen(repository)

        Dim i As Integer = 1
        While i < args.Length
            Dim stepName As String = args(i)
            i += 1
            Select Case stepName
                Case "open"
                    repository.OpenDiagram(CInt(args(i)))
                    i += 1
                Case "select"
                    Dim selected As EA.Collection = repository.GetCurrentDiagram().SelectedObjects
                    For n As Short = 0 To CShort(selected.Count - 1)
                        selected.DeleteAt(n, False)
                    Next
                    While i < args.Length AndAlso IsNumeric(args(i))
                        selected.AddNew(args(i), "")
                        i += 1
                    End While
                Case "menu"
                    PrintMenu(addIn, repository)
                Case "click"
                    Dim location As String = If(repository.GetCurrentDiagram() Is Nothing, "MainMenu", "Diagram")
                    addIn.EA_MenuClick(repository, location, "-FTA", args(i))
                    i += 1
                Case "dblclick"
                    Dim guid As String = repository.GetElementByID(CInt(args(i))).ElementGUID
                    Console.WriteLine("dblclick " & args(i) & ": " & addIn.EA_OnContextItemDoubleClicked(repository, guid, EA.ObjectType.otElement))
                    i += 1
                Case "new"
                    Console.WriteLine("new " & args(i) & ": " & addIn.EA_OnPostNewElement(repository, New EA.EventProperties(CInt(args(i)))))
                    i += 1
                Case Else
                    Throw New ArgumentException("Unknown step: " & stepName)
            End Select
        End While

        addIn.EA_FileClose(repository)
        repository.SaveFile()
        Dim diagram As EA.Diagram = repository.GetCurrentDiagram()
        If diagram Is Nothing Then
            Console.WriteLine("current diagram: none")
            Return
        End If
        Console.WriteLine("current diagram: " & diagram.DiagramID)
        Console.WriteLine("selected:" & String.Concat(From o As EA.DiagramObject In diagram.SelectedObjects Select " " & o.ElementID))
    End Sub

    ' Prints the menu as the host builds it: the top entry, then its items with their states.
    Private Sub PrintMenu(addIn As FTA.FTASupport, repository As EA.Repository)
        For Each location As String In {"MainMenu", "TreeView", "Diagram"}
            Dim top As Object = addIn.EA_GetMenuItems(repository, location, "")
            Console.WriteLine(location & ": " & If(top, "(none)"))
            If top Is Nothing Then Continue For
            For Each item As String In addIn.EA_GetMenuItems(repository, location, top)
                Dim enabled As Boolean = False, checked As Boolean = False
                addIn.EA_GetMenuState(repository, location, top, item, enabled, checked)
                Console.WriteLine("  " & item & ": enabled=" & enabled & " checked=" & checked)
            Next
        Next
    End Sub
End Module
