' The rules that the layout and its undo rest on.
<TestFixture>
Public Class LayouterTests

    <Test>
    Public Sub Condition_StandsBesideItsGate()
        ' The gate's only input is centred under it at 1000. The condition stands at the gate's
        ' height, 60 to the right of its right edge, 1090 + 60 = 1150.
        Run(Model("1 event _;2 INHIBITgate -;3 basicfault 1;4 condition 1", "2 1;3 2;2 4 ConditionConnector"), {"open", "1", "select", "1", "click", LAYOUT})
        CollectionAssert.AreEqual({1000, 1090, -380, -440}, Box(3))
        CollectionAssert.AreEqual({1150, 1240, -240, -300}, Box(4))
    End Sub

    <Test>
    Public Sub Refusal_LeavesTheDiagramAsItWas()
        ' All three refusals must leave gate 2 at its starting box 0, 90, -200, -260. They are a
        ' missing width, two selected elements, and a cycle made by relinking element 3's
        ' connector to element 1.
        Dim tree = Model("1 event _ Top;2 ORgate -;3 basicfault 1;4 basicfault 1", "2 1;3 2;4 2", left:=0)
        Dim output = Run(tree, {"open", "1", "select", "1", "click", LAYOUT, "menu"})
        StringAssert.EndsWith("Missing width: 75", Shown(0))
        StringAssert.Contains("Undo Layout: enabled=False", output)
        Run(tree, {"open", "1", "select", "1", "2", "click", LAYOUT})
        CollectionAssert.AreEqual({"FTA: Select exactly one element."}, Shown)
        Run(tree.Replace("client=""3""", "client=""1"""), {"open", "1", "select", "1", "click", LAYOUT})
        CollectionAssert.AreEqual({"FTA: The tree has a cycle at: Top"}, Shown)
        CollectionAssert.AreEqual({0, 90, -200, -260}, Box(2))
    End Sub

    <Test>
    Public Sub UndoAnsweredNo_KeepsTheLayout()
        ' Answering No keeps the laid-out gate at -240 and leaves Undo enabled.
        Dim output = Run(Model("1 event _;2 ORgate -;3 basicfault 1", "2 1;3 2"),
                         {"open", "1", "select", "1", "click", LAYOUT, "click", UNDO, "menu"}, Nothing, Answer("No"))
        CollectionAssert.AreEqual({1000, 1090, -240, -300}, Box(2))
        StringAssert.Contains("Undo Layout: enabled=True", output)
    End Sub
End Class
