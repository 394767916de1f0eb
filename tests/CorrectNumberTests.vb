Imports Xunit

''' <summary>
''' Plays the four-player number-estimate form through its buttons. START GAME draws targetNumber,
''' which the tests read back so that each estimate can be worked out from it. REVEAL RESULTS then
''' judges the round. Inputs, result labels and difference labels sit inside panels, so they are
''' found by Name across AllControls. Play takes four functions from target to text, so each test
''' can pick a winner or a tie whatever number was drawn.
''' </summary>
Public Class CorrectNumberTests
    Inherits FormTest

    Private ReadOnly form As CorrectNumber.Form1 = Show(New CorrectNumber.Form1())

    Private Function Inputs() As List(Of TextBox)
        ' The boxes are named playerInput0 to playerInput3 and returned in player order; Single
        ' fails on a missing or doubled name.
        Return Enumerable.Range(0, 4).Select(Function(i) AllControls(form).OfType(Of TextBox)().Single(Function(t) t.Name = $"playerInput{i}")).ToList()
    End Function

    Private Function TargetLabel() As Label
        Return AllControls(form).OfType(Of Label)().Single(Function(l) l.Name = "targetValueLabel")
    End Function

    Private Function ResultText() As String
        Return CType(GetField(form, "resultLabel"), Label).Text
    End Function

    ''' <summary>Starts a round and types the estimates made from the drawn target.</summary>
    Private Function Play(ParamArray estimates As Func(Of Integer, String)()) As Integer
        ' The target is only drawn on this click, so it must come before reading targetNumber.
        FindButton(form, "START GAME").PerformClick()
        Dim target = CInt(GetField(form, "targetNumber"))
        For i = 0 To 3
            Inputs()(i).Text = estimates(i)(target)
        Next
        FindButton(form, "REVEAL RESULTS").PerformClick()
        Return target
    End Function

    <Fact>
    Public Sub StartDrawsAHiddenTargetAndOpensTheRound()
        FindButton(form, "START GAME").PerformClick()
        ' The target is drawn between 1 and 1000 and hidden as ??? until reveal.
        Assert.InRange(CInt(GetField(form, "targetNumber")), 1, 1000)
        Assert.Equal("???", TargetLabel().Text)
        Assert.True(TargetLabel().Parent.Visible)
        Assert.True(FindButton(form, "REVEAL RESULTS").Enabled)
        ' START GAME is disabled while a round is open.
        Assert.False(FindButton(form, "START GAME").Enabled)
    End Sub

    <Fact>
    Public Sub EstimateBoxesTakeDigitsAndBackspaceOnly()
        Dim box = Inputs()(0)
        Dim typed = Function(c As Char)
                        Dim e As New KeyPressEventArgs(c)
                        Invoke(box, "OnKeyPress", e)
                        ' An unhandled KeyPress means the box accepts the character, so typed
                        ' returns True for accepted keys.
                        Return Not e.Handled
                    End Function
        Assert.True(typed("7"c))
        Assert.True(typed(ControlChars.Back))
        Assert.False(typed("x"c))
        Assert.False(typed("-"c))
        ' Four characters are enough for the largest estimate, 1000.
        Assert.Equal(4, box.MaxLength)
    End Sub

    <Fact>
    Public Sub RevealNamesTheClosestEstimateAndLocksTheRound()
        ' Player 1 is always 3 away, and the others sit at the far end. For example, target 700
        ' gives 697, 1, 2, 3 with differences 3, 699, 698, 697; target 200 gives 203, 1000, 999,
        ' 998.
        Dim target = Play(Function(t) CStr(If(t > 500, t - 3, t + 3)), Function(t) CStr(If(t > 500, 1, 1000)),
                          Function(t) CStr(If(t > 500, 2, 999)), Function(t) CStr(If(t > 500, 3, 998)))
        ' StartsWith allows further text after the difference.
        Assert.StartsWith($"WINNER: Player 1 with estimate {If(target > 500, target - 3, target + 3)} (Target: {target}, Difference: 3)", ResultText())
        Dim results = Enumerable.Range(0, 4).Select(Function(i) AllControls(form).OfType(Of Label)().Single(Function(l) l.Name = $"playerResult{i}")).ToList()
        Assert.Equal(Color.Gold, results(0).ForeColor)
        Assert.Equal(Color.LightGray, results(1).ForeColor)
        Assert.Equal("Difference: 3", AllControls(form).OfType(Of Label)().Single(Function(l) l.Name = "playerDiff0").Text)
        Assert.Equal(target.ToString(), TargetLabel().Text)
        ' Reveal locks the inputs and switches the open action from REVEAL RESULTS to RESTART
        ' GAME.
        Assert.All(Inputs(), Sub(t) Assert.False(t.Enabled))
        Assert.True(FindButton(form, "RESTART GAME").Enabled)
        Assert.False(FindButton(form, "REVEAL RESULTS").Enabled)
    End Sub

    <Fact>
    Public Sub EqualDifferencesTie()
        ' Players 1 and 3 both guess exactly, so both are named in a tie with difference 0.
        Dim target = Play(Function(t) CStr(t), Function(t) CStr(If(t > 500, 1, 1000)), Function(t) CStr(t), Function(t) CStr(If(t > 500, 2, 999)))
        Assert.Equal($"TIE between Player 1, Player 3 (Target: {target}, Difference: 0)", ResultText())
    End Sub

    <Fact>
    Public Sub EmptyOrOutOfRangeEstimatesKeepTheRoundOpen()
        ' An empty box, 0 and 1001 fall outside 1-1000; only 1000 is valid.
        Play(Function(t) "", Function(t) "0", Function(t) "1000", Function(t) "1001")
        Assert.Equal("Please enter valid estimates (1-1000) for all players!", ResultText())
        ' Invalid boxes turn light pink and the valid one light green.
        Assert.Equal({Color.LightPink, Color.LightPink, Color.LightGreen, Color.LightPink}, Inputs().Select(Function(t) t.BackColor))
        ' The target stays hidden and the round stays open for corrected estimates.
        Assert.Equal("???", TargetLabel().Text)
        Assert.True(FindButton(form, "REVEAL RESULTS").Enabled)
        Assert.All(Inputs(), Sub(t) Assert.True(t.Enabled))
    End Sub

    <Fact>
    Public Sub RestartReturnsToThePreStartState()
        ' Any valid estimates let the round complete, so the restart starts from the revealed
        ' state.
        Play(Function(t) "1", Function(t) "2", Function(t) "3", Function(t) "4")
        FindButton(form, "RESTART GAME").PerformClick()
        Assert.All(Inputs(), Sub(t) Assert.True(t.Enabled AndAlso t.Text = "" AndAlso t.BackColor = Color.White))
        Assert.True(FindButton(form, "START GAME").Enabled)
        Assert.False(FindButton(form, "REVEAL RESULTS").Enabled)
        Assert.False(FindButton(form, "RESTART GAME").Enabled)
        Assert.False(TargetLabel().Parent.Visible)
        Assert.Equal("", ResultText())
        Assert.All(Enumerable.Range(0, 4), Sub(i) Assert.Equal("", AllControls(form).OfType(Of Label)().Single(Function(l) l.Name = $"playerDiff{i}").Text))
        ' Restart returns every player panel to the same dark grey, 50,50,50.
        Assert.All(CType(GetField(form, "playerPanels"), List(Of Panel)), Sub(p) Assert.Equal(Color.FromArgb(50, 50, 50), p.BackColor))
    End Sub
End Class
