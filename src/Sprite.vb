' Shows an image file in a draggable, transparent PictureBox and re-renders it on a timer. Each
' tick of tmrMove calls reload, which re-reads the file when its write time changes, passes the
' new dimensions to setSize, swaps in a fresh copy from CreateImage, and then calls draw to
' produce output. setSize and draw do nothing here, and derived classes override them. The mouse
' handlers pause the timer and the form's redraw while the sprite is dragged, then resume both on
' release. A SpriteSetting object holds the persisted state, and getSettings and setSettings keep
' it in step with the control's position, path, cell and timer interval.
Imports System.IO

<Serializable>
Public Class Sprite
    Inherits PictureBox

    ''' <summary>
    ''' Path of the watched image. It is set by init or setSettings and read on every tick.
    ''' </summary>
    Protected strImgPath As String
    Protected intWidth As Integer
    Protected intHeight As Integer
    Public sprite As SpriteSetting

    Protected intPattern As Integer
    Protected intCount As Integer
    Protected intCurCol As Integer
    Protected intCurRow As Integer
    Protected img As Bitmap
    ''' <summary>
    ''' Frame produced by draw. reload disposes the previous frame after each draw, and the frame is
    ''' shown as Image only while dragging.
    ''' </summary>
    Public output As Bitmap

    ''' <summary>
    ''' Stays True until a load fully succeeds, so a failed read is retried on the next tick.
    ''' </summary>
    Private needLoad As Boolean

    ''' <summary>
    ''' Write time of the last loaded file; it is Nothing before the first load.
    ''' </summary>
    Private curDate As DateTime?

    ''' <summary>
    ''' スプライトパスの読込
    ''' </summary>
    ''' <param name="strImgPath">スプライトのパス</param>
    ''' <returns>失敗すると例外を発生する</returns>
    Public Function init(strImgPath As String, point As Point) As Boolean
        Me.DoubleBuffered = True
        Me.SetStyle(ControlStyles.SupportsTransparentBackColor, True)
        Me.BackColor = Color.Transparent

        Me.strImgPath = strImgPath
        Me.AllowDrop = True

        ' Centers the control on point. The / operator divides as floating point, so the result is
        ' rounded on assignment: X=100 and Width=51 give 74.5, which rounds to 74.
        Me.Left = point.X - (Me.Width / 2)
        Me.Top = point.Y - (Me.Height / 2)

        sprite.intCurPattern = -1
        Return True
    End Function

    Public Sub reload()
        Try
            Dim lastWrite As DateTime = IO.File.GetLastWriteTime(Me.strImgPath)
            ' This separate check is needed because comparing a Nothing curDate with a date yields
            ' Nothing, which If treats as False.
            If curDate Is Nothing Then
                needLoad = True
            End If
            If curDate <> lastWrite Then
                needLoad = True
            End If

            If needLoad Then
                ' The stamp is taken before reading. If the read then fails, needLoad stays True
                ' and the load is still retried on later ticks.
                curDate = lastWrite
                Try
                    Using stream As New IO.FileStream(Me.strImgPath, IO.FileMode.Open, IO.FileAccess.Read),
                          size As Image = Image.FromStream(stream)
                        setSize(size.Width, size.Height)
                    End Using
                Catch ex As Exception
                    Return
                End Try
                ' The old image is disposed only after the new one exists, so a throwing
                ' CreateImage leaves img untouched.
                Dim oldImg As Bitmap = img
                img = CreateImage(strImgPath)
                If oldImg IsNot Nothing Then
                    oldImg.Dispose()
                End If
            End If
        Catch ex As Exception
            ' Any failure here skips draw and leaves needLoad as it was for the next tick.
            Return
        End Try

        ' draw runs on every tick, not only after a reload; the frame it replaces is released.
        Dim oldOutput As Bitmap = output
        draw()
        If oldOutput IsNot Nothing Then
            oldOutput.Dispose()
        End If

        needLoad = False
    End Sub

    ''' <summary>
    ''' 画像の幅、高さを設定する
    ''' </summary>
    Public Overridable Sub setSize(width As Integer, height As Integer)

    End Sub

    ''' <summary>
    ''' Runs on every successful tick. reload disposes whatever output held beforehand, so an
    ''' override must leave a new Bitmap in output rather than drawing into the old one.
    ''' </summary>
    Public Overridable Sub draw()

    End Sub

    ''' <summary>
    ''' 画像の作成
    ''' </summary>
    ''' <param name="filename">画像パス</param>
    ''' <returns>作成された画像</returns>
    Public Shared Function CreateImage(filename As String) As Image

        ' Throws if the file cannot be opened or decoded; reload's outer Catch absorbs that.
        ' GDI+ needs the stream for as long as a loaded image lives, so a copy is kept and the
        ' file is left free to change.
        Dim img As Image
        Using stream As New FileStream(filename, FileMode.Open, FileAccess.Read)
            Using loaded As Image = Image.FromStream(stream)
                img = New Bitmap(loaded)
            End Using
        End Using

        Return img
    End Function

