''' <summary>
''' Runs a four-player Windows Forms game: a hidden random number from 1 to 1000 is drawn, each
''' player types an estimate, and the closest estimates win. The constructor sets window properties,
''' builds every control in code, then resets game state, and Main starts the message loop with this
''' form. Play moves through three buttons in a fixed order. Start draws the target and shows its
''' panel, Reveal validates and scores the four text boxes and marks winners, and Restart returns
''' everything to the initial state. All handlers share index-aligned lists of panels, inputs and
''' result labels, so list order must match player order.
''' </summary>
Public Class Form1
    ''' <summary>
    ''' One instance is kept for the form's lifetime, so each game draws the next value from the
    ''' same sequence instead of creating a new generator.
    ''' </summary>
    Private randomGenerator As New Random()
    ''' <summary>
    ''' Set by StartButton_Click and read by RevealButton_Click. Reveal stays disabled until Start
    ''' runs, so a score is never computed against an unset target.
    ''' </summary>
    Private targetNumber As Integer
    ''' <summary>
    ''' Rebuilt on every reveal from valid inputs only; the entries InitializeGame adds are
    ''' discarded when Reveal clears the list.
    ''' </summary>
    Private players As New List(Of Player)()
    ''' <summary>
    ''' Declared WithEvents so the Handles clauses on the click handlers attach once CreateControls
    ''' assigns the buttons.
    ''' </summary>
    Private WithEvents startButton As Button
    Private WithEvents revealButton As Button
    Private WithEvents restartButton As Button
    Private resultLabel As Label

    ''' <summary>
    ''' CreatePlayerPanel fills these three lists in the same order, so index i refers to "Player
    ''' i+1" in each of them and in players after a successful reveal.
    ''' </summary>
    Private playerPanels As New List(Of Panel)()
    Private playerInputs As New List(Of TextBox)()
    Private playerResultLabels As New List(Of Label)()

    ''' <summary>
    ''' Difference is the absolute distance between Estimate and the target; IsWinner is set only
    ''' after the minimum distance across all players is known.
    ''' </summary>
    Private Class Player
        Public Property Name As String
        Public Property Estimate As Integer
        Public Property Difference As Integer
        Public Property IsWinner As Boolean
    End Class

    ''' <summary>
    ''' CreateControls must run before InitializeGame, which iterates the control lists and touches
    ''' the buttons and resultLabel; those would still be Nothing otherwise.
    ''' </summary>
    Public Sub New()
        InitializeForm()
        CreateControls()
        InitializeGame()
    End Sub

    Private Sub InitializeForm()
        Text = "Number Estimation Game"
        Size = New Size(800, 720)
        StartPosition = FormStartPosition.CenterScreen
        BackColor = Color.FromArgb(45, 45, 45)

        Font = New Font("Segoe UI", 10, FontStyle.Regular)
    End Sub

    Private Sub CreateControls()
        Dim titleLabel As New Label()
        titleLabel.Text = "WHO ESTIMATES THE CORRECT NUMBER?"
        titleLabel.Font = New Font("Segoe UI", 18, FontStyle.Bold)
        titleLabel.ForeColor = Color.White
        titleLabel.Size = New Size(750, 50)
        titleLabel.Location = New Point(25, 20)
        titleLabel.TextAlign = ContentAlignment.MiddleCenter
        Controls.Add(titleLabel)

        Dim descriptionLabel As New Label()
        descriptionLabel.Text = "A random number between 1 and 1000 will be generated." & vbCrLf &
                               "Each player must estimate the number. The closest estimate wins!"
        descriptionLabel.Font = New Font("Segoe UI", 10, FontStyle.Italic)
        descriptionLabel.ForeColor = Color.LightGray
        descriptionLabel.Size = New Size(750, 60)
        descriptionLabel.Location = New Point(25, 70)
        descriptionLabel.TextAlign = ContentAlignment.MiddleCenter
        Controls.Add(descriptionLabel)

        ' This panel is not kept in a field. Later code finds it by searching the form's top-level
        ' panels for a child named "targetValueLabel", and it starts hidden until a game begins.
        Dim targetPanel As New Panel()
        targetPanel.Size = New Size(750, 60)
        targetPanel.Location = New Point(25, 120)
        targetPanel.BackColor = Color.FromArgb(60, 60, 60)
        targetPanel.BorderStyle = BorderStyle.FixedSingle
        targetPanel.Visible = False
        Dim targetTextLabel As New Label()
        targetTextLabel.Text = "Target Number: "
        targetTextLabel.Font = New Font("Segoe UI", 12, FontStyle.Bold)
        targetTextLabel.ForeColor = Color.White
        targetTextLabel.Size = New Size(150, 30)
        targetTextLabel.Location = New Point(20, 15)
        targetTextLabel.TextAlign = ContentAlignment.MiddleLeft
        targetPanel.Controls.Add(targetTextLabel)

        Dim targetValueLabel As New Label()
        ' This Name is the key that the ContainsKey search and the Controls(...) indexer use to
        ' find the panel and the label.
        targetValueLabel.Name = "targetValueLabel"
        targetValueLabel.Text = "???"
        targetValueLabel.Font = New Font("Segoe UI", 24, FontStyle.Bold)
        targetValueLabel.ForeColor = Color.Gold
        targetValueLabel.Size = New Size(200, 40)
        targetValueLabel.Location = New Point(180, 10)
        targetValueLabel.TextAlign = ContentAlignment.MiddleLeft
        targetPanel.Controls.Add(targetValueLabel)

        Controls.Add(targetPanel)

        Dim playersPanel As New Panel()
        playersPanel.Size = New Size(750, 300)
        playersPanel.Location = New Point(25, 190)
        ' Rows are 70 high at an 80-pixel pitch starting at 10, so the fourth row ends at
        ' 10+3*80+70 = 320. That overflows this 300-high panel by 20, and scrolling exposes the
        ' rest.
        playersPanel.AutoScroll = True
        playersPanel.BackColor = Color.FromArgb(40, 40, 40)

        ' The player count is fixed at four here and again in InitializeGame's loop.
        For i As Integer = 0 To 3
            CreatePlayerPanel(playersPanel, i)
        Next

        Controls.Add(playersPanel)

        Dim buttonPanel As New Panel()
        buttonPanel.Size = New Size(750, 80)
        buttonPanel.Location = New Point(25, 500)
        buttonPanel.BackColor = Color.FromArgb(60, 60, 60)

        startButton = New Button()
        startButton.Text = "START GAME"
        startButton.Font = New Font("Segoe UI", 11, FontStyle.Bold)
        startButton.Size = New Size(150, 40)
        startButton.Location = New Point(50, 20)
        startButton.BackColor = Color.FromArgb(0, 123, 255)
        startButton.ForeColor = Color.White
        startButton.FlatStyle = FlatStyle.Flat
        startButton.FlatAppearance.BorderSize = 0
        buttonPanel.Controls.Add(startButton)
        revealButton = New Button()
        revealButton.Text = "REVEAL RESULTS"
        revealButton.Font = New Font("Segoe UI", 11, FontStyle.Bold)
        revealButton.Size = New Size(150, 40)
        revealButton.Location = New Point(250, 20)
        revealButton.BackColor = Color.FromArgb(40, 167, 69)
        revealButton.ForeColor = Color.White
        revealButton.FlatStyle = FlatStyle.Flat
        revealButton.FlatAppearance.BorderSize = 0
        revealButton.Enabled = False
        buttonPanel.Controls.Add(revealButton)
        restartButton = New Button()
        restartButton.Text = "RESTART GAME"
        restartButton.Font = New Font("Segoe UI", 11, FontStyle.Bold)
        restartButton.Size = New Size(150, 40)
        restartButton.Location = New Point(450, 20)
        restartButton.BackColor = Color.FromArgb(220, 53, 69)
        restartButton.ForeColor = Color.White
        restartButton.FlatStyle = FlatStyle.Flat
        restartButton.FlatAppearance.BorderSize = 0
        restartButton.Enabled = False
        buttonPanel.Controls.Add(restartButton)

        Controls.Add(buttonPanel)
        resultLabel = New Label()
        resultLabel.Text = ""
        resultLabel.Font = New Font("Segoe UI", 14, FontStyle.Bold)
        resultLabel.ForeColor = Color.White
        resultLabel.Size = New Size(750, 50)
        resultLabel.Location = New Point(25, 584)
        resultLabel.TextAlign = ContentAlignment.MiddleCenter
        Controls.Add(resultLabel)
    End Sub

    Private Sub CreatePlayerPanel(container As Panel, index As Integer)
        Dim playerPanel As New Panel()
        playerPanel.Size = New Size(700, 70)
        ' Rows stack by index, e.g. index 2 is placed at y = 10 + 2*80 = 170.
        playerPanel.Location = New Point(25, 10 + (index * 80))
        playerPanel.BackColor = Color.FromArgb(50, 50, 50)
        playerPanel.BorderStyle = BorderStyle.FixedSingle

        Dim playerNameLabel As New Label()
        playerNameLabel.Text = $"Player {index + 1}"
        playerNameLabel.Font = New Font("Segoe UI", 11, FontStyle.Bold)
        playerNameLabel.ForeColor = Color.White
        playerNameLabel.Size = New Size(100, 30)
        playerNameLabel.Location = New Point(20, 20)
        playerNameLabel.TextAlign = ContentAlignment.MiddleLeft
        playerPanel.Controls.Add(playerNameLabel)

        Dim playerEstimateInput As New TextBox()
        playerEstimateInput.Name = $"playerInput{index}"
        playerEstimateInput.Font = New Font("Segoe UI", 11, FontStyle.Regular)
        playerEstimateInput.Size = New Size(150, 30)
        playerEstimateInput.Location = New Point(150, 20)
        playerEstimateInput.BackColor = Color.White
        playerEstimateInput.TextAlign = HorizontalAlignment.Center
        ' With only digits allowed, four characters still permit values up to 9999 and "0", so
        ' Reveal's 1–1000 range check is still needed.
        playerEstimateInput.MaxLength = 4
        ' All four text boxes share one key filter; it does not need to know which box sent the
        ' event.
        AddHandler playerEstimateInput.KeyPress, AddressOf ValidateNumericInput
        playerPanel.Controls.Add(playerEstimateInput)
        playerInputs.Add(playerEstimateInput)

        Dim estimateLabel As New Label()
        estimateLabel.Text = "Estimate:"
        estimateLabel.Font = New Font("Segoe UI", 10, FontStyle.Regular)
        estimateLabel.ForeColor = Color.LightGray
        estimateLabel.Size = New Size(70, 30)
        estimateLabel.Location = New Point(320, 20)
        estimateLabel.TextAlign = ContentAlignment.MiddleLeft
        playerPanel.Controls.Add(estimateLabel)

        Dim playerResultLabel As New Label()
        playerResultLabel.Name = $"playerResult{index}"
        playerResultLabel.Text = "Not set"
        playerResultLabel.Font = New Font("Segoe UI", 10, FontStyle.Italic)
        playerResultLabel.ForeColor = Color.LightGray
        playerResultLabel.Size = New Size(150, 30)
        playerResultLabel.Location = New Point(400, 20)
        playerResultLabel.TextAlign = ContentAlignment.MiddleLeft
        playerPanel.Controls.Add(playerResultLabel)
        playerResultLabels.Add(playerResultLabel)

        Dim diffLabel As New Label()
        ' The difference label is not stored in any list; InitializeGame and RevealButton_Click
        ' retrieve it by this index-based name.
        diffLabel.Name = $"playerDiff{index}"
        diffLabel.Text = ""
        diffLabel.Font = New Font("Segoe UI", 10, FontStyle.Regular)
        diffLabel.ForeColor = Color.LightGray
        diffLabel.Size = New Size(150, 30)
        diffLabel.Location = New Point(550, 20)
        diffLabel.TextAlign = ContentAlignment.MiddleLeft
        playerPanel.Controls.Add(diffLabel)

        container.Controls.Add(playerPanel)
        playerPanels.Add(playerPanel)
    End Sub

    ''' <summary>
    ''' Keypresses other than digits and Backspace are marked Handled, so the TextBox never inserts
    ''' them.
    ''' </summary>
    Private Sub ValidateNumericInput(sender As Object, e As KeyPressEventArgs)
        If Not Char.IsDigit(e.KeyChar) AndAlso e.KeyChar <> ControlChars.Back Then
            e.Handled = True
        End If
    End Sub

    ''' <summary>
    ''' Shared by construction and Restart. It clears inputs, colors and texts, re-enables only
    ''' Start, and hides the target panel so a new round starts with the number concealed.
    ''' </summary>
    Private Sub InitializeGame()
        players.Clear()

        For i As Integer = 0 To 3
            players.Add(New Player() With {.Name = $"Player {i + 1}"})
        Next

        For Each playerInput As TextBox In playerInputs
            playerInput.Text = ""
            playerInput.Enabled = True
            playerInput.BackColor = Color.White
        Next

        For Each playerResultLabel As Label In playerResultLabels
            playerResultLabel.Text = "Not set"
            playerResultLabel.ForeColor = Color.LightGray
        Next
        For i As Integer = 0 To playerPanels.Count - 1
            ' The lookup relies on the "playerDiff{i}" name assigned in CreatePlayerPanel for the
            ' panel at the same index.
            playerPanels(i).Controls($"playerDiff{i}").Text = ""
            playerPanels(i).BackColor = Color.FromArgb(50, 50, 50)
        Next
        resultLabel.Text = ""

        startButton.Enabled = True
        revealButton.Enabled = False
        restartButton.Enabled = False

        Dim targetPanel = Controls.OfType(Of Panel)().FirstOrDefault(Function(p) p.Controls.ContainsKey("targetValueLabel"))
        If targetPanel IsNot Nothing Then
            targetPanel.Hide()
        End If
    End Sub

    Private Sub StartButton_Click(sender As Object, e As EventArgs) Handles startButton.Click
        ' The upper bound of Next is exclusive, so the target falls in 1 to 1000 inclusive.
        targetNumber = randomGenerator.Next(1, 1001)
        Dim targetPanel = Controls.OfType(Of Panel)().FirstOrDefault(Function(p) p.Controls.ContainsKey("targetValueLabel"))
        If targetPanel IsNot Nothing Then
            Dim targetValueLabel = TryCast(targetPanel.Controls("targetValueLabel"), Label)
            If targetValueLabel IsNot Nothing Then
                ' The previous Reveal replaced this text with the actual number and recolored it,
                ' so both are restored before the panel is shown again.
                targetValueLabel.Text = "???"
                targetValueLabel.ForeColor = Color.Gold
            End If
            targetPanel.Show()
        End If
        revealButton.Enabled = True
        startButton.Enabled = False
        resultLabel.Text = "Game started! Enter your estimates and click 'Reveal Results'"
        resultLabel.ForeColor = Color.LightGreen
    End Sub

    Private Sub RevealButton_Click(sender As Object, e As EventArgs) Handles revealButton.Click
        Dim allValidInputs As Boolean = True
        ' Clearing first ensures players holds only this reveal's valid entries, added in input
        ' order.
        players.Clear()

        For i As Integer = 0 To playerInputs.Count - 1
            Dim input = playerInputs(i)

            ' Each input is marked pink or green independently, so the user sees every bad field
            ' at once rather than only the first.
            If String.IsNullOrWhiteSpace(input.Text) Then
                input.BackColor = Color.LightPink
                allValidInputs = False
            ElseIf Integer.TryParse(input.Text, Nothing) Then
                Dim estimate = Integer.Parse(input.Text)
                ' Values such as "0" or "1500" pass the key filter and MaxLength but fall outside
                ' the game's range.
                If estimate < 1 OrElse estimate > 1000 Then
                    input.BackColor = Color.LightPink
                    allValidInputs = False
                Else
                    input.BackColor = Color.LightGreen
                    players.Add(New Player() With {
                                .Name = $"Player {i + 1}",
                                .Estimate = estimate,
                                .Difference = Math.Abs(estimate - targetNumber)
                                })
                End If
            Else
                input.BackColor = Color.LightPink
                allValidInputs = False
            End If
        Next

        ' Any invalid field aborts the whole reveal without disabling inputs, so players can
        ' correct the pink boxes and click Reveal again; the target stays hidden.
        If Not allValidInputs OrElse players.Count = 0 Then
            resultLabel.Text = "Please enter valid estimates (1-1000) for all players!"
            resultLabel.ForeColor = Color.LightCoral
            Return
        End If

        ' Ties are allowed, e.g. target 500 with estimates 480 and 520 gives both a difference of
        ' 20, and both become winners.
        Dim smallestDifference = players.Min(Function(p) p.Difference)
        Dim winners = players.Where(Function(p) p.Difference = smallestDifference).ToList()

        For Each winner In winners
            winner.IsWinner = True
        Next

        ' Reaching here means all four inputs were valid, so players(i) was added from
        ' playerInputs(i) and aligns with playerResultLabels(i) and playerPanels(i).
        For i As Integer = 0 To players.Count - 1
            Dim currentPlayer = players(i)
            ' This local shadows the resultLabel field only inside the loop; the summary text
            ' after the loop goes to the field.
            Dim resultLabel = playerResultLabels(i)
            Dim diffLabel = playerPanels(i).Controls.OfType(Of Label)().FirstOrDefault(Function(l) l.Name = $"playerDiff{i}")

            resultLabel.Text = currentPlayer.Estimate.ToString()
            resultLabel.ForeColor = If(currentPlayer.IsWinner, Color.Gold, Color.LightGray)
            If diffLabel IsNot Nothing Then
                diffLabel.Text = $"Difference: {currentPlayer.Difference}"
                diffLabel.ForeColor = If(currentPlayer.IsWinner, Color.Gold, Color.LightGray)
            End If
            ' Winners get a green-tinted row; other rows are set back to the default gray.
            playerPanels(i).BackColor = If(currentPlayer.IsWinner, Color.FromArgb(44, 80, 44), Color.FromArgb(50, 50, 50))
        Next
        ' The target is shown only now, after all estimates have been checked.
        Dim targetPanel = Controls.OfType(Of Panel)().FirstOrDefault(Function(p) p.Controls.ContainsKey("targetValueLabel"))
        If targetPanel IsNot Nothing Then
            Dim targetValueLabel = TryCast(targetPanel.Controls("targetValueLabel"), Label)
            If targetValueLabel IsNot Nothing Then
                targetValueLabel.Text = targetNumber.ToString()
                targetValueLabel.ForeColor = Color.LightGreen
            End If
        End If
        ' Inputs are locked so the estimates cannot change after scoring; InitializeGame
        ' re-enables them.
        For Each playerInput In playerInputs
            playerInput.Enabled = False
        Next
        ' One winner gets a detailed message with its estimate. Several winners are listed by name
        ' with the shared smallest difference.
        If winners.Count = 1 Then
            resultLabel.Text = $"WINNER: {winners(0).Name} with estimate {winners(0).Estimate} " &
                                    $"(Target: {targetNumber}, Difference: {winners(0).Difference})"
            resultLabel.ForeColor = Color.Gold
        Else
            resultLabel.Text = $"TIE between {String.Join(", ", winners.Select(Function(w) w.Name))} " &
                                    $"(Target: {targetNumber}, Difference: {smallestDifference})"
            resultLabel.ForeColor = Color.LightBlue
        End If

        ' After a reveal only Restart is active, keeping the Start → Reveal → Restart order.
        revealButton.Enabled = False
        restartButton.Enabled = True
    End Sub

    Private Sub RestartButton_Click(sender As Object, e As EventArgs) Handles restartButton.Click
        InitializeGame()
    End Sub

    ''' <summary>
    ''' Windows Forms requires the UI thread to use the single-threaded apartment model.
    ''' </summary>
    <STAThread()>
    Public Shared Sub Main()
        Application.EnableVisualStyles()
        ' Must be called before the first window is created, which is why it precedes constructing
        ' Form1.
        Application.SetCompatibleTextRenderingDefault(False)
        Application.Run(New Form1())
    End Sub
End Class
