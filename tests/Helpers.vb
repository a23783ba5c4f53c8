Imports System.Reflection

''' <summary>
''' Drives the program's windows as a user would: answers its modal dialogs, raises its mouse and
''' drop events, and makes the images that are dropped on it.
''' </summary>
Friend Module Helpers

    ''' <summary>
    ''' Runs answer on the next modal dialog once it is open, inside that dialog's message loop.
    ''' </summary>
    Sub Answer(answer As Action(Of Form))
        Dim timer As New Timer With {.Interval = 20}
        AddHandler timer.Tick, Sub()
                                   Dim dialog = Application.OpenForms.Cast(Of Form).LastOrDefault(Function(f) f.Modal)
                                   If dialog Is Nothing Then
                                       Return
                                   End If
                                   timer.Dispose()
                                   answer(dialog)
                               End Sub
        timer.Start()
    End Sub

    Sub Press(dialog As Form, text As String)
        dialog.Controls.OfType(Of Button).First(Function(b) b.Text = text).PerformClick()
    End Sub

    Sub Raise(target As Control, handler As String, e As EventArgs)
        Dim method = GetType(Control).GetMethod(handler, BindingFlags.NonPublic Or BindingFlags.Instance, Nothing, {e.GetType()}, Nothing)
        method.Invoke(target, {e})
    End Sub

    ''' <summary>
    ''' A fresh default instance of the main window, the one that the sprites call as Form1.
    ''' </summary>
    Function MainWindow() As Form1
        Global.MaPreview.My.MyProject.Forms.Form1 = Nothing
        Dim window = Global.MaPreview.My.MyProject.Forms.Form1
        window.Show()
        Return window
    End Function

    ''' <summary>
    ''' Drops path on target, the window or a sprite, at point in target's client coordinates, and
    ''' answers スプライトの設定 with the image type (0 オートタイル, 1 キャラチップ) and OK, or
    ''' with キャンセル when type is -1. Returns the window's newest sprite.
    ''' </summary>
    Function Drop(target As Control, path As String, point As Point, type As Integer) As Sprite
        Answer(Sub(dialog)
                   If type < 0 Then
                       Press(dialog, "キャンセル")
                       Return
                   End If
                   DirectCast(dialog, SpriteForm).cmbPicture.SelectedIndex = type
                   Press(dialog, "OK")
               End Sub)
        Dim screen = target.PointToScreen(point)
        Dim data As New DataObject(DataFormats.FileDrop, New String() {path})
        Raise(target, "OnDragDrop", New DragEventArgs(data, 0, screen.X, screen.Y, DragDropEffects.Copy, DragDropEffects.Copy))
        Return DirectCast(target.FindForm(), Form1).sprites.LastOrDefault()
    End Function

    Function PieceColor(frame As Integer, chip As Integer, qx As Integer, qy As Integer) As Integer
        Return Color.FromArgb(chip * 50, frame * 120 + qy * 60, qx * 200).ToArgb()
    End Function

    ''' <summary>
    ''' An autotile sheet of two frames with 8 pixel chips, each quarter of each chip in its own
    ''' colour.
    ''' </summary>
    Function AutotileFile() As String
        Dim bmp As New Bitmap(16, 40)
        Using g = Graphics.FromImage(bmp)
            For frame = 0 To 1
                For chip = 0 To 4
                    For q = 0 To 3
                        Using brush As New SolidBrush(Color.FromArgb(PieceColor(frame, chip, q Mod 2, q \ 2)))
                            g.FillRectangle(brush, frame * 8 + (q Mod 2) * 4, chip * 8 + (q \ 2) * 4, 4, 4)
                        End Using
                    Next
                Next
            Next
        End Using
        Return Save(bmp)
    End Function

    Function ColumnColor(column As Integer) As Integer
        Return Color.FromArgb(column * 40 + 20, 0, 0).ToArgb()
    End Function

    ''' <summary>
    ''' A character chip sheet for 8 directions and 3 patterns with 8 pixel cells, each column in
    ''' its own colour.
    ''' </summary>
    Function CharaFile() As String
        Dim bmp As New Bitmap(48, 32)
        Using g = Graphics.FromImage(bmp)
            For column = 0 To 5
                Using brush As New SolidBrush(Color.FromArgb(ColumnColor(column)))
                    g.FillRectangle(brush, column * 8, 0, 8, 32)
                End Using
            Next
        End Using
        Return Save(bmp)
    End Function

    Private Function Save(bmp As Bitmap) As String
        Dim path = IO.Path.GetTempFileName() & ".png"
        bmp.Save(path, Imaging.ImageFormat.Png)
        bmp.Dispose()
        Return path
    End Function

End Module