#Region "スプライト上でのイベント"

    Private mousePoint As Point
    Private Sub Sprite_MouseDown(sender As Object, e As MouseEventArgs) Handles Me.MouseDown

        ' With the timer off, reload cannot replace and dispose output while MouseMove displays
        ' it.
        tmrMove.Enabled = False
        Me.BringToFront()
        Form1.stopRedraw()

        If (e.Button And MouseButtons.Left) = MouseButtons.Left Then

            ' Grab offset in client coordinates, reused by every MouseMove of the drag.
            mousePoint = New Point(e.X, e.Y)

        End If
    End Sub

    Private Sub Sprite_MouseMove(sender As Object, e As MouseEventArgs) Handles Me.MouseMove

        If (e.Button And MouseButtons.Left) = MouseButtons.Left Then

            ' e is relative to the control, which moves with the pointer, so adding the offset
            ' from the grab point keeps that point under the cursor. For example, grabbed at
            ' (10,10), a move to (15,12) shifts the sprite 5 right and 2 down.
            Me.Left += e.X - mousePoint.X
            Me.Top += e.Y - mousePoint.Y

            'maPreviewグラフィックが見えないようにする。
            Me.Image = output

            Form1.first(Me)

        End If

    End Sub

    Private Sub Sprite_Hover(sender As Object, e As EventArgs) Handles Me.MouseHover

    End Sub

    Private Sub Sprite_MouseUp(sender As Object, e As MouseEventArgs) Handles Me.MouseUp
        'ゴミが残らないよう再描画する
        Form1.redraw()
        ' Image holds output only during a drag; here it is cleared and ticks resume.
        Me.Image = Nothing
        Form1.startRedraw()
        tmrMove.Enabled = True

    End Sub

#End Region

    Public Sub New()

        '内部値初期化
        sprite = New SpriteSetting
        intPattern = 1
        intCount = 1
        intCurCol = 0
        intCurRow = 0
        ' Starting True makes the first successful tick load the file.
        needLoad = True

        'デザイナで設定した値がInitializeComponentメソッドに代入される
        Me.InitializeComponent()

        '透過色を有効
        Me.SetStyle(ControlStyles.SupportsTransparentBackColor, True)
        'さらに背景色を透過に
        Me.BackColor = Color.Transparent

        ' Ticks begin at construction. Until a path is set, reload's file access fails and it
        ' returns early.
        tmrMove.Enabled = True
    End Sub

    Private Sub tmrMove_Tick(sender As Object, e As EventArgs) Handles tmrMove.Tick
        reload()
    End Sub

