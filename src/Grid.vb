''' <summary>
''' Holds one 9x9 puzzle state as arrays indexed (column, row): current digits, the solution, which
''' cells may be edited, and nine pencil-mark flags per cell, plus a solved flag and a level. One
''' constructor parses the text that ToString produces, and the other builds an empty grid. The text
''' is '#'-separated sections in a fixed order, each opened by a comma, with cells listed row by
''' row, so parser and writer must keep the same order.
''' </summary>
Public Class Grid
    Public Board(8, 8) As Integer
    Public SolvedBoard(8, 8) As Integer
    Public BoardPosIsEditable(8, 8) As Boolean
    Public PencilMarks(8, 8, 9) As Boolean
    Public boardIsSolved As Boolean = False
    Public Level As Integer


    Public Sub New(ByVal txt As String)
        txt = txt.Replace(vbCrLf, "")
        Dim settingsStr() As String
        ' Section 0 is whatever precedes the first '#' and is skipped; sections 1 to 6 follow
        ' ToString's order.
        settingsStr = Split(txt, "#")
        Dim boardStr() As String = Split(settingsStr(1), ",")
        Dim SolvedBoardStr() As String = Split(settingsStr(2), ",")
        Dim BoardPosIsEditableStr() As String = Split(settingsStr(3), ",")
        Dim PencilMarksStr() As String = Split(settingsStr(4), ",")
        Dim boardIsSolvedStr() As String = Split(settingsStr(5), ",")
        Dim LevelStr() As String = Split(settingsStr(6), ",")
        Dim x As Integer
        For y As Integer = 0 To 8
            For x = 0 To 8
                ' Each section starts with a comma, so element 0 is empty and cell (x, y) is
                ' element x + y*9 + 1; x=2, y=1 reads element 12.
                Board(x, y) = boardStr(x + y * 9 + 1)
                SolvedBoard(x, y) = SolvedBoardStr(x + y * 9 + 1)
                BoardPosIsEditable(x, y) = BoardPosIsEditableStr(x + y * 9 + 1)
                For z As Integer = 1 To 9
                    ' Cells are listed row by row with nine flags each, so x=2, y=1, z=3 reads
                    ' element 18 + 81 + 3 = 102.
                    PencilMarks(x, y, z) = PencilMarksStr(x * 9 + y * 81 + z)
                Next
            Next
        Next
        boardIsSolved = boardIsSolvedStr(1)
        Level = LevelStr(1)
    End Sub

    ''' <summary>
    ''' Every cell starts at 0 and editable, with no pencil marks.
    ''' </summary>
    Public Sub New(ByVal lev As Integer)
        For y As Integer = 0 To 8
            For x As Integer = 0 To 8
                For z As Integer = 1 To 9
                    PencilMarks(x, y, z) = False
                Next
                Board(x, y) = 0
                SolvedBoard(x, y) = 0
                BoardPosIsEditable(x, y) = True
            Next
        Next
        boardIsSolved = False
        Level = lev
    End Sub

    ''' <summary>
    ''' Returns False at the first cell holding 0, the empty value the level constructor uses.
    ''' </summary>
    Function isFull() As Boolean
        For x As Integer = 0 To 8
            For y As Integer = 0 To 8
                If Board(x, y) = 0 Then
                    Return False
                End If
            Next
        Next
        Return True
    End Function

    Public Overrides Function ToString() As String
        Dim result As String
        Dim boardStr As String = ""
        Dim SolvedBoardStr As String = ""
        Dim boardIsEditableStr As String = ""
        Dim PencilMarksStr As String = ""
        For y As Integer = 0 To 8
            For x As Integer = 0 To 8
                boardStr &= (Board(x, y)) & ","
                SolvedBoardStr &= (SolvedBoard(x, y)) & ","
                ' Multiplying a Boolean by 1 gives -1 for True and 0 for False, which the parser's
                ' implicit conversion turns back into True and False.
                boardIsEditableStr &= (BoardPosIsEditable(x, y)) * 1 & ","
                For z As Integer = 1 To 9
                    PencilMarksStr &= (PencilMarks(x, y, z)) * 1 & ","
                Next
            Next
            boardStr &= vbCrLf
            SolvedBoardStr &= vbCrLf
            boardIsEditableStr &= vbCrLf
        Next
        result = "#," & vbCrLf & boardStr & "#," & vbCrLf & SolvedBoardStr & vbCrLf & "#," & vbCrLf _
        & boardIsEditableStr & vbCrLf & "#," & vbCrLf _
        & PencilMarksStr & vbCrLf & "#," & vbCrLf _
        & boardIsSolved * 1 & "," & vbCrLf & "#," & vbCrLf & Level & "," & vbCrLf & "#"
        Return result
    End Function
End Class
