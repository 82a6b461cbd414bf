' The rules that the calculation rests on: gates, transfers, missing values, cycles and range.
<TestFixture>
Public Class CalculatorTests

    ' Calculates from element 1 and returns its NUMBER.
    Private Function TopNumber(elements As String, connectors As String) As String
        ' Opens diagram 1, selects element 1 alone and calculates. The result is read from element
        ' 1's NUMBER tag.
        Run(Model(elements, connectors), {"open", "1", "select", "1", "click", CALCULATE})
        Return Tag(1, "NUMBER")
    End Function

    ''' <summary>
    ''' Joins every shown text with " | ", so one string comparison checks the whole sequence of
    ''' messages.
    ''' </summary>
    Private Function Message(model As String, ParamArray steps As String()) As String
        Run(model, steps)
        Return String.Join(" | ", Shown)
    End Function

    <Test>
    Public Sub WrongStart_IsRefusedWithItsMessage()
        Dim tree = Model(JobTests.Tree, JobTests.Links)
        ' Each case breaks one precondition: no diagram open, a diagram that isn't FTA, two
        ' elements selected, and a basic fault (element 3) selected instead of an event. None of
        ' them writes a NUMBER.
        Assert.AreEqual("FTA: Open a diagram first.", Message(tree, "click", CALCULATE))
        Assert.AreEqual("FTA: This feature can be used on an FTA diagram only.",
                        Message(tree.Replace("MDGDgm=FTA::FTA;", ""), "open", "1", "select", "1", "click", CALCULATE))
        Assert.AreEqual("FTA: Select exactly one element.", Message(tree, "open", "1", "select", "1", "4", "click", CALCULATE))
        Assert.AreEqual("FTA: Select an intermediate event.", Message(tree, "open", "1", "select", "3", "click", CALCULATE))
        Assert.AreEqual("", Tag(1, "NUMBER"))
    End Sub

    <Test>
    Public Sub Inhibit_MultipliesItsInputByTheCondition()
        ' The gate's one input, 0.4, times the condition's 0.5, gives 0.2. The condition is linked
        ' by a ConditionConnector with the gate as client.
        Assert.AreEqual("0.2", TopNumber("1 event _;2 INHIBITgate -;3 basicfault 0.4;4 condition 0.5", "2 1;3 2;2 4 ConditionConnector"))
    End Sub

    <Test>
    Public Sub Transfer_HandsOnTheTreeBelowIt()
        ' Below the transfer, AND gives 0.5 × 0.2 = 0.1. The OR adds element 7's 0.1, giving 0.2.
        ' The transfer itself gets no NUMBER.
        Assert.AreEqual("0.2", TopNumber("1 event _;2 ORgate -;3 transfer _ T1;4 ANDgate -;5 basicfault 0.5;6 basicfault 0.2;7 basicfault 0.1",
                                         "2 1;3 2;7 2;4 3;5 4;6 4"))
        Assert.AreEqual("", Tag(3, "NUMBER"))
    End Sub

    <Test>
    Public Sub MissingNumber_IsReportedAndLeftOut()
        ' Pump has no NUMBER, so the OR sums only 0.1 and the message names Pump.
        Assert.AreEqual("0.1", TopNumber("1 event _;2 ORgate -;3 basicfault - Pump;4 basicfault 0.1", "2 1;3 2;4 2"))
        Assert.AreEqual("FTA: No NUMBER is set for: Pump", Shown(0))
    End Sub

    <Test>
    Public Sub Cycle_IsReportedAndLeftOut()
        ' The links run 1←2←3←4←1, a cycle through Top. The branch is dropped, leaving only the
        ' 0.1 input, and the message names Top.
        Assert.AreEqual("0.1", TopNumber("1 event _ Top;2 ORgate -;3 event _ Loop;4 ORgate -;5 basicfault 0.1", "2 1;3 2;4 3;1 4;5 2"))
        Assert.AreEqual("FTA: The tree has a cycle at: Top", Shown(0))
    End Sub

    <Test>
    Public Sub Probability_IsKeptBetween0And1()
        ' The OR gives 0.7 + 0.6 = 1.3, which is clamped to 1. A lone -0.5 is clamped to 0; each
        ' case has its own message.
        Assert.AreEqual("1", TopNumber("1 event _ Top;2 ORgate -;3 basicfault 0.7;4 basicfault 0.6", "2 1;3 2;4 2"))
        Assert.AreEqual("FTA: The probability was over 1 and has been set to 1: Top", Shown(0))
        Assert.AreEqual("0", TopNumber("1 event _ Top;2 ORgate -;3 basicfault -0.5", "2 1;3 2"))
        Assert.AreEqual("FTA: The probability was below 0 and has been set to 0: Top", Shown(0))
    End Sub

    <Test>
    Public Sub Percent_StaysAPercentage()
        ' 50% × 0.5 = 0.25, written as 25%, so a percentage input keeps the result in percent
        ' form.
        Assert.AreEqual("25%", TopNumber("1 event _;2 ANDgate -;3 basicfault 50%;4 basicfault 0.5", "2 1;3 2;4 2"))
    End Sub
End Class
