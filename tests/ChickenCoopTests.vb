Imports Xunit

''' <summary>
''' Tests the chicken coop form by calling its handlers directly. Timer_Tick counts the round down
''' once per call. Chickens and eggs are PictureBoxes kept in lists and clicked through OnClick. The
''' game panel receives mouse clicks at coordinates worked out from the mrsJansenX and mrsJansenY
''' fields. End of game shows up as a text in Messages and a stopped timer. Restart must rebuild the
''' chickens, clear the eggs and reset the score and time.
''' </summary>
Public Class ChickenCoopTests
    Inherits FormTest

    Private ReadOnly form As ChickenCoop.Form1 = Show(New ChickenCoop.Form1())

    Private ReadOnly Property Timer As Timer
        Get
            Return CType(GetField(form, "_timer"), Timer)
        End Get
    End Property

    Private Function Chickens() As List(Of PictureBox)
        Return CType(GetField(form, "chickens"), List(Of PictureBox))
    End Function

    Private Function Eggs() As List(Of PictureBox)
        Return CType(GetField(form, "eggs"), List(Of PictureBox))
    End Function

    Private Function LabelText(field As String) As String
        Return CType(GetField(form, field), Label).Text
    End Function

    Private Sub Tick()
        Invoke(form, "Timer_Tick", Nothing, EventArgs.Empty)
    End Sub

    Private Sub ClickPanel(x As Integer, y As Integer)
        ' A left single click at (x, y) in panel coordinates, delivered as the panel itself would
        ' receive it.
        Invoke(GetField(form, "gamePanel"), "OnMouseClick", New MouseEventArgs(MouseButtons.Left, 1, x, y, 0))
    End Sub

    <Fact>
    Public Sub TheRoundCountsDownMovesMrsJansenAndEndsAtZero()
        Assert.True(Timer.Enabled)
        ' An interval of 1000 gives one tick per second, counting down from 60.
        Assert.Equal(1000, Timer.Interval)
        Tick()
        Assert.Equal("Time: 59", LabelText("timeLabel"))
        ' The test expects her position to change on the tick taken from timeLeft 8.
        SetField(form, "timeLeft", 8)
        Dim before = New Point(CInt(GetField(form, "mrsJansenX")), CInt(GetField(form, "mrsJansenY")))
        Tick()
        Assert.NotEqual(before, New Point(CInt(GetField(form, "mrsJansenX")), CInt(GetField(form, "mrsJansenY"))))
        SetField(form, "timeLeft", 1)
        Tick()
        ' The tick from 1 ends the round with the final score and stops the timer.
        Assert.Equal({"Game Over! Final Score: 0"}, Messages)
        Assert.False(Timer.Enabled)
    End Sub

    <Fact>
    Public Sub AChickenLaysAnEggWhereItStoodAndMoves()
        Dim chicken = Chickens()(0)
        Dim stood = chicken.Location
        ' PictureBox has no PerformClick, so OnClick is invoked to simulate the click.
        Invoke(chicken, "OnClick", EventArgs.Empty)
        ' The egg appears 10 px right and 10 px down from where the chicken stood before it moved.
        Assert.Equal(New Point(stood.X + 10, stood.Y + 10), Eggs().Single().Location)
        Assert.NotEqual(stood, chicken.Location)
        Assert.Equal("Score: 10", LabelText("scoreLabel"))
    End Sub

    <Fact>
    Public Sub CollectingAnEggRemovesItAndScoresTwenty()
        Invoke(Chickens()(0), "OnClick", EventArgs.Empty)
        Dim egg = Eggs().Single()
        Invoke(egg, "OnClick", EventArgs.Empty)
        Assert.Empty(Eggs())
        Assert.Null(egg.Parent)
        ' Laying gave 10 and collecting adds 20: 10 + 20 = 30.
        Assert.Equal("Score: 30", LabelText("scoreLabel"))
    End Sub

    <Fact>
    Public Sub OnlyAClickOnMrsJansenWakesHer()
        Dim x = CInt(GetField(form, "mrsJansenX")), y = CInt(GetField(form, "mrsJansenY"))
        ' The test treats her as a 50 px square. A click 75 px right of her left edge, or 25 px
        ' left of it when that would reach 600, misses; for example, x = 560 gives 635, so the
        ' click goes to 535.
        ClickPanel(If(x + 75 < 600, x + 75, x - 25), y + 25)
        Assert.Empty(Messages)
        Assert.True(Timer.Enabled)
        ' (x+49, y+49) is the last pixel inside that square, so this click hits her.
        ClickPanel(x + 49, y + 49)
        Assert.Equal({"Game Over! Final Score: 0"}, Messages)
        Assert.False(Timer.Enabled)
    End Sub

    <Fact>
    Public Sub RestartClearsEggsAndStartsANewRound()
        ' ToList copies the current chickens, so the check after restart still compares against
        ' the old ones.
        Dim oldChickens = Chickens().ToList()
        Invoke(oldChickens(0), "OnClick", EventArgs.Empty)
        SetField(form, "timeLeft", 30)
        Dim restart = FindButton(form, "Restart Game")
        restart.PerformClick()
        Assert.Empty(Eggs())
        Assert.Equal(5, Chickens().Count)
        Assert.DoesNotContain(Chickens(), Function(c) oldChickens.Contains(c))
        ' Five children means the panel holds only the new chickens: no eggs and none of the old
        ' chickens remain.
        Assert.Equal(5, CType(GetField(form, "gamePanel"), Panel).Controls.Count)
        Assert.Equal("Score: 0", LabelText("scoreLabel"))
        Assert.Equal("Time: 60", LabelText("timeLabel"))
        Assert.Equal(10, restart.Font.Size)
    End Sub
End Class
