Imports Xunit

''' <summary>
''' Drives the snake game form without real timing. It reads the form's timer, snake list and labels
''' by field name, and calls its tick and key handlers directly. Hold stops the timer and moves the
''' target, which the tests read from form.Tag, to (0,0). After that each Tick advances exactly one
''' step. Each test steps a known number of ticks from the start head (5,10) moving right. It then
''' checks the head position, score, length, target letter and timer interval for steering, eating,
''' collisions, pause and restart.
''' </summary>
Public Class ABCSnakeTests
    Inherits FormTest

    ''' <summary>
    ''' xUnit makes a new instance of this class for each Fact, so every test starts with its own
    ''' freshly shown form.
    ''' </summary>
    Private ReadOnly form As ABCSnake.Form1 = Show(New ABCSnake.Form1())

    Private ReadOnly Property Timer As Timer
        Get
            Return CType(GetField(form, "_gameTimer"), Timer)
        End Get
    End Property

    Private Function Snake() As List(Of Point)
        ' This is the game's live list, so the Clear and AddRange calls below reshape the real
        ' snake; index 0 is read as the head.
        Return CType(GetField(form, "snake"), List(Of Point))
    End Function

    ''' <summary>Stops the real ticks so the test moves the snake itself.</summary>
    Private Sub Hold()
        Timer.Stop()
        ' (0,0) lies off the row y = 10 that the head travels along, so the few ticks in each test
        ' never eat the target by chance.
        form.Tag = New Point(0, 0)
    End Sub

    Private Sub Tick(Optional times As Integer = 1)
        For i = 1 To times
            ' Nothing as sender matches a direct call rather than one raised by the timer.
            Invoke(form, "GameTimer_Tick", Nothing, EventArgs.Empty)
        Next
    End Sub

    Private Sub Key(k As Keys)
        ' An empty Message plus the key reaches the form's command-key handling, where arrow keys
        ' are routed.
        Invoke(form, "ProcessCmdKey", New Message(), k)
    End Sub

    Private Function Score() As String
        Return CType(GetField(form, "scoreLabel"), Label).Text
    End Function

    <Fact>
    Public Sub TheGameRunsFromTheStartTowardTheTarget()
        Assert.True(Timer.Enabled)
        ' The target never starts on a snake cell.
        Assert.DoesNotContain(CType(form.Tag, Point), Snake())
        Assert.Equal("Target: A", CType(GetField(form, "targetLabel"), Label).Text)
        Dim head = Snake()(0)
        Tick()
        ' The first tick moves the head one cell in +X, so the starting direction is right.
        Assert.Equal(New Point(head.X + 1, head.Y), Snake()(0))
    End Sub

    <Fact>
    Public Sub ArrowKeysSteerButRefuseAStraightReversal()
        Hold()
        ' Left is the reverse of the starting direction, so it is ignored and the head still goes
        ' right from (5,10) to (6,10); Up is then taken, giving (6,9).
        Key(Keys.Left)
        Tick()
        Assert.Equal(New Point(6, 10), Snake()(0))
        Key(Keys.Up)
        Tick()
        Assert.Equal(New Point(6, 9), Snake()(0))
    End Sub

    <Fact>
    Public Sub EatingTheTargetScoresGrowsAndAfterZGivesABonus()
        Hold()
        ' The target is put on the cell the head enters next: (5,10) plus one in X is (6,10).
        form.Tag = New Point(6, 10)
        Tick()
        Assert.Equal("Score: 10", Score())
        Assert.Equal(4, Snake().Count)
        Assert.Equal("Target: B", CType(GetField(form, "targetLabel"), Label).Text)
        Assert.DoesNotContain(CType(form.Tag, Point), Snake())
        ' A fresh game runs at 152 (see the restart test), so one meal takes 5 off: 152 - 5 = 147.
        Assert.Equal(147, Timer.Interval)

        ' Making Z the current target means this meal adds 60 (10 to 70) instead of 10, and the
        ' target wraps back to A.
        SetField(form, "targetLetterIndex", 25)
        SetField(form, "targetLetter", "Z"c)
        ' After (6,10) the next cell to the right is (7,10).
        form.Tag = New Point(7, 10)
        Tick()
        Assert.Equal("Score: 70", Score())
        Assert.Equal("Target: A", CType(GetField(form, "targetLabel"), Label).Text)
    End Sub

    <Fact>
    Public Sub TheWallOrTheSnakeItselfEndsTheGame()
        Hold()
        ' Fourteen ticks take the head from x 5 to x 19 and the game goes on; the fifteenth, to x
        ' 20, ends it.
        Tick(14)
        Assert.False(CBool(GetField(form, "isGameOver")))
        Tick()
        Dim panel = CType(GetField(form, "gameOverPanel"), Panel)
        Assert.True(panel.Visible)
        Assert.Equal("Final Score: 0", panel.Controls("finalScoreLabel").Text)
        Assert.False(Timer.Enabled)

        ' Restart starts the timer again, so Hold is called again before stepping by hand.
        FindButton(panel, "Restart Game").PerformClick()
        Hold()
        Snake().Clear()
        ' The head (5,10) still moves right, and its next cell (6,10) is already body, so one tick
        ' is a self-collision.
        Snake().AddRange({New Point(5, 10), New Point(5, 9), New Point(6, 9), New Point(6, 10), New Point(6, 11)})
        Tick()
        Assert.True(panel.Visible)
    End Sub

    <Fact>
    Public Sub PauseAndResumeByTheButtonOrSpace()
        Dim pauseButton = FindButton(form, "Pause")
        pauseButton.PerformClick()
        Assert.Equal(("Resume", "ABC Snake Game - PAUSED"), (pauseButton.Text, form.Text))
        Assert.False(Timer.Enabled)
        ' Space toggles pause the same way the button does.
        Invoke(form, "OnKeyDown", New KeyEventArgs(Keys.Space))
        Assert.Equal("Pause", pauseButton.Text)
        Assert.True(Timer.Enabled)
        Dim release As New KeyEventArgs(Keys.Space)
        Invoke(form, "OnKeyUp", release)
        Assert.True(release.Handled)
    End Sub

    <Fact>
    Public Sub RestartByThePanelButtonOrCtrlR()
        Hold()
        form.Tag = New Point(6, 10)
        Tick()
        ' Ctrl+R restarts even mid-game, after one meal has raised the score and changed the
        ' interval.
        Invoke(form, "OnKeyDown", New KeyEventArgs(Keys.Control Or Keys.R))
        Assert.Equal("Score: 0", Score())
        Assert.Equal(3, Snake().Count)
        Assert.Equal(152, Timer.Interval)
        Assert.True(Timer.Enabled)

        Hold()
        ' Fifteen ticks reach the wall as in the wall test, so the game-over panel is up when its
        ' button is clicked.
        Tick(15)
        FindButton(form, "Restart Game").PerformClick()
        Assert.False(CType(GetField(form, "gameOverPanel"), Panel).Visible)
        Assert.Equal(New Point(5, 10), Snake()(0))
        Assert.True(Timer.Enabled)
    End Sub
End Class
