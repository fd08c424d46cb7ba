Imports SuperDoku

''' <summary>The toolbar's Crayon and its menu of colours and thicknesses.</summary>
Public Class CrayonTests

    ''' <summary>
    ''' Drags with the left button held through each point in turn, then releases at the last one.
    ''' The release ends the line, so the next Stroke starts a new line instead of joining this one.
    ''' </summary>
    Private Shared Sub Stroke(ByVal form As Form1, ByVal ParamArray points As Point())
        For Each p As Point In points
            Mouse(form.picBoard, "OnMouseMove", MouseButtons.Left, p.X, p.Y)
        Next
        Mouse(form.picBoard, "OnMouseUp", MouseButtons.Left, points(points.Length - 1).X, points(points.Length - 1).Y)
    End Sub

    ''' <summary>
    ''' Compares ARGB values, not Color structures. A pixel read back from a bitmap is not a named
    ''' colour, so Color's own equality would not match it to Color.Red.
    ''' </summary>
    Private Shared Function Drawn(ByVal image As Bitmap, ByVal x As Integer, ByVal y As Integer, ByVal colour As Color) As Boolean
        Return image.GetPixel(x, y).ToArgb() = colour.ToArgb()
    End Function

    <Fact>
    Public Sub ACrayonStrokeIsDrawnOnlyWhileTheButtonIsHeldAndChangesNoSquare()
        Using form = Start()
            Dim board As Integer(,) = Snapshot(form)
            form.Crayon.Pushed = True
            ' Moving with no button pressed draws nothing, so the point halfway between these two
            ' moves stays unmarked.
            Mouse(form.picBoard, "OnMouseMove", MouseButtons.None, 10, 10)
            Mouse(form.picBoard, "OnMouseMove", MouseButtons.None, 100, 10)
            Assert.False(Drawn(form.crayonMarksBuffer, 50, 10, Color.Red))

            Stroke(form, New Point(20, 20), New Point(60, 20))
            Stroke(form, New Point(20, 100), New Point(60, 100))
            Assert.True(Drawn(form.crayonMarksBuffer, 40, 20, Color.Red))
            ' The second stroke shows up on the board image as well as in the crayon buffer, so
            ' crayon marks are laid over the drawn board.
            Assert.True(Drawn(form.boardBuffer, 40, 100, Color.Red))
            ' the second stroke does not start where the first one ended
            Assert.False(Drawn(form.crayonMarksBuffer, 40, 60, Color.Red))
            ' Snapshot cloned the board before drawing, so this shows that crayon strokes change
            ' no square's value.
            Assert.Equal(board, form.myGrid.Board)
        End Using
    End Sub

    <Fact>
    Public Sub CrayonMarksTakeTheCheckedColourAndThicknessAndSurviveARedrawUntilCleared()
        Using form = Start()
            form.Crayon.Pushed = True
            form.mnuBlue.PerformClick()
            form.mnuThin.PerformClick()
            ' Colour and thickness items act as exclusive groups: picking Blue and Thin leaves Red
            ' and Medium unchecked.
            Assert.True(form.mnuBlue.Checked And Not form.mnuRed.Checked And Not form.mnuMedium.Checked)
            Stroke(form, New Point(20, 50), New Point(60, 50))
            Assert.True(Drawn(form.crayonMarksBuffer, 40, 50, Color.Blue))
            ' A thin line is one pixel high: the row just above the stroke stays clear.
            Assert.False(Drawn(form.crayonMarksBuffer, 40, 49, Color.Blue))

            form.mnuThick.PerformClick()
            Stroke(form, New Point(20, 150), New Point(60, 150))
            Assert.True(Drawn(form.crayonMarksBuffer, 40, 149, Color.Blue))
            ' A thick line reaches at least one pixel above and one pixel below the stroke's row.
            Assert.True(Drawn(form.crayonMarksBuffer, 40, 151, Color.Blue))

            form.mnuBoldOriginalGame.PerformClick()
            ' Toggling bold original game redraws the board, and the earlier blue mark is painted
            ' again.
            Assert.True(Drawn(form.boardBuffer, 40, 50, Color.Blue))

            form.mnuClearCrayonMarks.PerformClick()
            Assert.False(Drawn(form.crayonMarksBuffer, 40, 50, Color.Blue))
            ' Clearing removes the marks from both the crayon buffer and the board image.
            Assert.False(Drawn(form.boardBuffer, 40, 150, Color.Blue))
        End Using
    End Sub
End Class
