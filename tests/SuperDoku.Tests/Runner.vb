Imports System.IO
Imports System.Reflection
Imports SuperDoku

''' <summary>
''' Runs the program's own form as a user would: Show runs Form1_Load, a click on the board or the
''' digit bar raises the picture box's MouseUp, and menu items are clicked with PerformClick.
''' </summary>
Friend Module Runner
    ' The program reads its data files from its own folder and writes its settings and grids there.
    Friend ReadOnly Folder As String = Path.GetDirectoryName(GetType(Form1).Assembly.Location)

    ' Settings.txt in the order Settings.ToString writes it: skin, bold selected, bold original
    ' game, non-spoiler hints, auto save, save on exit, save slot, highest level, auto pencil marks
    Friend Function SettingsText(Optional ByVal nonSpoilerHints As Boolean = True, Optional ByVal highestLevel As Integer = 0) As String
        Return "plain.png,True,False," & nonSpoilerHints & ",0,True,1," & highestLevel & ",False"
    End Function

    ' Starts the program; fresh removes the settings and grids that an earlier start left behind.
    Friend Function Start(Optional ByVal settings As String = Nothing, Optional ByVal fresh As Boolean = True) As Form1
        If fresh Then
            For Each saved As String In Directory.GetFiles(Folder, "Grid*.txt")
                File.Delete(saved)
            Next
            File.Delete(Path.Combine(Folder, "Settings.txt"))
        End If
        If settings IsNot Nothing Then File.WriteAllText(Path.Combine(Folder, "Settings.txt"), settings)
        Dim form As New Form1
        form.Show()
        Application.DoEvents()
        Return form
    End Function

    ' The middle pixel of square n (0 to 8), where the program's GridToPos places it
    Friend Function Pos(ByVal n As Integer) As Integer
        Return n * 24 + n \ 3 + 12
    End Function

    Friend Sub ClickCell(ByVal form As Form1, ByVal cell As Point)
        Mouse(form.picBoard, "OnMouseUp", MouseButtons.Left, Pos(cell.X), Pos(cell.Y))
    End Sub

    Friend Sub ChooseDigit(ByVal form As Form1, ByVal digit As Integer)
        Mouse(form.picChoices, "OnMouseUp", MouseButtons.Left, Pos(digit - 1), 12)
    End Sub

    Friend Sub Mouse(ByVal box As Control, ByVal handler As String, ByVal button As MouseButtons, ByVal x As Integer, ByVal y As Integer)
        Raise(box, handler, New MouseEventArgs(button, 1, x, y, 0))
    End Sub

    ' Raises an event as Windows Forms does, through the protected On... method that fires it
    Friend Sub Raise(ByVal target As Object, ByVal handler As String, ByVal e As EventArgs)
        target.GetType().GetMethod(handler, BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(target, New Object() {e})
    End Sub

    ' Lets the form's timers run until done holds; False if it never does
    Friend Function WaitFor(ByVal done As Func(Of Boolean), Optional ByVal seconds As Integer = 30) As Boolean
        Dim deadline As DateTime = DateTime.Now.AddSeconds(seconds)
        While Not done()
            If DateTime.Now > deadline Then Return False
            Application.DoEvents()
            Threading.Thread.Sleep(5)
        End While
        Return True
    End Function

    ' The squares that hold a given (fixed) or that the user may fill (editable and empty)
    Friend Function Cells(ByVal form As Form1, ByVal given As Boolean) As List(Of Point)
        Dim found As New List(Of Point)
        For y As Integer = 0 To 8
            For x As Integer = 0 To 8
                If form.myGrid.BoardPosIsEditable(x, y) <> given AndAlso (given Or form.myGrid.Board(x, y) = 0) Then
                    found.Add(New Point(x, y))
                End If
            Next
        Next
        Return found
    End Function

    Friend Function Snapshot(ByVal form As Form1) As Integer(,)
        Return CType(form.myGrid.Board.Clone(), Integer(,))
    End Function

    ' True when every row, column and block holds 1 to 9 once, and the givens kept their values
    Friend Function IsSolution(ByVal board As Integer(,), ByVal puzzle As Integer(,)) As Boolean
        For n As Integer = 0 To 8
            Dim inRow, inCol, inBlock As New HashSet(Of Integer)
            For k As Integer = 0 To 8
                inRow.Add(board(k, n))
                inCol.Add(board(n, k))
                inBlock.Add(board((n Mod 3) * 3 + k Mod 3, (n \ 3) * 3 + k \ 3))
                If puzzle(n, k) <> 0 AndAlso puzzle(n, k) <> board(n, k) Then Return False
            Next
            For Each seen As HashSet(Of Integer) In {inRow, inCol, inBlock}
                If seen.Count <> 9 OrElse seen.Contains(0) Then Return False
            Next
        Next
        Return True
    End Function

    ' Hands a puzzle of 81 characters, row by row with "." for an empty square, to the solver as
    ' solveGrid does
    Friend Sub HandToSolver(ByVal form As Form1, ByVal puzzle As String)
        form.Init_Solver()
        For n As Integer = 1 To 81
            If puzzle(n - 1) <> "."c Then form.DefGrid(n, puzzle(n - 1))
        Next
    End Sub

    ' Such a string as a board indexed (column, row), with 0 for an empty square
    Friend Function Board(ByVal squares As String) As Integer(,)
        Dim values(8, 8) As Integer
        For n As Integer = 0 To 80
            values(n Mod 9, n \ 9) = Val(squares(n))
        Next
        Return values
    End Function

    ' The tile of square cell as drawn on the board
    Friend Function Tile(ByVal form As Form1, ByVal cell As Point) As Color()
        Dim pixels As New List(Of Color)
        For y As Integer = 0 To 24
            For x As Integer = 0 To 24
                pixels.Add(form.boardBuffer.GetPixel(Pos(cell.X) - 12 + x, Pos(cell.Y) - 12 + y))
            Next
        Next
        Return pixels.ToArray()
    End Function
End Module
