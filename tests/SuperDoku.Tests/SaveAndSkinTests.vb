Imports System.IO
Imports SuperDoku

''' <summary>The File menu's slots and auto save, and the Options menu's skins.</summary>
Public Class SaveAndSkinTests

    ''' <summary>
    ''' The digit is placed before saving, so the slot must keep a player entry and not just the
    ''' starting puzzle. Choosing Hard replaces the board, so an equal board afterwards can only
    ''' come from loading slot 3.
    ''' </summary>
    <Fact>
    Public Sub SaveAsGridKeepsTheBoardThatLoadGridBringsBack()
        Using form = Start(SettingsText(highestLevel:=5))
            Dim cell As Point = Cells(form, False)(0)
            ChooseDigit(form, 7)
            ClickCell(form, cell)
            ' Saving to a slot makes it the current slot: the save and load items for slot 3 are
            ' both checked, and slot 1's save item is cleared.
            form.mnuSaveAsGrid3.PerformClick()
            Assert.True(File.Exists(Path.Combine(Folder, "Grid3.txt")))
            Assert.True(form.mnuSaveAsGrid3.Checked And form.mnuLoadGrid3.Checked)
            Assert.False(form.mnuSaveAsGrid1.Checked)

            ' The snapshot is taken after the save, so it includes the placed 7 that the loaded
            ' board must match.
            Dim saved As Integer(,) = Snapshot(form)
            form.mnuHard.PerformClick()
            form.mnuLoadGrid3.PerformClick()
            Assert.Equal(saved, form.myGrid.Board)
            ' Loading slot 3 after choosing Hard still gives level 0 with Beginner checked.
            Assert.Equal(0, form.myGrid.Level)
            Assert.True(form.mnuBeginner.Checked)
            ' The cell the player filled is still editable after loading, so the slot also keeps
            ' which cells were entries.
            Assert.True(form.myGrid.BoardPosIsEditable(cell.X, cell.Y))
        End Using
    End Sub

    <Fact>
    Public Sub AutoSaveItemsSetTheTimerThatSavesTheCurrentSlot()
        Using form = Start()
            Assert.True(form.mnuDontAutoSave.Checked)
            form.mnuFiveMinutes.PerformClick()
            Assert.True(form.mnuFiveMinutes.Checked)
            Assert.False(form.mnuDontAutoSave.Checked)
            ' The five-minute item sets autoSave to 2, and the interval is 5 * 60 * 1000 = 300000
            ' ms.
            Assert.Equal(2, form.mySettings.autoSave)
            Assert.True(form.autoSaveTimer.Enabled)
            Assert.Equal(5 * 60 * 1000, form.autoSaveTimer.Interval)

            ' Firing the tick directly stands in for waiting five minutes. A fresh form saves to
            ' Grid1.txt, which implies slot 1 is current.
            Raise(form.autoSaveTimer, "OnTick", EventArgs.Empty)
            Assert.True(File.Exists(Path.Combine(Folder, "Grid1.txt")))

            form.mnuDontAutoSave.PerformClick()
            Assert.False(form.autoSaveTimer.Enabled)
            Assert.Equal(0, form.mySettings.autoSave)
        End Using
    End Sub

    <Fact>
    Public Sub ChooseSkinListsTheSkinsPreviewsOneAndAppliesItOnOK()
        Using form = Start()
            form.mnuChooseSkin.PerformClick()
            Assert.True(form.SkinPanel.Visible)
            Assert.Contains("plain.png", form.lstSkins.Items.Cast(Of String)())
            ' The last list entry is a help item, not a skin file, so only the entries before it
            ' are skins.
            Assert.Equal("How do I make my own skins?", form.lstSkins.Items(form.lstSkins.Items.Count - 1))

            form.btnSkinCancel.PerformClick()
            Assert.False(form.SkinPanel.Visible)

            form.mnuChooseSkin.PerformClick()
            ' The old Squares reference is kept so the test can check that OK builds a new one.
            Dim before As Squares = form.mySquares
            form.lstSkins.SelectedItem = "plain.png"
            Dim preview As Bitmap = CType(form.picSkinPreview.Image, Bitmap)
            ' A non-zero ARGB value at the corner shows that selecting the skin drew a preview
            ' image.
            Assert.NotEqual(0, preview.GetPixel(0, 0).ToArgb())
            form.btnSkinOK.PerformClick()
            Assert.False(form.SkinPanel.Visible)
            Assert.Equal("plain.png", form.mySettings.skin)
            Assert.NotSame(before, form.mySquares)
        End Using
    End Sub
End Class
