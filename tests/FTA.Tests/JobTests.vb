' One test for each job in JOBS.md, run through the host example.
<TestFixture>
Public Class JobTests
    ''' <summary>
    ''' Links read child then parent: Top(1) ← OR(2) ← A(3, 0.1) and B(4). B ← AND(5) ← C(6, 0.5)
    ''' and D(7, 0.4).
    ''' </summary>
    Friend Const Tree As String = "1 event _ Top;2 ORgate -;3 basicfault 0.1 A;4 event _ B;5 ANDgate -;6 basicfault 0.5 C;7 basicfault 0.4 D"
    Friend Const Links As String = "2 1;3 2;4 2;5 4;6 5;7 5"

    <Test>
    Public Sub Connect_HandsTheFtaTechnologyToTheHost()
        ' Under fr-FR the add-in switches the UI culture to English and shows nothing. This
        ' differs from ja-JP in AddInTests, which is kept.
        Threading.Thread.CurrentThread.CurrentUICulture = New Globalization.CultureInfo("fr-FR")
        Dim output = Run(Model(Tree, Links), {"menu"})
        CollectionAssert.IsEmpty(Shown)
        StringAssert.StartsWith("en", Threading.Thread.CurrentThread.CurrentUICulture.Name)
        StringAssert.Contains("About FTA: enabled=True", output)
        ' After the replacement the add-in reports the tool as too old and disables its items.
        output = Run(Model(Tree, Links).Replace("1558", "1399"), {"open", "1", "menu"})
        CollectionAssert.AreEqual({"FTA: This add-in needs a newer version of the modelling tool."}, Shown)
        StringAssert.Contains("Use FIT Values: enabled=False", output)
    End Sub

    <Test>
    Public Sub Menu_OffersItemsByPlaceAndState()
        ' Splitting at "OpenDiagram" separates the menu printed before a diagram is open
        ' (parts(0)) from the one printed after (parts(1)). vbCr is removed so the vbLf match
        ' holds with CRLF output.
        Dim parts = Run(Model(Tree, Links), {"menu", "open", "1", "menu"}).Split({"OpenDiagram"}, StringSplitOptions.None)
        StringAssert.Contains("MainMenu: -FTA" & vbLf & "  About FTA: enabled=True", parts(0).Replace(vbCr, ""))
        StringAssert.Contains("TreeView: (none)", parts(0))
        StringAssert.Contains("Calculate Probability: enabled=False", parts(0))
        StringAssert.Contains("Calculate Probability: enabled=True", parts(1))
        StringAssert.Contains("Auto Layout: enabled=True", parts(1))
        StringAssert.Contains("Undo Layout: enabled=False", parts(1))
        StringAssert.Contains("Use FIT Values: enabled=True checked=False", parts(1))
    End Sub

    <Test>
    Public Sub Calculate_WritesNumbersUpTheTree()
        ' B = 0.5 × 0.4 = 0.2 and Top = 0.1 + 0.2 = 0.3. With C set to 0, the AND gives 0.
        Run(Model(Tree, Links), {"open", "1", "select", "1", "click", CALCULATE})
        Assert.AreEqual("0.2", Tag(4, "NUMBER"))
        Assert.AreEqual("0.3", Tag(1, "NUMBER"))
        CollectionAssert.AreEqual({"FTA: The calculation is complete."}, Shown)
        Run(Model(Tree.Replace("0.5 C", "0 C"), Links), {"open", "1", "select", "1", "click", CALCULATE})
        Assert.AreEqual("0", Tag(4, "NUMBER"))
    End Sub

    <Test>
    Public Sub Fit_AndAddsAndOrTakesTheReciprocalSum()
        ' Clicking FIT before any diagram is open still turns it on. The OR of 10 and 40 gives
        ' 1/(1/10 + 1/40) = 8, and the AND adds 10 + 8 = 18.
        Dim fitTree = Model("1 event _;2 ANDgate -;3 basicfault 10;4 event _;5 ORgate -;6 basicfault 10;7 basicfault 40", Links)
        StringAssert.Contains("Use FIT Values: enabled=True checked=True", Run(fitTree, {"click", FIT, "open", "1", "menu", "select", "1", "click", CALCULATE}))
        Assert.AreEqual("8", Tag(4, "NUMBER"))
        Assert.AreEqual("18", Tag(1, "NUMBER"))
    End Sub

    <Test>
    Public Sub Layout_CentresOneChildAndSpreadsSeveral()
        ' The gate is 90 wide and its centre is 1045. Its two children, each 90 wide, sit 20 apart
        ' with centres at 990 and 1100, so the pair spans 945 to 1145 around 1045. They stand 80
        ' below the gate's bottom edge of -300.
        Dim output = Run(Model("1 event _;2 ORgate -;3 basicfault 1;4 basicfault 1", "2 1;3 2;4 2"), {"open", "1", "select", "1", "click", LAYOUT, "menu"})
        CollectionAssert.AreEqual({1000, 1090, -240, -300}, Box(2))
        CollectionAssert.AreEqual({945, 1035, -380, -440}, Box(3))
        CollectionAssert.AreEqual({1055, 1145, -380, -440}, Box(4))
        Dim link = XElement.Load(ModelPath).<diagram>.<link>.First()
        Assert.AreEqual("1045:-210;1045:-210;", link.@path)
        Assert.AreEqual("orthogonalS", XElement.Load(ModelPath).<connector>.First().<tag>.@value)
        StringAssert.Contains("Undo Layout: enabled=True", output)
        CollectionAssert.AreEqual({"FTA: The layout is complete."}, Shown)
    End Sub

    <Test>
    Public Sub Undo_RestoresThePositionsAfterYes()
        ' Answering Yes puts both objects back at their positions from before the layout and
        ' disables Undo again.
        Dim output = Run(Model("1 event _;2 ORgate -;3 basicfault 1", "2 1;3 2"),
                         {"open", "1", "select", "1", "click", LAYOUT, "click", UNDO, "menu"}, Nothing, Answer("Yes"))
        CollectionAssert.AreEqual({1000, 1090, -200, -260}, Box(2))
        CollectionAssert.AreEqual({1000, 1090, -300, -360}, Box(3))
        StringAssert.Contains("Undo Layout: enabled=False", output)
    End Sub

    <Test>
    Public Sub About_ShowsNameAndVersion()
        Run(Model(Tree, Links), {"click", ABOUT})
        Assert.AreEqual(1, Shown.Count)
        StringAssert.Contains("LabelProductName=FTA,", Shown(0))
        StringAssert.Contains("LabelVersion=Version 1.0.0.0", Shown(0))
    End Sub

    <Test>
    Public Sub NewElement_ClearsTheNameOfAGateOnly()
        ' Both hooks return True, but only the gate's name is cleared; the event keeps Event1.
        Dim output = Run(Model("1 ANDgate - Action1;2 event _ Event1", ""), {"open", "1", "new", "1", "new", "2"})
        StringAssert.Contains("new 1: True", output)
        StringAssert.Contains("new 2: True", output)
        Assert.AreEqual("", Element(1).@name)
        Assert.AreEqual("Event1", Element(2).@name)
    End Sub

    <Test>
    Public Sub GateDialog_WritesTypeAndShowMark()
        ' The dialog opens showing the current values, AND gate and no mark. OK with OR gate and
        ' the box checked writes the ORgate stereotype and showMark Yes.
        Dim output = Run(Model("1 ANDgate -", ""), {"dblclick", "1"}, Answer("OK", "ComboBoxType=OR gate", "CheckBoxShow=True"))
        StringAssert.Contains("ComboBoxType=AND gate,", Shown(0))
        StringAssert.Contains("CheckBoxShow=False,", Shown(0))
        StringAssert.Contains("dblclick 1: True", output)
        Assert.AreEqual("ORgate", Element(1).@stereotype)
        Assert.AreEqual("Yes", Tag(1, "showMark"))
    End Sub

    <Test>
    Public Sub EventDialog_WritesNameIndexNumberAndType()
        ' The dialog opens with the stored name, 0.1 and basic event. The new name keeps its line
        ' break, while the alias drops CR and LF. Undeveloped event maps to the undevelopedfault
        ' stereotype.
        Run(Model("1 basicfault 0.1 Pump", ""), {"dblclick", "1"},
            Answer("OK", "TextBoxName=Pump" & vbCrLf & "fails", "TextBoxINDEX=E1", "TextBoxNUMBER=0.3", "ComboBoxType=undeveloped event"))
        StringAssert.Contains("TextBoxName=Pump, ", Shown(0))
        StringAssert.Contains("TextBoxNUMBER=0.1, ", Shown(0))
        StringAssert.Contains("ComboBoxType=basic event", Shown(0))
        Assert.AreEqual("Pump" & vbCrLf & "fails", Element(1).@name)
        Assert.AreEqual("Pumpfails", Element(1).@alias)
        Assert.AreEqual("undevelopedfault", Element(1).@stereotype)
        Assert.AreEqual("E1", Tag(1, "INDEX"))
        Assert.AreEqual("0.3", Tag(1, "NUMBER"))
    End Sub

    <Test>
    Public Sub NameDialog_NamesAnInhibitGate()
        Run(Model("1 INHIBITgate -", ""), {"dblclick", "1"}, Answer("OK", "TextBoxName=Valve"))
        Assert.AreEqual("Valve", Element(1).@name)
    End Sub

    <Test>
    Public Sub Transfer_MoveRenamesAndJumpsToTheOtherMark()
        ' Move with T2 renames element 1 first. The jump then finds element 2, now of the same
        ' name, on diagram 2 and selects it.
        Dim output = Run(Model("1 transfer - T1;2 transfer - T2", "", "1:1;2:2"), {"open", "1", "dblclick", "1"}, Answer("Move", "TextBoxName=T2"))
        Assert.AreEqual("T2", Element(1).@name)
        StringAssert.Contains("OpenDiagram: diagram 2", output)
        StringAssert.EndsWith("current diagram: 2" & Environment.NewLine & "selected: 2" & Environment.NewLine, output)
    End Sub
End Class
