''' <summary>
''' Drives the real Form1 as a player does: its buttons are clicked by name, the tiles are
''' BoardBox.Controls(0 To 80) in row-major order and the message list is clicked by selecting
''' an item.
''' </summary>
Public Class Form1Tests

    ''' <summary>
    ''' Looks the control up among the form's top-level controls only. PerformClick raises Click
    ''' only while the button can be selected, so each test calls f.Show() before clicking.
    ''' </summary>
    Private Shared Sub Click(ByVal f As Form1, ByVal name As String)
        CType(f.Controls(name), Button).PerformClick()
    End Sub

    Private Shared Function Tile(ByVal f As Form1, ByVal i As Integer) As Button
        Return CType(f.Controls("BoardBox").Controls(i), Button)
    End Function

    Private Shared Function Colors(ByVal f As Form1) As Color()
        ' The upper bound 80 gives 81 elements, one per tile, indexed 0 to 80 like
        ' BoardBox.Controls.
        Dim result(80) As Color
        For i As Integer = 0 To 80
            result(i) = Tile(f, i).BackColor
        Next
        Return result
    End Function

    Private Shared Function Messages(ByVal f As Form1) As ListBox
        Return CType(f.Controls("lstGameText"), ListBox)
    End Function

    ''' <summary>
    ''' Sets every cell to one value except the centre tile and its four neighbours, so that a
    ''' click on index 40 solves the puzzle.
    ''' </summary>
    Private Shared Sub OneClickFromSolved(ByVal f As Form1, ByVal solvedValue As Integer)
        ' Reflection reads the form's private array. Because arrays are reference objects, the
        ' writes below change the form's own layout rather than a copy.
        Dim layout(,) As Integer = GetType(Form1).GetField("currentNumberLayout", _
            Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).GetValue(f)
        For i As Integer = 0 To 80
            ' Maps the flat index to row and column. For example, 40 becomes (4, 4) and 31 becomes
            ' (3, 4), the tile directly above the centre.
            layout(i \ 9, i Mod 9) = solvedValue
        Next
        For Each cell As Integer In New Integer() {31, 39, 40, 41, 49}
            ' 1 - solvedValue yields the opposite value, 1 to 0 and 0 to 1. Flipping these five
            ' cells back restores the uniform board.
            layout(cell \ 9, cell Mod 9) = 1 - solvedValue
        Next
    End Sub

    Private Shared Sub AssertStartScreen(ByVal f As Form1)
        Assert.False(f.Controls("BoardBox").Visible)
        For Each name As String In New String() {"btnEasy", "btnModerate", "btnHard", "btnVeryHard"}
            Assert.True(f.Controls(name).Visible, name)
        Next
        ' Item 0 of the message list is the first line the player sees.
        Assert.Equal("Game Rules:", Messages(f).Items(0))
        Assert.All(Colors(f), Sub(c) Assert.Equal(Color.Red, c))
    End Sub

    <Fact>
    Public Sub StartShowsRulesAndDifficultiesWithAnAllRedHiddenBoard()
        Using f As New Form1
            f.Show()
            AssertStartScreen(f)
        End Using
    End Sub

    <Theory>
    <InlineData("btnEasy")>
    <InlineData("btnModerate")>
    <InlineData("btnHard")>
    <InlineData("btnVeryHard")>
    Public Sub ChoosingADifficultyShowsAScrambledBoard(ByVal difficulty As String)
        Using f As New Form1
            f.Show()
            Click(f, difficulty)
            Assert.True(f.Controls("BoardBox").Visible)
            ' A scrambled board must have at least one black tile, while the start board has none.
            Assert.Contains(Color.Black, Colors(f))
            For Each name As String In New String() {"btnEasy", "btnModerate", "btnHard", "btnVeryHard"}
                Assert.False(f.Controls(name).Visible, name)
            Next
        End Using
    End Sub

    <Theory>
    <InlineData(40, New Integer() {31, 39, 40, 41, 49})>
    <InlineData(0, New Integer() {0, 1, 9})>
    <InlineData(80, New Integer() {71, 79, 80})>
    Public Sub ClickingATileFlipsItAndItsNeighboursOnTheBoard(ByVal clicked As Integer, ByVal flipped() As Integer)
        Using f As New Form1
            f.Show()
            Click(f, "btnEasy")
            Dim before() As Color = Colors(f)
            Tile(f, clicked).PerformClick()
            Dim after() As Color = Colors(f)
            For i As Integer = 0 To 80
                ' Only the listed indices may change colour. The corner cases 0 and 80 show that
                ' neighbours do not wrap across rows or columns.
                Assert.Equal(Array.IndexOf(flipped, i) >= 0, before(i) <> after(i))
            Next
            Assert.Equal("Click here to start a new game", Messages(f).Items(0))
        End Using
    End Sub

    <Theory>
    <InlineData(1)>
    <InlineData(0)>
    Public Sub TheClickThatMakesOneColourWinsAndLaterClicksChangeNothing(ByVal solvedValue As Integer)
        Using f As New Form1
            f.Show()
            Click(f, "btnHard")
            OneClickFromSolved(f, solvedValue)
            Tile(f, 40).PerformClick()
            Assert.Equal("You have solved the puzzle.", Messages(f).Items(0))
            ' The test expects value 1 to show as red and 0 as black.
            Dim solved As Color = If(solvedValue = 1, Color.Red, Color.Black)
            Assert.All(Colors(f), Sub(c) Assert.Equal(solved, c))
            ' Tile 0 would normally flip three tiles. After a win, the colours and message must
            ' stay as they were.
            Tile(f, 0).PerformClick()
            Assert.All(Colors(f), Sub(c) Assert.Equal(solved, c))
            Assert.Equal("You have solved the puzzle.", Messages(f).Items(0))
        End Using
    End Sub

    <Fact>
    Public Sub ClickingTheListDuringOrAfterAGameStartsAgain()
        Using f As New Form1
            f.Show()
            ' Before any game the list does nothing.
            Messages(f).SelectedIndex = 0
            AssertStartScreen(f)

            Click(f, "btnEasy")
            Tile(f, 40).PerformClick()
            Messages(f).SelectedIndex = 0
            AssertStartScreen(f)

            Click(f, "btnModerate")
            OneClickFromSolved(f, 1)
            Tile(f, 40).PerformClick()
            ' Any item, not just the first one, restarts the game after a win.
            Messages(f).SelectedIndex = 5
            AssertStartScreen(f)

            ' The next game plays: a tile click flips again.
            Click(f, "btnVeryHard")
            ' The new game must respond to clicks, so the solved state from the previous game no
            ' longer blocks flips.
            Dim before As Color = Tile(f, 40).BackColor
            Tile(f, 40).PerformClick()
            Assert.NotEqual(before, Tile(f, 40).BackColor)
        End Using
    End Sub
End Class
