''' <summary>
''' Drives the main window end to end through Helpers. The tests drop files, answer the settings
''' dialog, drag a sprite with raised mouse events, remove a sprite through its menu, and save and
''' restore across a restart. Each test starts from a fresh default window, because sprites reach
''' the window through it, and disposes the window at the end.
''' </summary>
Public Class Form1Tests

    <Fact>
    Public Sub DroppedImageBecomesAnAnimatedSpriteWhereItWasDropped()
        Dim window = MainWindow()
        Dim path = AutotileFile()
        ' Type 0 answers the dialog with the autotile choice.
        Dim sp = Drop(window, path, New Point(150, 120), 0)
        Assert.IsType(Of MapSprite)(sp)
        Assert.Contains(sp, window.Controls.Cast(Of Control))
        ' A new sprite is 100 x 50 until its first draw, centred on the drop point.
        Assert.Equal(New Point(100, 95), sp.Location)

        ' reload gives the sprite its first output. redraw copies that output at the sprite's
        ' location, so output pixel (2, 2) lands at window pixel (100 + 2, 95 + 2).
        sp.reload()
        window.redraw()
        Dim shown = DirectCast(window.BackgroundImage, Bitmap)
        Assert.Equal(sp.output.GetPixel(2, 2).ToArgb(), shown.GetPixel(102, 97).ToArgb())

        ' A drop onto a sprite is a drop onto the window at that place; キャンセル adds nothing.
        Drop(sp, path, New Point(10, 10), -1)
        ' A cancelled dialog adds no sprite, so the count stays at 1.
        Assert.Equal(1, window.sprites.Count)
        ' (50, 25) in sp's coordinates is (150, 120) in the window's, which is the first drop
        ' point, so the new sprite lands exactly where sp did.
        Dim dropOnSprite = Drop(sp, path, New Point(50, 25), 0)
        Assert.Equal(2, window.sprites.Count)
        Assert.Equal(sp.Location, dropOnSprite.Location)
        window.Dispose()
    End Sub

    <Fact>
    Public Sub DraggedSpriteIsDrawnOnTopWhereItIsLeft()
        Dim window = MainWindow()
        Dim path = AutotileFile()
        Dim held = Drop(window, path, New Point(100, 100), 0)
        Dim other = Drop(window, path, New Point(300, 200), 0)
        held.reload()
        other.reload()

        Raise(held, "OnMouseDown", New MouseEventArgs(MouseButtons.Left, 1, 10, 10, 0))
        Assert.False(window.tmrDraw.Enabled)
        Raise(held, "OnMouseMove", New MouseEventArgs(MouseButtons.Left, 0, 15, 8, 0))
        ' The sprite started at (100 - 50, 100 - 25) = (50, 75). The mouse moved by (15 - 10, 8 -
        ' 10) = (5, -2), which gives (55, 73).
        Assert.Equal(New Point(55, 73), held.Location)
        ' Grabbing the sprite moved it to the end of the list through first.
        Assert.Same(held, window.sprites.Last())
        ' While held it shows its own Image, so the window's picture leaves it out.
        Dim shown = DirectCast(window.BackgroundImage, Bitmap)
        ' ARGB 0 is the transparent background left where the held sprite was not painted.
        Assert.Equal(0, shown.GetPixel(held.Left, held.Top).ToArgb())
        Assert.Equal(other.output.GetPixel(0, 0).ToArgb(), shown.GetPixel(other.Left, other.Top).ToArgb())

        Raise(held, "OnMouseUp", New MouseEventArgs(MouseButtons.Left, 1, 15, 8, 0))
        Assert.Null(held.Image)
        Assert.True(window.tmrDraw.Enabled)
        ' redraw is called directly rather than waiting for the restarted timer.
        window.redraw()
        shown = DirectCast(window.BackgroundImage, Bitmap)
        Assert.Equal(held.output.GetPixel(0, 0).ToArgb(), shown.GetPixel(held.Left, held.Top).ToArgb())
        window.Dispose()
    End Sub

    <Fact>
    Public Sub RemovedSpriteLeavesTheWindow()
        Dim window = MainWindow()
        Dim sp = Drop(window, AutotileFile(), New Point(100, 100), 0)
        sp.reload()

        ' The answer is queued before the click because the confirmation dialog is modal and would
        ' block PerformClick.
        Answer(Sub(dialog) Press(dialog, "Yes"))
        sp.itemRemove.PerformClick()
        Assert.Empty(window.sprites)
        Assert.DoesNotContain(sp, window.Controls.Cast(Of Control))
        ' The redrawn background is transparent at the removed sprite's old place.
        Assert.Equal(0, DirectCast(window.BackgroundImage, Bitmap).GetPixel(sp.Left, sp.Top).ToArgb())
        window.Dispose()
    End Sub

    <Fact>
    Public Sub SpritesAreBackInPlaceAfterARestart()
        ' This is the same path that Form1 uses for savePath.
        Dim saved = IO.Path.Combine(IO.Path.GetDirectoryName(GetType(Form1).Assembly.Location), "sprites.dat")
        Try
            Dim before As New Form1()
            before.Show()
            Dim map = Drop(before, AutotileFile(), New Point(60, 70), 0)
            ' Pattern mode 3 is the ring, which differs from the default, so a restored 3 proves
            ' it was saved.
            map.sprite.intPatternMode = 3
            Dim chara = Drop(before, CharaFile(), New Point(200, 100), 1)
            chara.setSpeed(100)
            ' Close raises FormClosing, which writes the file; Show on the next window raises
            ' Load, which reads it.
            before.Close()

            Dim after As New Form1()
            after.Show()
            Assert.Equal(2, after.sprites.Count)
            ' Sprites come back in saved list order, each with the type its intSpriteType selects.
            Dim restoredMap = Assert.IsType(Of MapSprite)(after.sprites(0))
            Assert.Equal(map.Location, restoredMap.Location)
            Assert.Equal(3, restoredMap.sprite.intPatternMode)
            Dim restoredChara = Assert.IsType(Of CharaSprite)(after.sprites(1))
            Assert.Equal(chara.Location, restoredChara.Location)
            Assert.Equal(100, restoredChara.tmrMove.Interval)
            restoredChara.reload()
            Assert.NotNull(restoredChara.output)
            after.Dispose()
        Finally
            ' The file is deleted even if an assertion fails, so later windows in other tests do
            ' not restore these sprites on load.
            IO.File.Delete(saved)
        End Try
    End Sub

End Class
