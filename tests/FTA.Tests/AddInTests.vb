' The rules of the add-in itself: when it is disabled, the menu without a file, the dialogs' exits
' and the transfer jump.
<TestFixture>
Public Class AddInTests

    ''' <summary>
    ''' Resets the UI culture to invariant after each test, so a culture that a test sets (ja-JP
    ''' below) doesn't reach the next test.
    ''' </summary>
    <TearDown>
    Public Sub ResetCulture()
        Threading.Thread.CurrentThread.CurrentUICulture = Globalization.CultureInfo.InvariantCulture
    End Sub

    <Test>
    Public Sub TechnologySwitchedOff_DisablesTheAddIn()
        ' Listing FTA in disabledTechnologies makes the stub's IsTechnologyEnabled false. The
        ' add-in then shows one message, disables the menu items and refuses the double-click.
        Dim output = Run(Model("1 ANDgate -", "").Replace("disabledTechnologies=""""", "disabledTechnologies=""FTA"""),
                         {"open", "1", "menu", "dblclick", "1", "click", ABOUT})
        CollectionAssert.AreEqual({"FTA: The FTA technology is not enabled in this project. The FTA add-in is disabled."}, Shown)
        StringAssert.Contains("About FTA: enabled=False", output)
        StringAssert.Contains("Calculate Probability: enabled=False", output)
        StringAssert.Contains("dblclick 1: False", output)
    End Sub

    <Test>
    Public Sub Japanese_KeepsItsCultureAndEachConnectResetsFit()
        Dim tree = Model("1 ANDgate -", "")
        ' The first run turns FIT on, but the second run connects afresh and FIT shows unchecked.
        ' The ja-JP culture set between the runs is still in place afterwards.
        Run(tree, {"click", FIT})
        Threading.Thread.CurrentThread.CurrentUICulture = New Globalization.CultureInfo("ja-JP")
        StringAssert.Contains("Use FIT Values: enabled=True checked=False", Run(tree, {"open", "1", "menu"}))
        Assert.AreEqual("ja-JP", Threading.Thread.CurrentThread.CurrentUICulture.Name)
    End Sub

    <Test>
    Public Sub NoFileOpen_DisablesTheMenu()
        Dim enabled As Boolean = True
        ' The repository has no file opened. The flag starts True, so a False result shows that
        ' the add-in cleared it.
        Call New FTA.FTASupport().EA_GetMenuState(New EA.Repository(), "MainMenu", "-FTA", ABOUT, enabled, False)
        Assert.IsFalse(enabled)
    End Sub

    <Test>
    Public Sub NewElementOutsideAnFtaDiagram_IsLeftAlone()
        ' Removing "MDGDgm=FTA::FTA;" makes the diagram a non-FTA one. The new-element hook then
        ' returns False, and the gate keeps its name, unlike in
        ' NewElement_ClearsTheNameOfAGateOnly.
        StringAssert.Contains("new 1: False", Run(Model("1 ANDgate - Action1", "").Replace("MDGDgm=FTA::FTA;", ""), {"open", "1", "new", "1"}))
        Assert.AreEqual("Action1", Element(1).@name)
    End Sub

    <Test>
    Public Sub CancelOrAnotherElement_ChangesNothing()
        ' The dialog is answered Cancel after the type and show mark were changed, so neither the
        ' stereotype nor the showMark tag may be written.
        Run(Model("1 ANDgate -", ""), {"dblclick", "1"}, Answer("Cancel", "ComboBoxType=OR gate", "CheckBoxShow=True"))
        Assert.AreEqual("ANDgate", Element(1).@stereotype)
        Assert.IsNull(Tag(1, "showMark"))
        ' A Requirement is no FTA element, so the double-click is refused and no dialog or message
        ' is shown.
        Dim output = Run(Model("1 Requirement -", ""), {"dblclick", "1"})
        StringAssert.Contains("dblclick 1: False", output)
        CollectionAssert.IsEmpty(Shown)
    End Sub

    <Test>
    Public Sub Transfer_JumpsToTheSameMarkFirstAndReportsNoMatch()
        ' Both marks are named T1. The expected end is diagram 2 current with element 1 selected,
        ' not element 2.
        Dim output = Run(Model("1 transfer - T1;2 transfer - T1", "", "1:1;2:2 1"), {"open", "1", "dblclick", "1"}, Answer("Move"))
        StringAssert.EndsWith("current diagram: 2" & Environment.NewLine & "selected: 1" & Environment.NewLine, output)
        ' With only one T1 mark, the no-match message comes second among the shown texts. The next
        ' dialog, titled with the mark's name, renames it to T9, and diagram 1 stays current.
        output = Run(Model("1 transfer - T1", ""), {"open", "1", "dblclick", "1"}, Answer("Move"), Nothing, Answer("OK", "TextBoxName=T9"))
        Assert.AreEqual("FTA: No other transfer mark of this name was found.", Shown(1))
        StringAssert.StartsWith("transfer : T1: ", Shown(2))
        Assert.AreEqual("T9", Element(1).@name)
        StringAssert.Contains("current diagram: 1", output)
    End Sub
End Class
