''' <summary>
''' A two-board naval battle game in Windows Forms, played between a person and a random computer
''' opponent. The constructor builds fixed controls, then InitializeGame fills two 8×8 button panels
''' backed by GridCell arrays and resets all counters. Clicks on the left grid place the player's
''' ships one by one, and once every ship has cells the enemy fleet is scattered at random and
''' gameStarted turns on. Clicks on the right grid fire shots: a hit keeps the turn, while a miss
''' clears playerTurn and starts Timer1, whose tick runs one EnemyTurn. The gameStarted and
''' playerTurn flags gate every handler, and either side wins on reaching the total of all ship
''' sizes.
''' </summary>
Public Class Form1

    ' Game constants
    Private Const GRID_SIZE As Integer = 8
    ''' <summary>
    ''' Each cell is a square button this many pixels wide, so each panel is GRID_SIZE × CELL_SIZE =
    ''' 320 pixels on a side.
    ''' </summary>
    Private Const CELL_SIZE As Integer = 40
    Private Const SHIP_COUNT As Integer = 5

    ' Game variables
    Private playerGrid(,) As GridCell
    ''' <summary>
    ''' Both grids are indexed (row, col) and hold one GridCell per button; they are rebuilt by the
    ''' ReDim in InitializeGame on every restart.
    ''' </summary>
    Private enemyGrid(,) As GridCell
    ''' <summary>
    ''' Holds only the player's fleet; enemy ships exist only as HasShip flags. The sum of these
    ''' sizes, 5+4+3+3+2 = 17, is also the hit count that ends the game for either side.
    ''' </summary>
    Private ships As List(Of Ship)
    Private gameStarted As Boolean = False
    Private playerTurn As Boolean = True
    ''' <summary>
    ''' Counts enemy shots that landed on the player's ships, while playerHits counts the player's
    ''' hits on the enemy grid.
    ''' </summary>
    Private enemyHits As Integer = 0
    Private playerHits As Integer = 0

    ' Ship definitions
    Private ReadOnly shipDefinitions As New Dictionary(Of String, Integer) From {
        {"Carrier", 5},
        {"Battleship", 4},
        {"Cruiser", 3},
        {"Submarine", 3},
        {"Destroyer", 2}
    }

    Private WithEvents playerGridPanel As Panel
    Private WithEvents enemyGridPanel As Panel
    Private WithEvents statusLabel As Label
    Private WithEvents restartButton As Button
    Private WithEvents shipStatusLabel As Label

    ' Cell class for game state
    Private Class GridCell
        Public Property Button As Button
        Public Property HasShip As Boolean = False
        ''' <summary>
        ''' True once the cell has been fired at, whether it was a hit or a miss, so it blocks a
        ''' second shot at that cell.
        ''' </summary>
        Public Property IsHit As Boolean = False
        ''' <summary>
        ''' Only set on the player grid; enemy placement sets HasShip alone.
        ''' </summary>
        Public Property ShipName As String = ""
    End Class

    ' Ship class
    Private Class Ship
        Public Property Name As String
        Public Property Size As Integer
        ''' <summary>
        ''' An empty list means the ship is not placed yet, which is how PlayerGrid_Click and
        ''' UpdateShipStatus pick and count ships. Points store (row, col) in (X, Y).
        ''' </summary>
        Public Property Positions As List(Of Point)
        Public Property Hits As Integer = 0
        Public Property IsSunk As Boolean = False

        Public Sub New(name As String, size As Integer)
            Me.Name = name
            Me.Size = size
            Me.Positions = New List(Of Point)()
        End Sub
    End Class

    Public Sub New()
        CreateControls()
        ' CreateControls must run first, because InitializeGame adds buttons to panels it
        ' creates.
        InitializeGame()
    End Sub

    ''' <summary>
    ''' Lays out every control at fixed pixel positions. The two score labels are kept in no field;
    ''' UpdateScore finds them by the text they start with, so their text has to keep those
    ''' prefixes.
    ''' </summary>
    Private Sub CreateControls()
        ' Set form properties
        Me.Text = "Naval Battle Game"
        Me.Size = New Size(900, 700)
        Me.StartPosition = FormStartPosition.CenterScreen

        ' Title label
        Dim titleLabel As New Label With {
            .Text = "NAVAL BATTLE",
            .Font = New Font("Arial", 24, FontStyle.Bold),
            .ForeColor = Color.DarkBlue,
            .Size = New Size(300, CELL_SIZE),
            .Location = New Point(300, 20),
            .TextAlign = ContentAlignment.MiddleCenter
        }
        Me.Controls.Add(titleLabel)

        ' Player grid label
        Dim playerLabel As New Label With {
            .Text = "YOUR FLEET",
            .Font = New Font("Arial", 12, FontStyle.Bold),
            .ForeColor = Color.DarkGreen,
            .Size = New Size(200, 30),
            .Location = New Point(50, 80),
            .TextAlign = ContentAlignment.MiddleLeft
        }
        Me.Controls.Add(playerLabel)

        ' Enemy grid label
        Dim enemyLabel As New Label With {
            .Text = "ENEMY WATERS",
            .Font = New Font("Arial", 12, FontStyle.Bold),
            .ForeColor = Color.DarkRed,
            .Size = New Size(200, 30),
            .Location = New Point(450, 80),
            .TextAlign = ContentAlignment.MiddleLeft
        }
        Me.Controls.Add(enemyLabel)

        ' Player grid panel
        playerGridPanel = New Panel With {
            .Size = New Size(GRID_SIZE * CELL_SIZE, GRID_SIZE * CELL_SIZE),
            .Location = New Point(50, 120),
            .BorderStyle = BorderStyle.FixedSingle
        }
        Me.Controls.Add(playerGridPanel)

        ' Enemy grid panel
        enemyGridPanel = New Panel With {
            .Size = New Size(GRID_SIZE * CELL_SIZE, GRID_SIZE * CELL_SIZE),
            .Location = New Point(450, 120),
            .BorderStyle = BorderStyle.FixedSingle
        }
        Me.Controls.Add(enemyGridPanel)

        ' Status label
        statusLabel = New Label With {
            .Text = "Place your ships! Click on your grid to position ships.",
            .Font = New Font("Arial", 10, FontStyle.Regular),
            .Size = New Size(800, 30),
            .Location = New Point(50, 600),
            .TextAlign = ContentAlignment.MiddleLeft
        }
        Me.Controls.Add(statusLabel)

        ' Ship status label
        shipStatusLabel = New Label With {
            .Text = "Ships to place: Carrier (5), Battleship (4), Cruiser (3), Submarine (3), Destroyer (2)",
            .Font = New Font("Arial", 9, FontStyle.Italic),
            .Size = New Size(800, 30),
            .Location = New Point(50, 630),
            .ForeColor = Color.DarkSlateGray
        }
        Me.Controls.Add(shipStatusLabel)

        ' Restart button
        restartButton = New Button With {
            .Text = "Restart Game",
            .Size = New Size(120, CELL_SIZE),
            .Location = New Point(390, 480),
            .Font = New Font("Arial", 10, FontStyle.Bold),
            .BackColor = Color.LightGray
        }
        ' The handler is wired here with AddHandler rather than a Handles clause, so it is
        ' attached exactly once for the form's lifetime.
        AddHandler restartButton.Click, AddressOf RestartGame
        Me.Controls.Add(restartButton)

        ' Score labels
        Dim playerScoreLabel As New Label With {
            .Text = "Your Hits: 0",
            .Font = New Font("Arial", 10, FontStyle.Bold),
            .Size = New Size(150, 25),
            .Location = New Point(50, 550),
            .ForeColor = Color.DarkGreen
        }
        ' This label and the next are found later only by their "Your Hits:" and "Enemy Hits:"
        ' prefixes.
        Me.Controls.Add(playerScoreLabel)

        Dim enemyScoreLabel As New Label With {
            .Text = "Enemy Hits: 0",
            .Font = New Font("Arial", 10, FontStyle.Bold),
            .Size = New Size(150, 25),
            .Location = New Point(450, 550),
            .ForeColor = Color.DarkRed
        }
        Me.Controls.Add(enemyScoreLabel)
    End Sub

    ''' <summary>
    ''' Builds fresh cells and buttons for both grids and resets the turn and score state. The
    ''' panels must be empty beforehand, which RestartGame ensures, or old buttons would stay
    ''' beneath the new ones.
    ''' </summary>
    Private Sub InitializeGame()
        ' Initialize game grids
        ReDim playerGrid(GRID_SIZE - 1, GRID_SIZE - 1)
        ReDim enemyGrid(GRID_SIZE - 1, GRID_SIZE - 1)

        ' Initialize ships list
        ships = New List(Of Ship)()

        ' Create player grid buttons
        For row As Integer = 0 To GRID_SIZE - 1
            For col As Integer = 0 To GRID_SIZE - 1
                Dim cell As New GridCell
                ' Location puts col on x and row on y, while Tag stores Point(row, col). Tag.X is
                ' therefore the row, which is how the click handlers read it back.
                Dim btn As New Button With {
                    .Size = New Size(CELL_SIZE, CELL_SIZE),
                    .Location = New Point(col * CELL_SIZE, row * CELL_SIZE),
                    .Tag = New Point(row, col),
                    .BackColor = Color.LightBlue,
                    .FlatStyle = FlatStyle.Flat
                }
                AddHandler btn.Click, AddressOf PlayerGrid_Click

                cell.Button = btn
                playerGrid(row, col) = cell
                playerGridPanel.Controls.Add(btn)
            Next
        Next

        ' Create enemy grid buttons
        For row As Integer = 0 To GRID_SIZE - 1
            For col As Integer = 0 To GRID_SIZE - 1
                Dim cell As New GridCell
                Dim btn As New Button With {
                    .Size = New Size(CELL_SIZE, CELL_SIZE),
                    .Location = New Point(col * CELL_SIZE, row * CELL_SIZE),
                    .Tag = New Point(row, col),
                    .BackColor = Color.LightGray,
                    .FlatStyle = FlatStyle.Flat
                }
                AddHandler btn.Click, AddressOf EnemyGrid_Click

                cell.Button = btn
                enemyGrid(row, col) = cell
                enemyGridPanel.Controls.Add(btn)
            Next
        Next

        ' Create ships to place
        For Each shipDef In shipDefinitions
            ' The order of this list sets the order in which the player is asked to place ships.
            ships.Add(New Ship(shipDef.Key, shipDef.Value))
        Next

        gameStarted = False
        playerTurn = True
        playerHits = 0
        enemyHits = 0
        ' Refreshes both score labels to 0 and overwrites the initial ship list text with "Ships
        ' placed: 0/5".
        UpdateScore()

        UpdateShipStatus()
    End Sub

    ''' <summary>
    ''' Each click places the next unplaced ship with its first cell at the clicked square, running
    ''' right if it fits and otherwise running down. Once every ship has a position, placement ends
    ''' and the enemy fleet is generated.
    ''' </summary>
    Private Sub PlayerGrid_Click(sender As Object, e As EventArgs)
        If gameStarted Then Return

        Dim btn As Button = CType(sender, Button)
        Dim pos As Point = CType(btn.Tag, Point)
        Dim row As Integer = pos.X
        Dim col As Integer = pos.Y

        ' Find next ship to place
        Dim currentShip As Ship = ships.FirstOrDefault(Function(s) Not s.Positions.Any())
        ' Reached only if no ship is left without positions while gameStarted is still false. In
        ' that case the game is marked started without placing enemy ships.
        If currentShip Is Nothing Then
            statusLabel.Text = "All ships placed! Click 'Restart Game' to play again or start attacking enemy grid."
            gameStarted = True
            Return
        End If

        ' Check if we can place the ship (try horizontal first, then vertical)
        If CanPlaceShip(row, col, currentShip.Size, True) Then
            ' Example: a Carrier (size 5) clicked at col 4 fails horizontally because 4+5 > 8, and
            ' it is placed vertically if its row is 3 or less and those cells are empty.
            PlaceShip(row, col, currentShip, True)
        ElseIf CanPlaceShip(row, col, currentShip.Size, False) Then
            PlaceShip(row, col, currentShip, False)
        Else
            statusLabel.Text = $"Cannot place {currentShip.Name} here. Try another location."
            Return
        End If

        ' Updated before the all-placed check, so the last placement shows "5/5 - Ready to
        ' battle!".
        UpdateShipStatus()

        ' Check if all ships are placed
        If ships.All(Function(s) s.Positions.Count > 0) Then
            statusLabel.Text = "All ships placed! Attack enemy grid by clicking on it."
            ' gameStarted must be set here, since the next click on the left grid would otherwise
            ' try to place more ships.
            gameStarted = True
            PlaceEnemyShips() ' Auto-place enemy ships
        End If
    End Sub

    ''' <summary>
    ''' Returns whether size cells starting at (row, col) fit inside the player grid and none
    ''' already holds a ship. Ships may touch each other; only overlap is refused.
    ''' </summary>
    Private Function CanPlaceShip(row As Integer, col As Integer, size As Integer, horizontal As Boolean) As Boolean
        If horizontal Then
            ' Check if ship fits horizontally
            If col + size > GRID_SIZE Then Return False
            ' This loop is reached only after the bounds test, so every index stays within
            ' 0..GRID_SIZE-1.
            For i As Integer = col To col + size - 1
                If playerGrid(row, i).HasShip Then Return False
            Next
        Else
            ' Check if ship fits vertically
            If row + size > GRID_SIZE Then Return False
            For i As Integer = row To row + size - 1
                If playerGrid(i, col).HasShip Then Return False
            Next
        End If
        Return True
    End Function

    ''' <summary>
    ''' Assumes CanPlaceShip has just returned true for the same arguments. It marks the cells,
    ''' colours them dark green and records them in ship.Positions.
    ''' </summary>
    Private Sub PlaceShip(row As Integer, col As Integer, ship As Ship, horizontal As Boolean)
        ship.Positions.Clear()

        If horizontal Then
            For i As Integer = col To col + ship.Size - 1
                playerGrid(row, i).HasShip = True
                playerGrid(row, i).ShipName = ship.Name
                playerGrid(row, i).Button.BackColor = Color.DarkGreen
                ship.Positions.Add(New Point(row, i))
            Next
        Else
            For i As Integer = row To row + ship.Size - 1
                playerGrid(i, col).HasShip = True
                playerGrid(i, col).ShipName = ship.Name
                playerGrid(i, col).Button.BackColor = Color.DarkGreen
                ship.Positions.Add(New Point(i, col))
            Next
        End If
    End Sub

    ''' <summary>
    ''' Places one enemy ship per definition by drawing random origins and orientations until one
    ''' fits. The enemy buttons are not recoloured, so these ships stay hidden.
    ''' </summary>
    Private Sub PlaceEnemyShips()
        Dim rng As New Random()
        For Each shipDef In shipDefinitions
            Dim placed As Boolean = False
            ' Retries without a limit; with 17 of 64 cells used at most, a fitting draw comes
            ' quickly.
            While Not placed
                Dim row As Integer = rng.Next(0, GRID_SIZE)
                Dim col As Integer = rng.Next(0, GRID_SIZE)
                Dim horizontal As Boolean = rng.Next(0, 2) = 0

                If CanPlaceEnemyShip(row, col, shipDef.Value, horizontal) Then
                    PlaceEnemyShip(row, col, shipDef.Value, horizontal)
                    placed = True
                End If
            End While
        Next
    End Sub

    ''' <summary>
    ''' Same fit and overlap test as CanPlaceShip, but against enemyGrid.
    ''' </summary>
    Private Function CanPlaceEnemyShip(row As Integer, col As Integer, size As Integer, horizontal As Boolean) As Boolean
        If horizontal Then
            If col + size > GRID_SIZE Then Return False
            For i As Integer = col To col + size - 1
                If enemyGrid(row, i).HasShip Then Return False
            Next
        Else
            If row + size > GRID_SIZE Then Return False
            For i As Integer = row To row + size - 1
                If enemyGrid(i, col).HasShip Then Return False
            Next
        End If
        Return True
    End Function

    ''' <summary>
    ''' Sets only HasShip. Shots resolve against this flag alone, since no Ship object tracks the
    ''' enemy fleet.
    ''' </summary>
    Private Sub PlaceEnemyShip(row As Integer, col As Integer, size As Integer, horizontal As Boolean)
        If horizontal Then
            For i As Integer = col To col + size - 1
                enemyGrid(row, i).HasShip = True
            Next
        Else
            For i As Integer = row To row + size - 1
                enemyGrid(i, col).HasShip = True
            Next
        End If
    End Sub

    Private Sub EnemyGrid_Click(sender As Object, e As EventArgs)
        ' Shots are ignored during placement, while the enemy turn is pending, and after the game
        ' ends, because both end states leave playerTurn false.
        If Not gameStarted Or Not playerTurn Then Return

        Dim btn As Button = CType(sender, Button)
        Dim pos As Point = CType(btn.Tag, Point)
        Dim row As Integer = pos.X
        Dim col As Integer = pos.Y

        ' Check if already attacked
        If enemyGrid(row, col).IsHit Then
            ' A repeat click costs nothing and keeps the player's turn.
            statusLabel.Text = "You already attacked this location!"
            Return
        End If

        ' Mark as hit
        enemyGrid(row, col).IsHit = True

        ' A hit leaves playerTurn true, so the player fires again, and only a miss passes the
        ' turn.
        If enemyGrid(row, col).HasShip Then
            ' Hit!
            btn.BackColor = Color.Red
            btn.Text = "X"
            ' Because repeat shots are refused above, playerHits counts distinct ship cells, and
            ' reaching 17 means every enemy ship cell has been hit.
            playerHits += 1

            statusLabel.Text = "Hit! You scored a hit!"

            ' Check for victory
            If playerHits = ships.Sum(Function(s) s.Size) Then
                statusLabel.Text = "VICTORY! You sunk all enemy ships!"
                ' Clearing playerTurn without starting the timer freezes both boards until a
                ' restart.
                playerTurn = False
                UpdateScore()
                Return
            End If
        Else
            ' Miss
            btn.BackColor = Color.DarkGray
            btn.Text = "•"
            statusLabel.Text = "Miss! Enemy's turn..."
            ' Turn handover must happen before the timer starts, because EnemyTurn returns at once
            ' while playerTurn is still true.
            playerTurn = False

            ' Enemy turn after a short delay
            Timer1.Start()
        End If

        ' Not reached on victory, which updates the score itself before returning.
        UpdateScore()
    End Sub

    ''' <summary>
    ''' Timer1 delays the enemy's reply so the player's result is visible first. Its tick handler
    ''' stops it, so each miss yields one enemy shot.
    ''' </summary>
    Private WithEvents Timer1 As New Timer

    Private Sub Timer1_Tick(sender As Object, e As EventArgs) Handles Timer1.Tick
        ' Stopped before EnemyTurn runs so a single start gives a single tick.
        Timer1.Stop()
        EnemyTurn()
    End Sub

    Private Sub EnemyTurn()
        ' This guard also covers a restart while the timer is pending: InitializeGame clears
        ' gameStarted, so the late tick does nothing.
        If Not gameStarted Or playerTurn Then Return

        ' Up to 100 random draws are made for a cell not yet fired at, and the fallback below
        ' finds one whenever they all fail.
        Dim rng As New Random()
        Dim row, col As Integer
        Dim attempts As Integer = 0

        ' Find a random cell that hasn't been attacked yet
        Do
            row = rng.Next(0, GRID_SIZE)
            col = rng.Next(0, GRID_SIZE)
            attempts += 1
        Loop While playerGrid(row, col).IsHit And attempts < 100

        ' When all 100 draws land on cells already fired at, the first cell not yet fired at is
        ' taken, so no cell is fired at twice. One is always left, because the enemy fires once for
        ' each of the player's misses, and there are at most 47 of those.
        If playerGrid(row, col).IsHit Then
            ' Scans cells in row-major order; for example, index 10 maps to row 10 \ 8 = 1 and col
            ' 10 Mod 8 = 2.
            Dim free As Integer = Enumerable.Range(0, GRID_SIZE * GRID_SIZE).First(Function(i) Not playerGrid(i \ GRID_SIZE, i Mod GRID_SIZE).IsHit)
            row = free \ GRID_SIZE
            col = free Mod GRID_SIZE
        End If

        ' Mark as hit
        playerGrid(row, col).IsHit = True

        ' Unlike the player, the enemy fires once per turn whether it hits or misses.
        If playerGrid(row, col).HasShip Then
            ' Enemy hit
            playerGrid(row, col).Button.BackColor = Color.Orange
            playerGrid(row, col).Button.Text = "X"
            ' Each player cell is fired at no more than once, so 17 enemy hits means every placed
            ' ship cell was struck.
            enemyHits += 1

            statusLabel.Text = "Enemy hit your ship!"

            ' Check for defeat
            If enemyHits = ships.Sum(Function(s) s.Size) Then
                statusLabel.Text = "DEFEAT! All your ships have been sunk!"
                ' playerTurn stays false after a defeat, which blocks further shots on the enemy
                ' grid.
                playerTurn = False
                UpdateScore()
                Return
            End If
        Else
            ' Enemy miss
            playerGrid(row, col).Button.BackColor = Color.LightGray
            playerGrid(row, col).Button.Text = "•"
            statusLabel.Text = "Enemy missed! Your turn..."
        End If

        ' Player's turn
        playerTurn = True
        ' Runs after every enemy shot that does not end the game, after control has been handed
        ' back above.
        UpdateScore()
    End Sub

    Private Sub UpdateScore()
        ' Update score labels
        For Each ctrl As Object In Me.Controls
            ' Matching by text prefix touches only the two score labels; the title, grid, status
            ' and ship labels never start with either prefix.
            If TypeOf ctrl Is Label Then
                Dim lbl As Label = CType(ctrl, Label)
                If lbl.Text.StartsWith("Your Hits:") Then
                    lbl.Text = $"Your Hits: {playerHits}"
                ElseIf lbl.Text.StartsWith("Enemy Hits:") Then
                    lbl.Text = $"Enemy Hits: {enemyHits}"
                End If
            End If
        Next
    End Sub

    Private Sub UpdateShipStatus()
        ' Counts ships with at least one recorded cell. For example, after placing the Carrier and
        ' Battleship the label reads "Ships placed: 2/5".
        Dim shipsPlaced As Integer = ships.Where(Function(s) s.Positions.Count > 0).Count()
        Dim totalShips As Integer = ships.Count

        shipStatusLabel.Text = $"Ships placed: {shipsPlaced}/{totalShips}"

        If shipsPlaced = totalShips Then
            shipStatusLabel.Text += " - Ready to battle!"
        End If
    End Sub

    ''' <summary>
    ''' Resets both boards and all state mid-game or after it ends, so new ships can be placed.
    ''' </summary>
    Private Sub RestartGame(sender As Object, e As EventArgs)
        ' Clear both grids. The old buttons are disposed, so their handles are released.
        For Each btn As Control In playerGridPanel.Controls.Cast(Of Control)().Concat(enemyGridPanel.Controls.Cast(Of Control)()).ToList()
            ' The buttons are copied with ToList first, because disposing a control removes it
            ' from its parent's Controls collection, which cannot change while it is being
            ' enumerated.
            btn.Dispose()
        Next
        ' Clears anything left in the panels, so InitializeGame adds its buttons to empty panels.
        playerGridPanel.Controls.Clear()
        enemyGridPanel.Controls.Clear()

        ' Reinitialize game
        InitializeGame()

        ' Set after InitializeGame so it replaces whatever message the previous game left.
        statusLabel.Text = "Game restarted! Place your ships on your grid."
    End Sub

    Protected Overrides Sub OnFormClosing(e As FormClosingEventArgs)
        ' The timer is created outside the designer's component list and is disposed here, so a
        ' pending tick cannot run EnemyTurn once the form starts closing.
        Timer1.Dispose()
        MyBase.OnFormClosing(e)
    End Sub

    <STAThread>
    Public Shared Sub Main()
        ' Standard Windows Forms start-up; the STAThread attribute gives the UI thread the
        ' single-threaded apartment that Forms controls require.
        Application.EnableVisualStyles()
        Application.SetCompatibleTextRenderingDefault(False)
        Application.Run(New Form1())
    End Sub
End Class
