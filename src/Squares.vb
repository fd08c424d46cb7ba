' Cuts a skin image into tiles for drawing the board. The constructor loads the skin from the Skin
' Files folder beside the executable and slices it into an 11x4 grid of 25-pixel squares. It then
' slices the four squares of column 0 into nine pencil-mark pieces each, so SquaresArray must be
' filled first. The getters only index these arrays.
Imports System.Math
Imports System.Drawing
Imports System.Drawing.Image
Imports System.Drawing.Imaging
Imports System.Reflection

Public Class Squares
    Public gamePath As String = "" 'path to the folder of the exe
    Public SquaresArray(10, 3) As Bitmap '11x4 array of squares
    Public PencilArray(9, 1, 1) As Bitmap 'the squares for pencil marks 1-9 for each of 2x2 tiles
    Public Sub New(ByVal skinFileName As String)
        Dim thePathOfTheRunningProgram As String = System.Reflection.Assembly.GetExecutingAssembly().Location
        ' Keeps the trailing separator so folder and file names can be appended directly.
        gamePath = thePathOfTheRunningProgram.Substring(0, thePathOfTheRunningProgram.LastIndexOf(IO.Path.DirectorySeparatorChar) + 1)

        Dim x, y, z As Integer

        Dim g As Graphics
        Dim targetRect As Rectangle

        Dim skin As Bitmap
        Try
            skin = New Bitmap(gamePath & "Skin Files/" & skinFileName)
        Catch ex As Exception
            ' Any load failure falls back to a blank 275x100 bitmap, exactly 11x4 squares of 25
            ' pixels.
            skin = New Bitmap(275, 100)
        End Try
        For x = 0 To 10
            For y = 0 To 3
                SquaresArray(x, y) = New Bitmap(25, 25)
                targetRect = MakeRect(25 * x, 25 * y, 25, 25)
                g = Graphics.FromImage(SquaresArray(x, y))
                ' Copies the 25x25 region at (25x, 25y), so x=3, y=2 comes from pixel (75, 50).
                g.DrawImage(skin, 0, 0, targetRect, System.Drawing.GraphicsUnit.Pixel)
                g.Dispose()
            Next
        Next
        skin.Dispose()

        Dim backgroundSquareY As Integer = 0
        Dim backgroundSquareX As Integer = 0
        Dim PencilX As Integer = 0
        Dim PencilY As Integer = 0

        For backgroundSquareX = 0 To 1
            For backgroundSquareY = 0 To 1
                For z = 1 To 9
                    ' z=1 to 9 fills a 3x3 layout in reading order; z=5 gives column 1, row 1.
                    x = (z + 2) Mod 3
                    y = Int((z - 1) / 3)
                    Dim PencilMarkWidth As Integer = 9
                    Dim PencilMarkHeight As Integer = 9
                    If x = 1 Then PencilMarkWidth = 7
                    If y = 1 Then PencilMarkHeight = 7
                    ' Outer pieces are 9 pixels and the middle 7, giving offsets 0, 9 and 16 that
                    ' cover all 25 pixels.
                    PencilX = x * 8 + (2 - x) * x
                    PencilY = y * 8 + (2 - y) * y

                    PencilArray(z, backgroundSquareY, backgroundSquareX) = New Bitmap(PencilMarkWidth, PencilMarkHeight)
                    targetRect = MakeRect(PencilX, PencilY, PencilMarkWidth, PencilMarkHeight)
                    g = Graphics.FromImage(PencilArray(z, backgroundSquareY, backgroundSquareX))
                    ' The four combinations take source tiles from rows 0 to 3 of column 0.
                    g.DrawImage(SquaresArray(0, (backgroundSquareY + 2 * backgroundSquareX)), 0, 0, targetRect, System.Drawing.GraphicsUnit.Pixel)
                    g.Dispose()
                Next
            Next
        Next
    End Sub
    Private Function MakeRect(ByVal x As Integer, ByVal y As Integer, ByVal width As Integer, ByVal height As Integer) As Rectangle
        Dim rect As Rectangle
        rect.X = x
        rect.Y = y
        rect.Width = width
        rect.Height = height
        Return rect
    End Function
    Public Function getSquare(ByVal x As Integer, ByVal y As Integer) As Bitmap
        Return SquaresArray(x, y)
    End Function
    ''' <summary>
    ''' isMarked is the backgroundSquareX index, so the piece comes from tile row squareY +
    ''' 2*isMarked.
    ''' </summary>
    Public Function getPencilMark(ByVal z As Integer, ByVal squareY As Integer, ByVal isMarked As Integer) As Bitmap
        Return PencilArray(z, squareY, isMarked)
    End Function
    Public Function getCrayonColor() As Color
        ' Samples the centre pixel of tile column 10, row 3.
        Return SquaresArray(10, 3).GetPixel(12, 12)
    End Function
End Class
