''' <summary>
''' Checks Sprite behaviour through its settings dialog and menu. The tests cover the values shown
''' and applied, cancel keeping them, a character walking after settings, reloading when the file
''' changes on disk, and the speed input. Each dialog is answered by Helpers.Answer, queued before
''' the call that opens it.
''' </summary>
Public Class SpriteTests

    <Fact>
    Public Sub SettingsDialogShowsAndAppliesTheSpritesValues()
        Dim sp As New MapSprite()
        sp.init(AutotileFile(), Point.Empty)
        sp.reload()

        Answer(Sub(dialog)
                   Dim setting = DirectCast(dialog, Setting)
                   Assert.Equal({"元画像", "四角", "十字", "リング"}, setting.cmbDirection.Items.Cast(Of String))
                   ' A new MapSprite shows pattern index 1 (square), zoom index 0 (zoom 1) and an
                   ' interval of 250.
                   Assert.Equal(1, setting.cmbDirection.SelectedIndex)
                   Assert.Equal(0, setting.cmbZoom.SelectedIndex)
                   Assert.Equal(250D, setting.numInterval.Value)
                   ' The animation group stays hidden for an autotile sprite.
                   Assert.False(setting.GroupBox1.Visible)
                   setting.cmbDirection.SelectedIndex = 3
                   setting.cmbZoom.SelectedIndex = 1
                   setting.numInterval.Value = 100
                   Press(dialog, "OK")
               End Sub)
        sp.Settings()
        ' OK applies the new interval to the move timer at once.
        Assert.Equal(100, sp.tmrMove.Interval)
        sp.reload()
        ' The ring at zoom 2 is 24 * 2 = 48 pixels each way.
        Assert.Equal(New Size(48, 48), sp.output.Size)
        ' (24, 24) lies in the ring's empty centre tile.
        Assert.Equal(0, sp.output.GetPixel(24, 24).ToArgb())

        ' The dialog shows the speed chosen in the menu, and キャンセル changes nothing.
        sp.speedLow.PerformClick()
        Answer(Sub(dialog)
                   ' The dialog shows the 512 that speedLow set.
                   Assert.Equal(512D, DirectCast(dialog, Setting).numInterval.Value)
                   DirectCast(dialog, Setting).cmbZoom.SelectedIndex = 0
                   Press(dialog, "キャンセル")
               End Sub)
        sp.Settings()
        ' Zoom 2 from the earlier OK is kept, even though the combo was changed before cancelling.
        Assert.Equal(2, sp.sprite.intZoom)
        Assert.Equal(512, sp.tmrMove.Interval)
    End Sub

    <Fact>
    Public Sub CharacterKeepsWalkingAfterSettings()
        Dim sp As New CharaSprite()
        ' Setting the type before init makes the dialog list the character pattern choices.
        sp.sprite.intSpriteType = 1
        sp.init(CharaFile(), Point.Empty)
        Answer(Sub(dialog)
                   Dim setting = DirectCast(dialog, Setting)
                   Assert.Equal({"4方向対応", "8方向対応"}, setting.cmbDirection.Items.Cast(Of String))
                   Assert.True(setting.GroupBox1.Visible)
                   Press(dialog, "OK")
               End Sub)
        sp.Settings()
        ' The walk starts again from the middle frame and turns at either end.
        For Each column In {2, 1, 0, 1}
            sp.reload()
            ' The cell above the centre shows the walking frame.
            Assert.Equal(ColumnColor(column), sp.output.GetPixel(12, 4).ToArgb())
        Next
        ' Each frame releases the one shown before it.
        Dim shown = sp.output
        sp.reload()
        ' Reading Width from a disposed Bitmap throws ArgumentException, which shows the earlier
        ' output was released.
        Assert.Throws(Of ArgumentException)(Function() shown.Width)
    End Sub

    <Fact>
    Public Sub SpriteReloadsItsFileWhenItChangesOnDisk()
        Dim sp As New MapSprite()
        sp.sprite.intPatternMode = 0
        Dim path = AutotileFile()
        sp.init(path, Point.Empty)
        sp.reload()
        ' 40 \ 5 = 8-pixel chips, and mode 0 shows one 8 x 40 column.
        Assert.Equal(New Size(8, 40), sp.output.Size)

        IO.File.Copy(CharaFile(), path, True)
        ' The write time is moved ahead so that it differs from the one seen at the first load.
        IO.File.SetLastWriteTime(path, Date.Now.AddMinutes(1))
        sp.reload()
        ' 48 x 32 gives chips of 32 \ 5 = 6 pixels.
        Assert.Equal(New Size(6, 30), sp.output.Size)
    End Sub

    <Fact>
    Public Sub SpeedInputSetsIntervalFromAWholeNumberAboveZero()
        Dim sp As New Sprite()
        ' The first entry sets the interval to 100. The empty entry and the 0 entry each leave it
        ' at 100.
        For Each typed In {"100", "", "0"}
            Answer(Sub(dialog)
                       dialog.Controls.OfType(Of TextBox).First().Text = typed
                       Press(dialog, "OK")
                   End Sub)
            sp.speedInput.PerformClick()
            Assert.Equal(100, sp.tmrMove.Interval)
        Next
    End Sub

End Class
