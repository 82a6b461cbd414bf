' Runs the host example (stubs/EAHost) on a model that the test writes, and answers each message
' box or dialog in turn from a WinForms timer on the test's thread.
Friend Module TestHost
    Friend Const CALCULATE As String = "Calculate Probability"
    Friend Const LAYOUT As String = "Auto Layout"
    Friend Const UNDO As String = "Undo Layout"
    Friend Const FIT As String = "Use FIT Values"
    Friend Const ABOUT As String = "About FTA"

    ' What each message box or dialog of the last run showed, in turn.
    Friend Shown As New List(Of String)
    Friend ReadOnly ModelPath As String = Path.Combine(Path.GetTempPath(), "fta-tests.xml")

    ' elements: "id stereotype NUMBER [name]" each, NUMBER "-" for no tag and "_" for an empty one;
    ' connectors: "client supplier [stereotype]" each; diagrams: "id:element element ..." each, all
    ' FTA diagrams (by default diagram 1 with every element). Objects are stacked at x left..left+90.
    Friend Function Model(elements As String, connectors As String, Optional diagrams As String = Nothing, Optional left As Integer = 1000) As String
        Dim root As XElement = <model libraryVersion="1558" disabledTechnologies=""/>
        Dim ids As New List(Of String)
        For Each e In Items(elements)
            Dim element As XElement = <element id=<%= e(0) %> guid=<%= "{G" & e(0) & "}" %> type="Action" stereotype=<%= e(1) %> name=<%= If(e.Length > 3, e(3), "") %> alias=""/>
            If e(2) <> "-" Then element.Add(<tag name="NUMBER" value=<%= e(2).Replace("_", "") %>/>)
            root.Add(element)
            ids.Add(e(0))
        Next
        Dim connectorList = Items(connectors)
        For i As Integer = 0 To connectorList.Count - 1
            Dim c = connectorList(i)
            root.Add(<connector id=<%= i + 1 %> stereotype=<%= If(c.Length > 2, c(2), "Connector") %> client=<%= c(0) %> supplier=<%= c(1) %>>
                          <tag name="_linestyle" value="treeV"/>
                      </connector>)
        Next
        For Each d In Items(If(diagrams, "1:" & String.Join(" ", ids)).Replace(":", " "))
            Dim diagram As XElement = <diagram id=<%= d(0) %> styleEx="MDGDgm=FTA::FTA;"/>
            For n As Integer = 1 To d.Length - 1
                diagram.Add(<object element=<%= d(n) %> left=<%= left %> right=<%= left + 90 %> top=<%= -100 * n %> bottom=<%= -100 * n - 60 %>/>)
            Next
            For i As Integer = 0 To connectorList.Count - 1
                If d.Skip(1).Contains(connectorList(i)(0)) And d.Skip(1).Contains(connectorList(i)(1)) Then diagram.Add(<link connector=<%= i + 1 %> path=""/>)
            Next
            root.Add(diagram)
        Next
        Return root.ToString()
    End Function

    Private Function Items(spec As String) As List(Of String())
        Return (From item In spec.Split(";"c) Where item.Trim() <> "" Select item.Trim().Split(" "c)).ToList()
    End Function

    ' Runs the host example's steps on the model and returns what it printed.
    Friend Function Run(model As String, steps As String(), ParamArray answers As Action(Of Form)()) As String
        File.WriteAllText(ModelPath, model)
        Shown.Clear()
        Dim pending As New Queue(Of Action(Of Form))(answers)
        Dim answered As New HashSet(Of Form)
        Dim output As New StringWriter()
        Dim console As TextWriter = System.Console.Out
        Using timer As New Timer With {.Interval = 50}
            AddHandler timer.Tick,
                Sub()
                    answered.RemoveWhere(Function(f) Not f.Visible)
                    For Each box As Form In Application.OpenForms.Cast(Of Form).ToList()
                        If Not box.Visible OrElse Not answered.Add(box) Then Continue For
                        Shown.Add(Describe(box))
                        Dim answer As Action(Of Form) = If(pending.Count > 0, pending.Dequeue(), Nothing)
                        If answer Is Nothing Then box.Close() Else answer(box)
                    Next
                End Sub
            timer.Start()
            System.Console.SetOut(output)
            Try
                EAHost.Program.Run(New String() {ModelPath}.Concat(steps).ToArray())
            Finally
                System.Console.SetOut(console)
            End Try
        End Using
        Return output.ToString()
    End Function

    ' Sets the named controls ("name=value"; a CheckBox takes True or False), then presses the button.
    Friend Function Answer(button As String, ParamArray fields As String()) As Action(Of Form)
        Return Sub(box)
                   For Each field In fields
                       Dim pair = field.Split("="c)
                       Dim control = box.Controls.Find(pair(0), True)(0)
                       If TypeOf control Is CheckBox Then CType(control, CheckBox).Checked = CBool(pair(1)) Else control.Text = pair(1)
                   Next
                   Controls(box).OfType(Of Button).First(Function(b) b.Text.Replace("&", "") = button).PerformClick()
               End Sub
    End Function

    ' A message box's title and text, or a dialog's title and its controls' values.
    Private Function Describe(box As Form) As String
        Dim text = box.GetType().GetField("msgbox_text", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance)
        If text IsNot Nothing Then Return box.Text & ": " & text.GetValue(box)
        Return box.Text & ": " & String.Join(", ", From c In Controls(box) Where c.Name <> "" Select c.Name & "=" & If(TypeOf c Is CheckBox, CType(c, CheckBox).Checked, c.Text))
    End Function

    Private Function Controls(parent As Control) As IEnumerable(Of Control)
        Return parent.Controls.Cast(Of Control).SelectMany(Function(c) {c}.Concat(Controls(c)))
    End Function

    Friend Function Element(id As Integer) As XElement
        Return XElement.Load(ModelPath).<element>.First(Function(e) e.@id = CStr(id))
    End Function

    Friend Function Tag(id As Integer, name As String) As String
        Return Element(id).<tag>.Where(Function(t) t.@name = name).Select(Function(t) t.@value).FirstOrDefault()
    End Function

    ' left, right, top and bottom of the element's object on diagram 1.
    Friend Function Box(id As Integer) As Integer()
        Dim o = XElement.Load(ModelPath).<diagram>.First().<object>.First(Function(e) e.@element = CStr(id))
        Return {CInt(o.@left), CInt(o.@right), CInt(o.@top), CInt(o.@bottom)}
    End Function
End Module
