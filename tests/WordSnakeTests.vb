Imports Xunit

Public Class WordSnakeTests
    Inherits FormTest

    Private ReadOnly form As WordSnake.Form1 = Show(New WordSnake.Form1())

    Private Function Letter(c As Char) As Button
        ' Letters are found by their button text; Single throws unless exactly one button has it.
        Return CType(GetField(form, "letterButtons"), List(Of Button)).Single(Function(b) b.Text = c)
    End Function

    Private Function Snake() As List(Of Point)
        ' The list holds the snake's cells with the head at index 0, as every head check in these
        ' tests reads Snake()(0).
        Return CType(GetField(form, "snakePositions"), List(Of Point))
    End Function

    ''' <summary>Starts a game with every letter moved off the board.</summary>
    Private Sub Start()
        FindButton(form, "Start Game").PerformClick()
        For Each b In CType(GetField(form, "letterButtons"), List(Of Button))
            ' With the letters out of the way, a tick can only meet a letter that the test has
            ' placed itself.
            b.Location = New Point(700, 500)
        Next
    End Sub

    Private Sub Tick(Optional times As Integer = 1)
        For i = 1 To times
            ' GameLoop is called directly, one move per call, so the tests do not wait on the
            ' timer; the sender is not needed.
            Invoke(form, "GameLoop", Nothing, EventArgs.Empty)
        Next
    End Sub

    Private Function Key(k As Keys) As Boolean
        ' ProcessCmdKey gets an empty Message and only the key; its Boolean result tells whether
        ' the form took the key.
        Return CBool(Invoke(form, "ProcessCmdKey", New Message(), k))
    End Function

    <Fact>
    Public Sub StartRunsTheSnake()
        Dim startButton = FindButton(form, "Start Game")
        Start()
        Assert.Equal("Game Running", startButton.Text)
        Assert.False(startButton.Enabled)
        Assert.True(CType(GetField(form, "gameTimer"), Timer).Enabled)
        Tick()
        ' The snake first moves right: one tick takes the head 20 pixels to the right, to (420,
        ' 250).
        Assert.Equal(New Point(420, 250), Snake()(0))
    End Sub

    <Fact>
    Public Sub ArrowKeysSteerButRefuseAStraightReversal()
        Start()
        ' Left is accepted as a key press but ignored as a straight reversal: the head still moves
        ' right, to (420, 250).
        Assert.True(Key(Keys.Left))
        Tick()
        Assert.Equal(New Point(420, 250), Snake()(0))
        Key(Keys.Up)
        Tick()
        Assert.Equal(New Point(420, 230), Snake()(0))
        ' Down directly after Up is also a reversal, so the head keeps going up, from 230 to 210.
        Key(Keys.Down)
        Tick()
        Assert.Equal(New Point(420, 210), Snake()(0))
    End Sub

    <Fact>
    Public Sub TheTargetLetterScoresGrowsTheSnakeAndAdvances()
        Start()
        ' The head lands on (420, 250) on the next tick, so A is placed there to be eaten.
        Letter("A"c).Location = New Point(420, 250)
        Tick()
        Assert.Equal("Word: A", AllControls(form).Single(Function(c) c.Name = "lblWord").Text)
        Assert.Equal("Score: 10", AllControls(form).Single(Function(c) c.Name = "lblScore").Text)
        Assert.Equal("Target: B", AllControls(form).Single(Function(c) c.Name = "lblTarget").Text)
        Assert.False(Letter("A"c).Visible)
        ' The extra segment shows up one tick after eating, giving a length of 2.
        Tick()
        Assert.Equal(2, Snake().Count)

        ' With the score set to 40, eating B brings it to 50, and the test expects the timer
        ' interval to drop to 180 at that point.
        SetField(form, "score", 40)
        ' The head reaches 440 and then 460 on the next two ticks, so B placed at 460 is eaten on
        ' the third tick.
        Letter("B"c).Location = New Point(460, 250)
        Tick()
        Assert.Equal(180, CType(GetField(form, "gameTimer"), Timer).Interval)

        ' Z is made the target so that eating it checks that the target wraps back to A.
        SetField(form, "targetLetter", "Z"c)
        Letter("Z"c).Location = New Point(480, 250)
        Tick()
        Assert.Equal("A"c, GetField(form, "targetLetter"))
        Assert.Empty(Messages)
    End Sub

    <Fact>
    Public Sub AWrongLetterEndsTheGame()
        Start()
        ' C is not the target A, so touching it ends the game with a message box and stops the
        ' timer.
        Letter("C"c).Location = New Point(420, 250)
        Tick()
        Assert.Equal({"Game Over! Wrong letter: C. Expected: A"}, Messages)
        Assert.False(CType(GetField(form, "gameTimer"), Timer).Enabled)
    End Sub

    <Fact>
    Public Sub ClickingTheTargetLetterScoresFiveWithoutGrowing()
        Start()
        ' A click on the target scores 5 without growing the snake; a click on C, which is not the
        ' target, changes nothing and C stays visible.
        Letter("A"c).PerformClick()
        Letter("C"c).PerformClick()
        Assert.Equal(5, GetField(form, "score"))
        Assert.Equal("A", GetField(form, "currentWord"))
        Assert.Equal(1, GetField(form, "snakeLength"))
        Assert.True(Letter("C"c).Visible)
    End Sub

    <Fact>
    Public Sub SpacePausesAndResumes()
        Start()
        Dim timer = CType(GetField(form, "gameTimer"), Timer)
        ' Space is taken by the form each time, and each press flips the timer between stopped and
        ' running.
        Assert.True(Key(Keys.Space))
        Assert.False(timer.Enabled)
        Assert.True(Key(Keys.Space))
        Assert.True(timer.Enabled)
    End Sub

    <Fact>
    Public Sub HittingTheWallEndsTheGame()
        Start()
        Key(Keys.Up)
        ' Ten steps up from row 250, at 20 pixels each, reach row 50 with no crash; the eleventh
        ' step is the first to hit the wall.
        Tick(10)
        Assert.Empty(Messages)
        Tick()
        Assert.Equal({"Game Over! Hit the wall!"}, Messages)
        Assert.False(CBool(GetField(form, "gameActive")))
    End Sub

    <Fact>
    Public Sub RunningIntoItselfEndsTheGame()
        Start()
        ' Down matches the body laid below, whose head at (400, 250) sits under (400, 230), so the
        ' following Right is a turn, not a reversal.
        Key(Keys.Down)
        SetField(form, "snakeLength", 5)
        Snake().Clear()
        ' Moving right puts the head on (420, 250), which the fourth segment already holds; a
        ' length of 5 keeps that cell in the body.
        Snake().AddRange({New Point(400, 250), New Point(400, 230), New Point(420, 230), New Point(420, 250), New Point(420, 270)})
        Key(Keys.Right)
        Tick()
        Assert.Equal({"Game Over! Snake collided with itself!"}, Messages)
    End Sub

    <Fact>
    Public Sub RestartDealsNewLettersAndResetsTheGame()
        Start()
        ' ToList copies the buttons so the old ones can be compared after Restart replaces the
        ' list.
        Dim oldLetters = CType(GetField(form, "letterButtons"), List(Of Button)).ToList()
        Letter("A"c).Location = New Point(420, 250)
        Tick()
        SetField(form, "score", 40)
        Letter("B"c).Location = New Point(440, 250)
        ' The first tick eats B at 440 and brings the score to 50; the second adds the segment,
        ' giving length 3 and interval 180.
        Tick(2)
        Dim timer = CType(GetField(form, "gameTimer"), Timer)
        Assert.Equal((3, 180), (Snake().Count, timer.Interval))
        ' Up is set before Restart so the final tick shows that the direction was reset to right.
        Key(Keys.Up)
        FindButton(form, "Restart").PerformClick()
        ' Restart brings the snake back to one cell and the timer back to 200.
        Assert.Equal((1, 200), (Snake().Count, timer.Interval))
        Assert.DoesNotContain(CType(GetField(form, "letterButtons"), List(Of Button)), Function(b) oldLetters.Contains(b))
        Assert.Equal("Score: 0", AllControls(form).Single(Function(c) c.Name = "lblScore").Text)
        Assert.Equal("Target: A", AllControls(form).Single(Function(c) c.Name = "lblTarget").Text)
        Assert.True(FindButton(form, "Start Game").Enabled)
        Start()
        Tick()
        Assert.Equal(New Point(420, 250), Snake()(0))
    End Sub
End Class
