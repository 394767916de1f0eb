Imports Xunit

Public Class OneTwoHopTests
    Inherits FormTest

    Private ReadOnly form As OneTwoHop.Form1 = Show(New OneTwoHop.Form1())

    Private Function Tiles() As List(Of Button)
        Return CType(GetField(form, "buttons"), List(Of Button))
    End Function

    Private Function Status() As String
        Return CType(GetField(form, "lblStatus"), Label).Text
    End Function

    ''' <summary>Starts rounds from seeded shuffles until the board fits.</summary>
    Private Sub StartWith(fits As Func(Of List(Of Button), Boolean), Optional firstSeed As Integer = 0)
        For seed = firstSeed To firstSeed + 100
            SetField(form, "randomGenerator", New Random(seed))
            FindButton(form, "Start Game").PerformClick()
            If fits(Tiles()) Then Return
            FindButton(form, "Reset").PerformClick()
        Next
    End Sub

    Private Function Tile(text As String) As Button
        Return Tiles().First(Function(b) b.Text = text)
    End Function

    <Fact>
    Public Sub StartDealsAShuffledBoardAndShowsTheTime()
        FindButton(form, "Start Game").PerformClick()
        Assert.Equal(16, CType(GetField(form, "pnlGameArea"), Panel).Controls.Count)
        Assert.All(Tiles(), Sub(b) Assert.True(b.Text = "HOP" OrElse CInt(b.Text) = CInt(b.Tag)))
        Assert.False(FindButton(form, "Start Game").Enabled)
        Assert.True(FindButton(form, "Reset").Enabled)
        Dim time = CType(GetField(form, "lblTime"), Label)
        PumpUntil(Function() time.Text <> "Time: 00:00")
        Assert.Equal("Time: 00:01", time.Text)
    End Sub

    <Fact>
    Public Sub ClickingOneToSixteenInOrderWins()
        ' Seed 2153 shuffles the four HOP tiles into the places that are left off the board.
        StartWith(Function(tiles) tiles.All(Function(b) b.Text <> "HOP"), 2153)
        Tile("1").PerformClick()
        Assert.Equal("Good! Next number is 2", Status())
        Assert.Equal("Score: 10", CType(GetField(form, "lblScore"), Label).Text)
        Assert.Equal(Color.LightGreen, Tile("1").BackColor)
        Assert.False(Tile("1").Enabled)
        For n = 2 To 16
            Tile(n.ToString()).PerformClick()
        Next
        Assert.StartsWith("Congratulations! You completed the game in ", Status())
        Assert.EndsWith(" with score: 160", Status())
    End Sub

    <Fact>
    Public Sub AWrongNumberOrAHopTileEndsTheRound()
        StartWith(Function(tiles) tiles.Any(Function(b) b.Text = "HOP") AndAlso tiles.Any(Function(b) b.Text = "5"))
        Tile("5").PerformClick()
        Assert.Equal("Wrong button! Game Over.", Status())
        Assert.All(Tiles(), Sub(b) Assert.False(b.Enabled))

        FindButton(form, "Reset").PerformClick()
        StartWith(Function(tiles) tiles.Any(Function(b) b.Text = "HOP"))
        Tile("HOP").PerformClick()
        Assert.Equal("You clicked HOP! Game Over.", Status())
        Assert.All(Tiles(), Sub(b) Assert.False(b.Enabled))
    End Sub

    <Fact>
    Public Sub ResetClearsTheBoardAndTheLabels()
        FindButton(form, "Start Game").PerformClick()
        Tiles().First(Function(b) b.Text <> "1").PerformClick()
        FindButton(form, "Reset").PerformClick()
        Assert.Empty(CType(GetField(form, "pnlGameArea"), Panel).Controls)
        Assert.Equal("Score: 0", CType(GetField(form, "lblScore"), Label).Text)
        Assert.Equal("Time: 00:00", CType(GetField(form, "lblTime"), Label).Text)
        Assert.Equal("Click Start to begin!", Status())
        Assert.True(FindButton(form, "Start Game").Enabled)
        Assert.False(FindButton(form, "Reset").Enabled)
    End Sub
End Class
