''' <summary>
''' Keeps the list of dropped sprites and paints each sprite's output bitmap into one background
''' image, in list order, so later sprites cover earlier ones. A file dropped on the window or on
''' any sprite opens SpriteForm for settings, and each accepted file becomes a sprite at the drop
''' point. A timer repaints the window. Sprites call stopRedraw and first when grabbed, startRedraw
''' when released, and removeSprite when removed. Settings written at closing are read back on load
''' and rebuilt in saved order, so drawing order survives a restart.
''' </summary>
Public Class Form1

    ''' <summary>
    ''' 表示中のスプライト。後ろのものほど手前に描画する
    ''' </summary>
    Public sprites As New List(Of Sprite)

    ''' <summary>
    ''' 終了時にスプライトの設定を保存するファイル
    ''' </summary>
    Private ReadOnly savePath As String = IO.Path.Combine(IO.Path.GetDirectoryName(GetType(Form1).Assembly.Location), "sprites.dat")

    ''' <summary>
    ''' The drop handlers send a drop on a sprite to the window's own handlers. BringToFront
    ''' together with appending to the list keeps the control order and the drawing order matching,
    ''' so the new sprite is on top in both.
    ''' </summary>
    Private Sub addSprite(sp As Sprite)
        'スプライト上へのドロップもウィンドウへのドロップとして扱う
        AddHandler sp.DragEnter, AddressOf Form1_DragEnter
        AddHandler sp.DragDrop, AddressOf Form1_DragDrop
        Me.Controls.Add(sp)
        sp.BringToFront()
        sprites.Add(sp)
    End Sub

    Private Sub Form1_DragEnter(sender As Object, e As DragEventArgs) Handles Me.DragEnter
        If e.Data.GetDataPresent(DataFormats.FileDrop) Then
            e.Effect = DragDropEffects.Copy
        End If
    End Sub

    Private Sub Form1_DragDrop(sender As Object, e As DragEventArgs) Handles Me.DragDrop
        ' e.X and e.Y are screen coordinates. They are converted with Me rather than the sender,
        ' so a drop on a sprite also yields a window point.
        Dim point As Point = Me.PointToClient(New Point(e.X, e.Y))
        ' Every dropped file gets its own dialog, and every file uses the same point.
        For Each path As String In e.Data.GetData(DataFormats.FileDrop)
            Dim setting As New SpriteSetting
            ' A fresh SpriteSetting supplies the defaults. Zoom is passed as intZoom - 1 because
            ' the dialog takes a 0-based index, so zoom 1 becomes index 0.
            Dim sp As Sprite = SpriteForm.ShowSettings(setting.intSpriteType, setting.intPatternMode, setting.intZoom - 1, setting.intAnime, 0, Me.TopMost)
            'キャンセルされた
            If sp Is Nothing Then
                Continue For
            End If
            sp.init(path, point)
            addSprite(sp)
        Next
    End Sub

    ''' <summary>
    ''' 全スプライトの画像を背景に描画する。ドラッグ中のスプライトは自身のImageで表示されるので除く
    ''' </summary>
    Public Sub redraw()
        If Me.ClientSize.Width = 0 OrElse Me.ClientSize.Height = 0 Then
            '最小化中
            Return
        End If
        ' The bitmap is new and fully transparent on each call, so any place not covered by a
        ' sprite stays at ARGB 0.
        Dim bmp As New Bitmap(Me.ClientSize.Width, Me.ClientSize.Height)
        Using g As Graphics = Graphics.FromImage(bmp)
            For Each sp As Sprite In sprites
                ' A sprite with no output yet, before its first draw, is skipped.
                If sp.output IsNot Nothing AndAlso sp.Image Is Nothing Then
                    g.DrawImage(sp.output, sp.Left, sp.Top, sp.output.Width, sp.output.Height)
                End If
            Next
        End Using
        ' The new image is assigned before the old one is disposed, so the form never holds a
        ' disposed image.
        Dim old As Image = Me.BackgroundImage
        Me.BackgroundImage = bmp
        If old IsNot Nothing Then
            old.Dispose()
        End If
    End Sub

    Private Sub tmrDraw_Tick(sender As Object, e As EventArgs) Handles tmrDraw.Tick
        redraw()
    End Sub

#Region "スプライトから呼ばれる"

    ''' <summary>
    ''' スプライトをつかんでいる間は描画を止める
    ''' </summary>
    Public Sub stopRedraw()
        tmrDraw.Enabled = False
    End Sub

    ''' <summary>
    ''' spを最前面に描画する
    ''' </summary>
    Public Sub first(sp As Sprite)
        ' Remove followed by Add moves sp to the end of the list, which is the topmost drawing
        ' position.
        sprites.Remove(sp)
        sprites.Add(sp)
        redraw()
    End Sub

    ''' <summary>
    ''' マウスを離したら描画を再開する
    ''' </summary>
    Public Sub startRedraw()
        tmrDraw.Enabled = True
    End Sub

    Public Sub removeSprite(sp As Sprite)
        sprites.Remove(sp)
        Me.Controls.Remove(sp)
        redraw()
    End Sub

#End Region

#Region "スプライトの保存と復元"

    Private Sub Form1_Load(sender As Object, e As EventArgs) Handles Me.Load
        ' With no saved file, nothing is restored.
        If Not IO.File.Exists(savePath) Then
            Return
        End If
        Dim settings As List(Of SpriteSetting)
        Using stream As New IO.FileStream(savePath, IO.FileMode.Open, IO.FileAccess.Read)
            ' Deserialize returns Object, and the result is assigned to the typed list without a
            ' cast.
            settings = New BinaryFormatter().Deserialize(stream)
        End Using
        For Each setting As SpriteSetting In settings
            Dim sp As Sprite
            ' Type 0 is rebuilt as an autotile sprite; any other value is rebuilt as a character
            ' sprite.
            If setting.intSpriteType = 0 Then
                sp = New MapSprite()
            Else
                sp = New CharaSprite()
            End If
            ' init runs first so that setSettings can then apply the saved values over it. The
            ' restart test shows the saved location coming back this way.
            sp.init(setting.strSavePath, Point.Empty)
            sp.setSettings(setting)
            addSprite(sp)
        Next
    End Sub

    Private Sub Form1_FormClosing(sender As Object, e As FormClosingEventArgs) Handles Me.FormClosing
        Dim settings As New List(Of SpriteSetting)
        For Each sp As Sprite In sprites
            settings.Add(sp.getSettings())
        Next
        ' FileMode.Create replaces any earlier file, so only the sprites present at closing are
        ' saved.
        Using stream As New IO.FileStream(savePath, IO.FileMode.Create, IO.FileAccess.Write)
            Call New BinaryFormatter().Serialize(stream, settings)
        End Using
    End Sub

#End Region

End Class
