Imports Xunit

''' <summary>
''' Plays the battleship form through its own buttons. Clicks on the player grid place the fleet,
''' and clicks on the enemy grid fire. The enemy's shot is taken by setting playerTurn to False and
''' calling Timer1_Tick. The playerGrid and enemyGrid arrays hold cell objects whose HasShip, IsHit
''' and Button properties are read by name. That lets the tests find ship and water cells without
''' knowing where the random enemy fleet lies. PlaceFleet must run before any firing, because the
''' enemy fleet only appears once the fifth player ship is placed.
''' </summary>
Public Class BattleShipTests
    Inherits FormTest

    Private ReadOnly form As BattleShip.Form1 = Show(New BattleShip.Form1())

    Private Function Grid(name As String) As Panel
        ' Field names are built as "_" plus player or enemy plus "GridPanel".
        Return CType(GetField(form, "_" & name & "GridPanel"), Panel)
    End Function

    Private Function Cell(name As String, row As Integer, col As Integer) As Button
        ' Each cell button's Tag is Point(row, col), so X holds the row here; Single fails if the
        ' cell is missing or doubled.
        Return Grid(name).Controls.OfType(Of Button)().Single(Function(b) b.Tag.Equals(New Point(row, col)))
    End Function

    Private Function Status() As String
        Return CType(GetField(form, "_statusLabel"), Label).Text
    End Function

    Private Function Counter(prefix As String) As String
        ' Single requires exactly one label on the form whose text starts with the prefix.
        Return form.Controls.OfType(Of Label)().Single(Function(l) l.Text.StartsWith(prefix)).Text
    End Function

    ''' <summary>Gives the enemy shots until the status starts with the given text, 500 at most.</summary>
    Private Sub EnemyFiresUntil(status As String)
        ' The status is checked before each shot, so no extra shot follows once it matches. After
        ' 500 tries the loop simply returns and the caller's assertion reports the failure.
        For i = 1 To 500
            If Me.Status().StartsWith(status) Then Return
            ' Setting playerTurn to False before each tick gives the enemy every shot, whatever
            ' the previous shot left it as.
            SetField(form, "playerTurn", False)
            Invoke(form, "Timer1_Tick", Nothing, EventArgs.Empty)
        Next
    End Sub

    Private Function GridFlags(name As String, flag As String) As IEnumerable(Of Boolean)
        ' The grid is a two-dimensional array; Cast flattens it into one sequence, giving one flag
        ' per cell.
        Return CType(GetField(form, name & "Grid"), Array).Cast(Of Object)().Select(Function(c) CBool(c.GetType().GetProperty(flag).GetValue(c)))
    End Function

    ''' <summary>The enemy cells that hold a ship, and those that do not.</summary>
    Private Function EnemyCells(withShip As Boolean) As List(Of Button)
        Dim cells = CType(GetField(form, "enemyGrid"), Array).Cast(Of Object)()
        Return cells.Where(Function(c) CBool(c.GetType().GetProperty("HasShip").GetValue(c)) = withShip).
            Select(Function(c) CType(c.GetType().GetProperty("Button").GetValue(c), Button)).ToList()
    End Function

    Private Sub PlaceFleet()
        ' Each click in column 0 places the next ship rightward from there, so rows 0 to 4 hold
        ' the whole 17-cell fleet.
        For row = 0 To 4
            Cell("player", row, 0).PerformClick()
        Next
    End Sub

    <Fact>
    Public Sub TheFleetIsPlacedRightOrElseDownThenTheEnemyFleet()
        Cell("player", 0, 0).PerformClick()
        ' The first ship from (0,0) runs right over columns 0 to 4.
        Assert.All(Enumerable.Range(0, 5), Sub(c) Assert.Equal(Color.DarkGreen, Cell("player", 0, c).BackColor))
        Assert.Equal("Ships placed: 1/5", CType(GetField(form, "_shipStatusLabel"), Label).Text)
        ' The grid is 8 by 8 (64 buttons), so a four-cell ship at column 5 would need column 8; it
        ' goes down rows 0 to 3 instead.
        Cell("player", 0, 5).PerformClick()
        Assert.All(Enumerable.Range(0, 4), Sub(r) Assert.Equal(Color.DarkGreen, Cell("player", r, 5).BackColor))
        ' In the bottom-right corner neither direction has room, so the placement is refused and
        ' the ship count stays.
        Cell("player", 7, 7).PerformClick()
        Assert.Equal("Cannot place Cruiser here. Try another location.", Status())
        ' No enemy ships exist until the player's fleet is complete.
        Assert.Empty(GridFlags("enemy", "HasShip").Where(Function(s) s))
        For row = 2 To 4
            Cell("player", row, 0).PerformClick()
        Next
        Assert.Equal("Ships placed: 5/5 - Ready to battle!", CType(GetField(form, "_shipStatusLabel"), Label).Text)
        Assert.Equal(17, GridFlags("player", "HasShip").Count(Function(s) s))
        ' Completing the fifth ship places an enemy fleet of the same 17 cells.
        Assert.Equal(17, GridFlags("enemy", "HasShip").Count(Function(s) s))
    End Sub

    <Fact>
    Public Sub AHitFiresAgainAMissPassesTheTurnAndACellIsFiredAtOnce()
        PlaceFleet()
        Dim ship = EnemyCells(True)(0)
        ship.PerformClick()
        ' A hit shows X on red, and the turn stays with the player.
        Assert.Equal(("X", Color.Red), (ship.Text, ship.BackColor))
        Assert.Equal("Hit! You scored a hit!", Status())
        Assert.True(CBool(GetField(form, "playerTurn")))
        ' A second click on the same cell only changes the status.
        ship.PerformClick()
        Assert.Equal("You already attacked this location!", Status())
        Dim water = EnemyCells(False)(0)
        water.PerformClick()
        Assert.Equal("•", water.Text)
        Assert.Equal("Miss! Enemy's turn...", Status())
        Assert.False(CBool(GetField(form, "playerTurn")))
    End Sub

    <Fact>
    Public Sub SeventeenHitsIsVictory()
        PlaceFleet()
        ' Hits keep the turn, so all 17 clicks count as shots.
        For Each ship In EnemyCells(True)
            ship.PerformClick()
        Next
        Assert.Equal("VICTORY! You sunk all enemy ships!", Status())
        Assert.Equal("Your Hits: 17", Counter("Your Hits:"))
        ' After victory a further click changes nothing.
        EnemyCells(False)(0).PerformClick()
        Assert.Equal("VICTORY! You sunk all enemy ships!", Status())
    End Sub

    <Fact>
    Public Sub AfterAMissTheEnemyFiresOneShot()
        PlaceFleet()
        EnemyCells(False)(0).PerformClick()
        ' This time the enemy's shot comes from the form's own timer, so the test waits until the
        ' miss status is replaced.
        PumpUntil(Function() Status() <> "Miss! Enemy's turn...")
        ' Exactly one player cell has text, so the enemy fired exactly one shot.
        Dim shot = Grid("player").Controls.OfType(Of Button)().Single(Function(b) b.Text <> "")
        If shot.Text = "X" Then
            Assert.Equal(("Enemy hit your ship!", Color.Orange), (Status(), shot.BackColor))
        Else
            Assert.Equal(("Enemy missed! Your turn...", "•"), (Status(), shot.Text))
            Assert.True(CBool(GetField(form, "playerTurn")))
        End If
        Assert.Equal(1, GridFlags("player", "IsHit").Count(Function(h) h))
    End Sub

    <Fact>
    Public Sub LateInTheGameTheEnemyStillFindsTheOneCellNotFiredAt()
        PlaceFleet()
        Dim cells = CType(GetField(form, "playerGrid"), Array).Cast(Of Object)().ToList()
        ' Looks up a cell property by name, as in GridFlags.
        Dim prop = Function(c As Object, name As String) c.GetType().GetProperty(name)
        ' Each water cell in turn is the only one not yet fired at; 100 random draws miss it about one time in five.
        For Each free In cells.Where(Function(c) Not CBool(prop(c, "HasShip").GetValue(c)))
            For Each c In cells
                ' Every cell but free is marked as already hit, leaving exactly one target.
                prop(c, "IsHit").SetValue(c, c IsNot free)
            Next
            SetField(form, "playerTurn", False)
            Invoke(form, "Timer1_Tick", Nothing, EventArgs.Empty)
            ' The single shot must land on free, a water cell, so it shows the miss mark.
            Assert.Equal("•", CType(prop(free, "Button").GetValue(free), Button).Text)
        Next
        ' Every forced shot hit water, so the enemy hit count stays 0.
        Assert.Equal(0, GetField(form, "enemyHits"))
    End Sub

    <Fact>
    Public Sub SeventeenEnemyHitsIsDefeat()
        PlaceFleet()
        ' Seventeen player ship cells mean seventeen enemy hits end the game.
        EnemyFiresUntil("DEFEAT")
        Assert.Equal("DEFEAT! All your ships have been sunk!", Status())
        Assert.Equal(17, GetField(form, "enemyHits"))
        Assert.Equal("Enemy Hits: 17", Counter("Enemy Hits:"))
    End Sub

    <Fact>
    Public Sub RestartMakesBothGridsNewAndPlacingStartsAgain()
        PlaceFleet()
        ' One hit on each side first, so the counters are non-zero before the restart.
        EnemyCells(True)(0).PerformClick()
        EnemyFiresUntil("Enemy hit your ship!")
        Assert.Equal(("Your Hits: 1", "Enemy Hits: 1"), (Counter("Your Hits:"), Counter("Enemy Hits:")))
        ' The old button is kept to show that the restart builds new cell buttons rather than
        ' clearing the old ones.
        Dim oldCell = Cell("enemy", 0, 0)
        FindButton(form, "Restart Game").PerformClick()
        Assert.Equal(("Your Hits: 0", "Enemy Hits: 0"), (Counter("Your Hits:"), Counter("Enemy Hits:")))
        Assert.Equal(64, Grid("enemy").Controls.Count)
        Assert.NotSame(oldCell, Cell("enemy", 0, 0))
        Assert.Equal("Game restarted! Place your ships on your grid.", Status())
        Assert.Equal("Ships placed: 0/5", CType(GetField(form, "_shipStatusLabel"), Label).Text)
        Assert.DoesNotContain(True, GridFlags("player", "HasShip"))
        ' Placement starts again with the first ship: five cells along the bottom row fit.
        Cell("player", 7, 0).PerformClick()
        Assert.Equal("Ships placed: 1/5", CType(GetField(form, "_shipStatusLabel"), Label).Text)
    End Sub
End Class