#Region "右クリックメニュー関連"

    Private Sub SpriteMenu_zoom1_Click(sender As Object, e As EventArgs) Handles zoom1.Click
        ' The two zoom items act as a radio pair, and only the chosen level is stored in the
        ' settings.
        zoom1.Checked = True
        zoom2.Checked = False
        sprite.intZoom = 1
    End Sub

    Private Sub SpriteMenu_zoom2_Click(sender As Object, e As EventArgs) Handles zoom2.Click
        zoom2.Checked = True
        zoom1.Checked = False
        sprite.intZoom = 2
    End Sub

    'キャラの速さ関連
    Private Sub Speed_High() Handles speedHigh.Click
        ' Interval is in milliseconds, and 256 is both Normal and the SpriteSetting default.
        Me.tmrMove.Interval = 128
    End Sub

    Private Sub Speed_Normal() Handles speedNormal.Click
        Me.tmrMove.Interval = 256
    End Sub

    Private Sub Speed_Low() Handles speedLow.Click
        Me.tmrMove.Interval = 512
    End Sub

    Private Sub Speed_Input() Handles speedInput.Click
        Dim speed As Integer
        ' Non-numeric or non-positive input is ignored and the interval stays unchanged.
        If Integer.TryParse(InputBox("間隔（ミリ秒）", "速さ", Me.tmrMove.Interval), speed) AndAlso speed > 0 Then
            setSpeed(speed)
        End If
    End Sub

    Public Sub setSpeed(speed As Integer)
        Me.tmrMove.Interval = speed
    End Sub

    Public Sub Settings() Handles itemSettings.Click

        'スプライトの設定（中身はコピーしない)

        sprite = Setting.ShowSettings(getSettings())

        ' getSettings filled intInterval from the timer, so a dialog left unchanged keeps the
        ' current speed.
        Me.setSpeed(sprite.intInterval)

        'ステータスを初期値に戻す
        intPattern = 1

        '画像サイズ変更
        Try
            ' The file is read again so setSize sees its current dimensions; a read failure just
            ' ends the method.
            Using stream As New IO.FileStream(Me.strImgPath, IO.FileMode.Open, IO.FileAccess.Read),
                  size As Image = Image.FromStream(stream)
                setSize(size.Width, size.Height)
            End Using
        Catch ex As Exception
            Return
        End Try

    End Sub

    Public Sub DoubleClickSetting() Handles Me.DoubleClick
        Settings()
    End Sub

    Protected Sub Remove() Handles itemRemove.Click
        Dim result As MsgBoxResult = MsgBox("本当に削除しますか？", MsgBoxStyle.YesNo, "スプライトの削除")
        If result = vbYes Then
            'タイマ廃止
            Me.tmrMove.Enabled = False
            Me.Visible = False

            'スプライトリストから削除
            Form1.removeSprite(Me)

        End If
    End Sub
#End Region

    Public Function getSettings() As SpriteSetting
        ' Fills the shared sprite object in place and returns that same instance, so callers see
        ' any later changes to it.
        sprite.intCurCol = intCurCol
        sprite.intCurRow = intCurRow
        sprite.strSavePath = strImgPath
        sprite.intLeft = Me.Left
        sprite.intTop = Me.Top
        sprite.intInterval = tmrMove.Interval
        Return sprite
    End Function

    Public Sub setSettings(settings As SpriteSetting)
        ' The given object is adopted, not copied. Its position and interval are then pushed to
        ' the control and the timer.
        sprite = settings
        intCurCol = sprite.intCurCol
        intCurRow = sprite.intCurRow
        strImgPath = sprite.strSavePath
        Me.Top = sprite.intTop
        Me.Left = sprite.intLeft
        tmrMove.Interval = sprite.intInterval
    End Sub


    ''' <summary>
    ''' Composites control c onto this sprite's background at c's offset from this sprite:
    ''' c.Left=120 with Me.Left=100 draws it at x=20. When no background exists yet, a blank bitmap
    ''' of this control's size is used.
    ''' </summary>
    Private Sub DrawBackControl(c As Control)
        Dim bmpBack As Bitmap
        If Me.BackgroundImage Is Nothing Then
            'BackgroundImageがない場合
            bmpBack = New Bitmap(Me.Width, Me.Height)
        Else
            'BackgroundImageがある場合
            bmpBack = New Bitmap(Me.BackgroundImage)
        End If
        Dim g As Graphics = Graphics.FromImage(bmpBack)

        Using bmp As New Bitmap(c.Width, c.Height)
            'コントロールの背景を描画する
            c.DrawToBitmap(bmp, New Rectangle(0, 0, c.Width, c.Height))
            'コントロールの相対位置
            Dim x As Integer = c.Left - Me.Left
            Dim y As Integer = c.Top - Me.Top
            g.DrawImage(bmp, x, y, c.Width, c.Height)
            g.Dispose()
            Me.BackgroundImage = bmpBack
        End Using
    End Sub

End Class
