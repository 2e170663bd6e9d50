''' <summary>
''' A 9 by 9 lights-out puzzle. Each cell of currentNumberLayout holds 0 (black) or 1 (red), and
''' pressing a cell flips it and up to four orthogonal neighbours. A difficulty button scrambles an
''' all-red board with random presses, and a board button turns its index in BoardBox.Controls into
''' a row and column and runs playGame. Once a game has started, selecting in the list box resets
''' everything. movePiece and AlternateColor change only the array, so bindGrid must run afterwards
''' to copy the numbers into the 81 buttons and recolour them, and checkGameOver ends the game when
''' every cell holds the same value.
''' </summary>
Public Class Form1

    Public Sub New()
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

        'Add any initialization after the InitializeComponent() call

    End Sub

    ''' <summary>
    ''' Sets the scramble size: randomize makes ChallengeLevel * 5 + 1 random presses, so Easy (1)
    ''' gives 6, Moderate (2) gives 11, Hard (3) gives 16 and Very Hard (5) gives 26.
    ''' </summary>
    Dim ChallengeLevel As Integer = 0
    ''' <summary>
    ''' Set by checkGameOver when the board is uniform. While it is True, board clicks leave the
    ''' array untouched, and only the list box reset clears it.
    ''' </summary>
    Dim gameOver As Boolean = False
    ''' <summary>
    ''' Row then column of the cell the next movePiece call presses; button_Click and randomize
    ''' write it before each press.
    ''' </summary>
    Dim intendedPosition() As Integer = New Integer(1) {1, 0}
    ''' <summary>
    ''' Set by button_Click; playGameLogic presses a cell only when this is True, so movePiece
    ''' cannot run before the first board click.
    ''' </summary>
    Dim intendedPositionChange As Boolean = False
    Dim firstPlayerTurn As Boolean = True
    ''' <summary>
    ''' Cell state indexed (row, column), with 0 for black and 1 for red. The initial 1 to 9 values
    ''' are replaced with all 1s in Form1_Load before anything is shown.
    ''' </summary>
    Dim currentNumberLayout(,) As Integer = New Integer(8, 8) { _
    {1, 2, 3, 4, 5, 6, 7, 8, 9}, _
    {1, 2, 3, 4, 5, 6, 7, 8, 9}, _
    {1, 2, 3, 4, 5, 6, 7, 8, 9}, _
    {1, 2, 3, 4, 5, 6, 7, 8, 9}, _
    {1, 2, 3, 4, 5, 6, 7, 8, 9}, _
    {1, 2, 3, 4, 5, 6, 7, 8, 9}, _
    {1, 2, 3, 4, 5, 6, 7, 8, 9}, _
    {1, 2, 3, 4, 5, 6, 7, 8, 9}, _
    {1, 2, 3, 4, 5, 6, 7, 8, 9}}
    ''' <summary>
    ''' Row 0 holds the lowest (row, column) and row 1 the highest. AlternateColor reads (0,0) to
    ''' (1,0) as the row range and (0,1) to (1,1) as the column range, which is 0 to 8 for both
    ''' here.
    ''' </summary>
    Dim boardGameBounds(,) As Integer = New Integer(1, 1) {{0, 0}, {8, 8}}

    ''' <summary>
    ''' Shows the rules and hides the board, so the first action must be a difficulty button, which
    ''' scrambles before any cell can be clicked.
    ''' </summary>
    Private Sub Form1_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        lstGameText.Items.Clear()
        lstGameText.Items.Add("Game Rules:")
        lstGameText.Items.Add("You must make all buttons change to the same color.  ")
        lstGameText.Items.Add("If you click on any button, the color of that button and each")
        lstGameText.Items.Add("button next to it will change.")
        lstGameText.Items.Add(" ")
        lstGameText.Items.Add("Made by Sam Rivers, www.riversgames.example")
        lstGameText.Items.Add("Last edited: April 18, 2006")
        Me.BoardBox.visible = False


        Dim i As Integer = 0
        For i = 0 To 80
            ' Int(i / 9) is the row and i Mod 9 the column. A 1 is red, so the board starts all red.
            Me.currentNumberLayout(Int(i / 9), i Mod 9) = 1
            Me.BoardBox.Controls(i).BackColor = Color.Red
        Next i
        ' Writes "1" into each button, so bindGrid's text-based colouring agrees with the red
        ' background just set.
        bindGrid()
    End Sub

    ''' <summary>
    ''' Handles one board click, then refreshes the buttons from the array.
    ''' </summary>
    Private Sub playGame()
        playGameLogic()

        bindGrid()

    End Sub

    ''' <summary>
    ''' The prompt placed in the list box is there because selecting any list item starts a new
    ''' game. A cell is pressed only while the game is not over, so clicks after a win change
    ''' nothing until the reset.
    ''' </summary>
    Private Sub playGameLogic()
        lstGameText.Items.Clear()
        lstGameText.Items.Add("Click here to start a new game")
        If gameOver = False Then
            If intendedPositionChange = True Then
                movePiece()
                checkGameOver()
            End If
            bindGrid()
        End If
        ' On a win the prompt is replaced by the congratulation lines, and selecting any of them
        ' triggers the reset too.
        If gameOver = True Then
            lstGameText.Items.Clear()
            lstGameText.Items.Add("You have solved the puzzle.")
            lstGameText.Items.Add("Congradulations")
            lstGameText.Items.Add("")
            lstGameText.Items.Add("Made by Sam Rivers, www.riversgames.example")
            lstGameText.Items.Add("")
            lstGameText.Items.Add("Click this sentence to play again.")

        Else
        End If

    End Sub

    Private Sub movePiece()
        Dim i As Integer = 0
        ' With i / 2 as floating division the angles are 0, 1.57, 3.14 and 4.71, giving (cos, sin)
        ' near (1,0), (0,1), (-1,0) and (0,-1). The Double arguments are rounded to Integer when
        ' passed, so the small error from 3.14 vanishes and the cells are next row, next column,
        ' previous row and previous column.
        For i = 0 To 3
            AlternateColor(Math.Cos(i / 2 * 3.14) + intendedPosition(0), Math.Sin(i / 2 * 3.14) + intendedPosition(1))
        Next
        ' The centre is flipped as well. For a press at (0,0), only (1,0), (0,1) and (0,0) change,
        ' because AlternateColor skips (-1,0) and (0,-1).
        AlternateColor(intendedPosition(0), intendedPosition(1))
    End Sub

    ''' <summary>
    ''' Positions outside boardGameBounds are ignored without error, which is how edge and corner
    ''' presses flip fewer cells. A 0 becomes 1 and any other value becomes 0.
    ''' </summary>
    Private Sub AlternateColor(ByVal firstPosition As Integer, ByVal secondPosition As Integer)
        'check if the position we want to switch is within the bounds of the array
        If firstPosition >= Me.boardGameBounds(0, 0) And firstPosition <= Me.boardGameBounds(1, 0) _
            And secondPosition >= Me.boardGameBounds(0, 1) And secondPosition <= Me.boardGameBounds(1, 1) Then

            'switch it
            If Me.currentNumberLayout(firstPosition, secondPosition) = 0 Then
                Me.currentNumberLayout(firstPosition, secondPosition) = 1
            Else
                Me.currentNumberLayout(firstPosition, secondPosition) = 0
            End If

        End If
    End Sub

    ''' <summary>
    ''' Counts cells holding 1: a count of 81 means all red and 0 means all black, and either counts
    ''' as solved. This only ever sets gameOver and never clears it.
    ''' </summary>
    Private Sub checkGameOver()
        'check if we are just about done here
        Dim i As Integer = 0
        Dim j As Integer = 0
        For i = 0 To 80
            If Me.currentNumberLayout(Int(i / 9), i Mod 9) = 1 Then
                j += 1
            End If
        Next i

        If j = 81 Or j = 0 Then
            Me.gameOver = True
        End If
    End Sub

    ''' <summary>
    ''' Builds on the current layout by applying ordinary presses. Because each press undoes itself,
    ''' pressing the same cells again always restores the starting board. Random.Next(0, 9) yields 0
    ''' to 8, matching the board bounds, and a cell drawn twice cancels its own presses.
    ''' </summary>
    Private Sub randomize()
        Dim generator As New Random

        For i As Integer = 0 To ChallengeLevel * 5
            Me.intendedPosition(0) = generator.Next(0, 9)
            Me.intendedPosition(1) = generator.Next(0, 9)

            Me.movePiece()
        Next
        bindGrid()
    End Sub

    ''' <summary>
    ''' Copies each array value into the button named by row number 1 to 9 and column letter A to I.
    ''' Integer values become the text "0" or "1".
    ''' </summary>
    Private Sub bindGrid()
        btn1A.Text = (Me.currentNumberLayout(0, 0))
        btn1B.Text = (Me.currentNumberLayout(0, 1))
        btn1C.Text = (Me.currentNumberLayout(0, 2))
        btn1D.Text = (Me.currentNumberLayout(0, 3))
        btn1E.Text = (Me.currentNumberLayout(0, 4))
        Btn1F.Text = (Me.currentNumberLayout(0, 5))
        btn1G.Text = (Me.currentNumberLayout(0, 6))
        btn1H.Text = (Me.currentNumberLayout(0, 7))
        btn1I.Text = (Me.currentNumberLayout(0, 8))

        btn2A.Text = (Me.currentNumberLayout(1, 0))
        btn2B.Text = (Me.currentNumberLayout(1, 1))
        btn2C.Text = (Me.currentNumberLayout(1, 2))
        btn2D.Text = (Me.currentNumberLayout(1, 3))
        btn2E.Text = (Me.currentNumberLayout(1, 4))
        btn2F.Text = (Me.currentNumberLayout(1, 5))
        btn2G.Text = (Me.currentNumberLayout(1, 6))
        btn2H.Text = (Me.currentNumberLayout(1, 7))
        btn2I.Text = (Me.currentNumberLayout(1, 8))

        btn3A.Text = (Me.currentNumberLayout(2, 0))
        btn3B.Text = (Me.currentNumberLayout(2, 1))
        btn3C.Text = (Me.currentNumberLayout(2, 2))
        btn3D.Text = (Me.currentNumberLayout(2, 3))
        btn3E.Text = (Me.currentNumberLayout(2, 4))
        btn3F.Text = (Me.currentNumberLayout(2, 5))
        btn3G.Text = (Me.currentNumberLayout(2, 6))
        btn3H.Text = (Me.currentNumberLayout(2, 7))
        btn3I.Text = (Me.currentNumberLayout(2, 8))

        btn4A.Text = (Me.currentNumberLayout(3, 0))
        btn4B.Text = (Me.currentNumberLayout(3, 1))
        btn4C.Text = (Me.currentNumberLayout(3, 2))
        btn4D.Text = (Me.currentNumberLayout(3, 3))
        btn4E.Text = (Me.currentNumberLayout(3, 4))
        btn4F.Text = (Me.currentNumberLayout(3, 5))
        btn4G.Text = (Me.currentNumberLayout(3, 6))
        btn4H.Text = (Me.currentNumberLayout(3, 7))
        btn4I.Text = (Me.currentNumberLayout(3, 8))

        btn5A.Text = (Me.currentNumberLayout(4, 0))
        btn5B.Text = (Me.currentNumberLayout(4, 1))
        btn5C.Text = (Me.currentNumberLayout(4, 2))
        btn5D.Text = (Me.currentNumberLayout(4, 3))
        btn5E.Text = (Me.currentNumberLayout(4, 4))
        btn5F.Text = (Me.currentNumberLayout(4, 5))
        btn5G.Text = (Me.currentNumberLayout(4, 6))
        btn5H.Text = (Me.currentNumberLayout(4, 7))
        btn5I.Text = (Me.currentNumberLayout(4, 8))

        btn6A.Text = (Me.currentNumberLayout(5, 0))
        btn6B.Text = (Me.currentNumberLayout(5, 1))
        btn6C.Text = (Me.currentNumberLayout(5, 2))
        btn6D.Text = (Me.currentNumberLayout(5, 3))
        btn6E.Text = (Me.currentNumberLayout(5, 4))
        btn6F.Text = (Me.currentNumberLayout(5, 5))
        btn6G.Text = (Me.currentNumberLayout(5, 6))
        btn6H.Text = (Me.currentNumberLayout(5, 7))
        btn6I.Text = (Me.currentNumberLayout(5, 8))

        btn7A.Text = (Me.currentNumberLayout(6, 0))
        btn7B.Text = (Me.currentNumberLayout(6, 1))
        btn7C.Text = (Me.currentNumberLayout(6, 2))
        btn7D.Text = (Me.currentNumberLayout(6, 3))
        btn7E.Text = (Me.currentNumberLayout(6, 4))
        btn7F.Text = (Me.currentNumberLayout(6, 5))
        btn7G.Text = (Me.currentNumberLayout(6, 6))
        btn7H.Text = (Me.currentNumberLayout(6, 7))
        btn7I.Text = (Me.currentNumberLayout(6, 8))

        btn8A.Text = (Me.currentNumberLayout(7, 0))
        btn8B.Text = (Me.currentNumberLayout(7, 1))
        btn8C.Text = (Me.currentNumberLayout(7, 2))
        btn8D.Text = (Me.currentNumberLayout(7, 3))
        btn8E.Text = (Me.currentNumberLayout(7, 4))
        btn8F.Text = (Me.currentNumberLayout(7, 5))
        btn8G.Text = (Me.currentNumberLayout(7, 6))
        btn8H.Text = (Me.currentNumberLayout(7, 7))
        btn8I.Text = (Me.currentNumberLayout(7, 8))

        btn9A.Text = (Me.currentNumberLayout(8, 0))
        btn9B.Text = (Me.currentNumberLayout(8, 1))
        btn9C.Text = (Me.currentNumberLayout(8, 2))
        btn9D.Text = (Me.currentNumberLayout(8, 3))
        btn9E.Text = (Me.currentNumberLayout(8, 4))
        btn9F.Text = (Me.currentNumberLayout(8, 5))
        btn9G.Text = (Me.currentNumberLayout(8, 6))
        btn9H.Text = (Me.currentNumberLayout(8, 7))
        btn9I.Text = (Me.currentNumberLayout(8, 8))
        ' Colours by position in BoardBox.Controls rather than by name, so the two halves agree
        ' only if control index i is row Int(i / 9), column i Mod 9. Matching the text colour to
        ' the background hides the digit.
        Dim i As Integer = 0
        For i = 0 To 80
            If BoardBox.Controls.Item(i).Text = "99" Then
                BoardBox.Controls.Item(i).BackColor = Color.Red
            ElseIf BoardBox.Controls.Item(i).Text = "1" Then

                BoardBox.Controls.Item(i).BackColor = Color.Red
                BoardBox.Controls.Item(i).ForeColor = Color.Red
            ElseIf BoardBox.Controls.Item(i).Text = "0" Then

                BoardBox.Controls.Item(i).BackColor = Color.Black
                BoardBox.Controls.Item(i).ForeColor = Color.Black

            Else : BoardBox.Controls.Item(i).ForeColor = Color.Black
            End If
        Next i
    End Sub

    ''' <summary>
    ''' Turns the clicked button's index in BoardBox.Controls into a row and column. For example,
    ''' index 40 gives Floor(40 / 9) = 4 and 40 Mod 9 = 4, the centre cell.
    ''' </summary>
    Private Sub button_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles _
        btn1A.Click, btn1B.Click, btn1C.Click, btn1D.Click, btn1E.Click, Btn1F.Click, btn1G.Click, btn1H.Click, btn1I.Click, _
        btn2A.Click, btn2B.Click, btn2C.Click, btn2D.Click, btn2E.Click, btn2F.Click, btn2G.Click, btn2H.Click, btn2I.Click, _
        btn3A.Click, btn3B.Click, btn3C.Click, btn3D.Click, btn3E.Click, btn3F.Click, btn3G.Click, btn3H.Click, btn3I.Click, _
        btn4A.Click, btn4B.Click, btn4C.Click, btn4D.Click, btn4E.Click, btn4F.Click, btn4G.Click, btn4H.Click, btn4I.Click, _
        btn5A.Click, btn5B.Click, btn5C.Click, btn5D.Click, btn5E.Click, btn5F.Click, btn5G.Click, btn5H.Click, btn5I.Click, _
        btn6A.Click, btn6B.Click, btn6C.Click, btn6D.Click, btn6E.Click, btn6F.Click, btn6G.Click, btn6H.Click, btn6I.Click, _
        btn7A.Click, btn7B.Click, btn7C.Click, btn7D.Click, btn7E.Click, btn7F.Click, btn7G.Click, btn7H.Click, btn7I.Click, _
        btn8A.Click, btn8B.Click, btn8C.Click, btn8D.Click, btn8E.Click, btn8F.Click, btn8G.Click, btn8H.Click, btn8I.Click, _
        btn9A.Click, btn9B.Click, btn9C.Click, btn9D.Click, btn9E.Click, btn9F.Click, btn9G.Click, btn9H.Click, btn9I.Click
        Me.intendedPosition(0) = CInt(Math.Floor(BoardBox.Controls.IndexOf(sender) / 9))
        Me.intendedPosition(1) = BoardBox.Controls.IndexOf(sender) Mod 9
        Me.intendedPositionChange = True
        playGame()
    End Sub

    ''' <summary>
    ''' Hiding all four difficulty buttons also marks a game as running, because
    ''' lstGameText_SelectedIndexChanged tests btnEasy.Visible.
    ''' </summary>
    Private Sub btnModerate_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnModerate.Click
        Me.BoardBox.visible = True
        Me.btnEasy.Visible = False
        Me.btnModerate.Visible = False
        Me.btnHard.Visible = False
        Me.btnVeryHard.Visible = False
        Me.ChallengeLevel = 2
        randomize()
    End Sub

    ''' <summary>
    ''' Same as the other difficulty handlers, with level 3 giving 16 scramble presses.
    ''' </summary>
    Private Sub btnHard_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnHard.Click
        Me.BoardBox.visible = True
        Me.btnEasy.Visible = False
        Me.btnModerate.Visible = False
        Me.btnHard.Visible = False
        Me.btnVeryHard.Visible = False
        Me.ChallengeLevel = 3
        randomize()
    End Sub

    ''' <summary>
    ''' Level 1 gives the smallest scramble, 6 presses.
    ''' </summary>
    Private Sub btnEasy_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnEasy.Click
        Me.BoardBox.visible = True
        Me.btnEasy.Visible = False
        Me.btnModerate.Visible = False
        Me.btnHard.Visible = False
        Me.btnVeryHard.Visible = False
        Me.ChallengeLevel = 1
        randomize()
    End Sub


    ''' <summary>
    ''' Acts only while a game is running, meaning the difficulty buttons are hidden. It returns to
    ''' the start screen: rules text, hidden board and visible difficulty buttons.
    ''' </summary>
    Private Sub lstGameText_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles lstGameText.SelectedIndexChanged
        If Me.btnEasy.Visible = False Then
            randomize()
            lstGameText.Items.Clear()
            lstGameText.Items.Add("Game Rules:")
            lstGameText.Items.Add("You must make all buttons change to the same color.  ")
            lstGameText.Items.Add("If you click on any button, the color of that button and each")
            lstGameText.Items.Add("button next to it will change.")
            lstGameText.Items.Add(" ")
            lstGameText.Items.Add("Made by Sam Rivers, www.riversgames.example")
            lstGameText.Items.Add("Last edited: April 18, 2006")
            bindGrid()
            Me.BoardBox.visible = False
            Me.btnEasy.Visible = True
            Me.btnModerate.Visible = True
            Me.btnHard.Visible = True
            Me.btnVeryHard.Visible = True

            ' Clearing this lets the next game's clicks press cells again.
            Me.gameOver = False

            Dim i As Integer = 0
            For i = 0 To 80
                ' Repeats the Form1_Load reset, so the next difficulty click scrambles an all-red
                ' board and overwrites what randomize changed above.
                Me.currentNumberLayout(Int(i / 9), i Mod 9) = 1
                Me.BoardBox.Controls(i).BackColor = Color.Red
            Next i
            bindGrid()
            Me.firstPlayerTurn = True
        End If
    End Sub

    ''' <summary>
    ''' Level 5 gives the largest scramble, 26 presses.
    ''' </summary>
    Private Sub btnVeryHard_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnVeryHard.Click
        Me.BoardBox.visible = True
        Me.btnEasy.Visible = False
        Me.btnModerate.Visible = False
        Me.btnHard.Visible = False
        Me.btnVeryHard.Visible = False
        Me.ChallengeLevel = 5
        randomize()
    End Sub
End Class
