Imports System.Media
Imports Xunit

''' <summary>
''' Tests the four-in-a-row form through its column buttons. gameBoard is a 6-by-7 integer grid
''' where 0 is empty and 1 or 2 marks a player, with row 5 at the bottom. A click starts a
''' falling-disc animation. Drop steps AnimationTimer_Tick until animatingDisc clears, so each disc
''' has landed before the next click. Tests check landing, turn order, full columns, wins in three
''' directions, draws, the score tally across restarts, and sounds.
''' </summary>
Public Class FourinaRowTests
    Inherits FormTest

    Private ReadOnly form As FourinaRow.Form1 = Show(New FourinaRow.Form1())

    Private Function Board() As Integer(,)
        Return CType(GetField(form, "gameBoard"), Integer(,))
    End Function

    Private Function LabelText(field As String) As String
        Return CType(GetField(form, field), Label).Text
    End Function

    ''' <summary>Clicks the column buttons in turn, running each disc's fall to its end.</summary>
    Private Sub Drop(ParamArray columns As Integer())
        For Each col In columns
            CType(GetField(form, "columnButtons"), Button())(col).PerformClick()
            ' The disc lands only when animatingDisc turns False, so ticks are stepped until then.
            While CBool(GetField(form, "animatingDisc"))
                Invoke(form, "AnimationTimer_Tick", Nothing, EventArgs.Empty)
            End While
        Next
    End Sub

    <Fact>
    Public Sub ADiscFallsToTheLowestFreeCellAndThePlayersAlternate()
        Dim columnButtons = CType(GetField(form, "columnButtons"), Button())
        columnButtons(3).PerformClick()
        ' While a disc falls, every column button is disabled.
        Assert.True(CBool(GetField(form, "animatingDisc")))
        Assert.All(columnButtons, Sub(b) Assert.False(b.Enabled))
        ' Here the form's own timer finishes the fall instead of Drop.
        PumpUntil(Function() Not CBool(GetField(form, "animatingDisc")))
        Assert.Equal(1, Board()(5, 3))
        Assert.Equal("Player 2's turn", LabelText("statusLabel"))
        Drop(3)
        Assert.Equal(2, Board()(4, 3))
        Assert.Equal("Moves: 2", LabelText("movesLabel"))
    End Sub

    <Fact>
    Public Sub AFullColumnIsRefused()
        ' Column 0 holds six discs, so the seventh drop is refused with a message and the move
        ' count stays at 6.
        Drop(0, 0, 0, 0, 0, 0, 0)
        Assert.Equal({"This column is full! Choose another column."}, Messages)
        Assert.Equal("Moves: 6", LabelText("movesLabel"))
    End Sub

    <Fact>
    Public Sub FourInARowAColumnOrADiagonalWins()
        ' Player 1 drops in columns 0 to 3 on the bottom row while player 2 stacks on 0 to 2, so
        ' move seven wins across.
        Drop(0, 0, 1, 1, 2, 2, 3)
        Assert.Equal("Player 1 wins!", LabelText("statusLabel"))
        ' After a win, further drops do not land.
        Drop(4)
        Assert.Equal(0, Board()(5, 4))
        FindButton(form, "Restart Game").PerformClick()
        ' Player 2's four drops all go into column 1, filling rows 5 to 2 for a vertical win on
        ' move eight.
        Drop(0, 1, 0, 1, 0, 1, 6, 1)
        Assert.Equal("Player 2 wins!", LabelText("statusLabel"))
        FindButton(form, "Restart Game").PerformClick()
        ' Player 1 ends with (5,0), (4,1), (3,2), (2,3), a rising diagonal completed on move
        ' eleven.
        Drop(0, 1, 1, 2, 2, 3, 2, 3, 3, 6, 3)
        Assert.Equal("Player 1 wins!", LabelText("statusLabel"))
        ' Restart keeps the tally: two wins for player 1 and one for player 2.
        Assert.Equal("Score: Player 1 - 2 | Player 2 - 1", LabelText("scoreLabel"))
    End Sub

    <Fact>
    Public Sub AFullBoardWithoutFourIsADraw()
        ' Each column alternates 1 and 2 going down. The shift pairs the columns, so row 0 reads
        ' 1,1,2,2,1,1,2 and no four match. Cell (0,6) is then emptied for the last move.
        Dim shift = {0, 0, 1, 1, 0, 0, 1}, cells = Board()
        For r = 0 To 5
            For c = 0 To 6
                cells(r, c) = 1 + (r + shift(c)) Mod 2
            Next
        Next
        cells(0, 6) = 0
        ' (0,6) held a 2 in the pattern, so player 2 drops there to fill the board.
        SetField(form, "currentPlayer", 2)
        Drop(6)
        Assert.Equal("It's a draw!", LabelText("statusLabel"))
        ' A draw leaves the tally unchanged.
        Assert.Equal("Score: Player 1 - 0 | Player 2 - 0", LabelText("scoreLabel"))
    End Sub

    <Fact>
    Public Sub RestartKeepsTheTallyAndNewGameClearsIt()
        Drop(0, 0, 1, 1, 2, 2, 3)
        FindButton(form, "Restart Game").PerformClick()
        Assert.Equal(0, Board()(5, 0))
        Assert.Equal("Player 1's turn", LabelText("statusLabel"))
        Assert.Equal("Moves: 0", LabelText("movesLabel"))
        Assert.Equal("Score: Player 1 - 1 | Player 2 - 0", LabelText("scoreLabel"))
        ' New Game, unlike Restart, zeroes the tally.
        FindButton(form, "New Game").PerformClick()
        Assert.Equal("Score: Player 1 - 0 | Player 2 - 0", LabelText("scoreLabel"))
        ' A disc still falling when Restart is clicked never lands on the new board.
        Dim columnButtons = CType(GetField(form, "columnButtons"), Button())
        columnButtons(2).PerformClick()
        FindButton(form, "Restart Game").PerformClick()
        Assert.All(columnButtons, Sub(b) Assert.True(b.Enabled))
        ' One second of message pumping gives the form's timer time to finish any fall that was
        ' still running.
        Pump(1000)
        Assert.Equal(0, Board()(5, 2))
        Assert.Equal("Moves: 0", LabelText("movesLabel"))
    End Sub

    <Fact>
    Public Sub TheSoundsAreLoadedAndADropPlaysOne()
        For Each name In {"dropSound", "winSound", "drawSound"}
            ' All three players are loaded once the form is shown.
            Assert.True(CType(GetField(form, name), SoundPlayer).IsLoadCompleted, name)
        Next
        ' A fresh player for the same file loads only when it is played.
        Dim player As New SoundPlayer(CType(GetField(form, "dropSound"), SoundPlayer).SoundLocation)
        ' The drop sound is swapped for an unloaded player of the same file, so loading it shows
        ' that a drop played it.
        SetField(form, "dropSound", player)
        Drop(0)
        ' The play, and so the load, runs on a pool thread.
        PumpUntil(Function() player.IsLoadCompleted)
        Assert.True(player.IsLoadCompleted)
    End Sub
End Class
