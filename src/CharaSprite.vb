''' <summary>
''' Builds a preview image of a character sprite sheet: each facing's walking frame is placed in a
''' 3×3 grid around a centre cell that turns to a new facing on every call, and a second 3×3 grid of
''' waiting frames can sit to its left. setSize must run before draw, because it works out the cell
''' size and the unscaled image size from the sheet size and the shared settings. draw then calls
''' nextFrame, which rereads the facing and pattern counts and advances the animation. draw then
''' builds the grid at sheet scale and enlarges it by intZoom into output.
''' </summary>
Friend Class CharaSprite
    Inherits Sprite

    Public intMaxPattern As Integer = 3
    Public intDirection As Integer = 8
    Public intTaiki As Integer = 0

    Private intPatternDiff As Integer = 1 '上向きでパターンを増加させるか、減少させるかを表すフラグ
    Private intTurnCount As Integer = 0 '現在ターン数
    Private currentDirection As Integer = 0 '現在の向き

    ''' <summary>
    ''' Size of the grid before enlargement, set by setSize: three cells wide, or six when waiting
    ''' frames are shown, and three cells high.
    ''' </summary>
    Private width_notZoom As Integer
    Private height_notZoom As Integer

    ''' <summary>
    ''' Size of one frame cell in the sheet, which is split into four facing rows and into waiting
    ''' plus walking columns for each block of four facings.
    ''' </summary>
    Private comaWidth As Integer
    Private comaHeight As Integer

    Public Overrides Sub draw()
        Me.Width = Me.width_notZoom * Me.sprite.intZoom
        Me.Height = Me.height_notZoom * Me.sprite.intZoom

        nextFrame()

        Dim preBitmap As New Bitmap(width_notZoom, height_notZoom)
        Dim preG As Graphics = Graphics.FromImage(preBitmap)

        Dim output As New Bitmap(Width, Height)
        Dim g As Graphics = Graphics.FromImage(output)

        ' Nearest-neighbour sampling keeps pixel edges sharp when the grid is scaled up by the
        ' whole-number zoom.
        g.InterpolationMode = Drawing2D.InterpolationMode.NearestNeighbor


        '元画像の待機中
        Dim taikiWidth As Integer
        If Me.intTaiki = 0 Then
            taikiWidth = 0
        Else
            ' The waiting grid fills the left three cells, so the walking grid is shifted right by
            ' this offset.
            taikiWidth = comaWidth * 3
        End If

        '直立
        Dim stand As Integer = Me.intTaiki * Me.comaWidth * (Me.intDirection / 4)

        '描画する
        '8個の座標
        Dim arrTransTo = New Integer(,) _
        {
            {1, 2},
            {0, 1},
            {2, 1},
            {1, 0},
            {0, 2},
            {2, 2},
            {0, 0},
            {2, 0}
        }

        '待機中のCharaVew
        '4方向対応/8方向対応ともに左上基準で描画

        If 0 < Me.intTaiki Then
            ' Facing i reads sheet row i Mod 4, and facings 4–7 come from the column block after
            ' the first. arrTransTo maps facings 0–3 to the bottom, left, right and top edge cells
            ' and facings 4–7 to the corners, which leaves the centre (1,1) free.
            For i As Integer = 0 To Me.intDirection - 1
                '何ターン目を表すか
                Dim basePoint As Integer

                If 4 > i Then
                    basePoint = 0
                Else
                    ' A single waiting column per block means the second block starts one cell in;
                    ' otherwise the block is intMaxPattern columns wide.
                    If 1 = Me.intTaiki Then
                        basePoint = Me.comaWidth
                    Else
                        basePoint = Me.comaWidth * Me.intMaxPattern
                    End If
                End If


                Dim intCutPattern As Integer

                ' A single waiting frame stays still, while animated waiting frames follow the
                ' walking pattern index.
                If 1 = Me.intTaiki Then
                    intCutPattern = 0
                Else
                    intCutPattern = intPattern
                End If
                Dim cutInfo As New Rectangle(basePoint + intCutPattern * Me.comaWidth, (i Mod 4) * Me.comaHeight, Me.comaWidth, Me.comaHeight)
                Dim drawInfo As New Rectangle(arrTransTo(i, 0) * Me.comaWidth, arrTransTo(i, 1) * Me.comaHeight, Me.comaWidth, Me.comaHeight)
                '待機中
                preG.DrawImage(Me.img, drawInfo, cutInfo, GraphicsUnit.Pixel)
            Next
            Dim basePoint_ATaiki As Integer

            ' The centre of the waiting grid shows the first waiting frame of the current facing.
            If 4 > Me.currentDirection Then
                basePoint_ATaiki = 0
            Else
                If 1 = Me.intTaiki Then
                    basePoint_ATaiki = Me.comaWidth
                Else
                    basePoint_ATaiki = Me.comaWidth * Me.intMaxPattern
                End If
            End If

            Dim cutInfo_ATaiki As New Rectangle(basePoint_ATaiki, (Me.currentDirection Mod 4) * Me.comaHeight, Me.comaWidth, Me.comaHeight)
            Dim drawInfo_ATaiki As New Rectangle(1 * Me.comaWidth, 1 * Me.comaHeight, Me.comaWidth, Me.comaHeight)
            '待機中
            preG.DrawImage(Me.img, drawInfo_ATaiki, cutInfo_ATaiki, GraphicsUnit.Pixel)
        End If

        For i As Integer = 0 To Me.intDirection - 1

            '何ターン目を表すか
            Dim basePoint As Integer

            ' stand skips every waiting column. For example, with one waiting frame, 8 facings and
            ' 48px cells, stand is 96, so walking frames start at x 96 and facings 4–7 start at 96
            ' + 48×3 = 240.
            If 4 > i Then
                basePoint = stand
            Else
                basePoint = stand + Me.comaWidth * Me.intMaxPattern
            End If

            Dim cutInfo As New Rectangle(basePoint + intPattern * Me.comaWidth, (i Mod 4) * Me.comaHeight, Me.comaWidth, Me.comaHeight)
            Dim drawInfo As New Rectangle(taikiWidth + arrTransTo(i, 0) * Me.comaWidth, arrTransTo(i, 1) * Me.comaHeight, Me.comaWidth, Me.comaHeight)
            preG.DrawImage(Me.img, drawInfo, cutInfo, GraphicsUnit.Pixel)
        Next

        Dim basePoint_A As Integer
        If 4 > Me.currentDirection Then
            basePoint_A = stand
        Else

            basePoint_A = stand + Me.comaWidth * Me.intMaxPattern
        End If

        ' The centre shows the middle walking frame: Floor(3/2) = 1 or Floor(5/2) = 2.
        Dim cutInfo_A = New Rectangle(basePoint_A + Math.Floor(Me.intMaxPattern / 2) * Me.comaWidth, (Me.currentDirection Mod 4) * Me.comaHeight, Me.comaWidth, Me.comaHeight)
        Dim drawInfo_A = New Rectangle(taikiWidth + 1 * Me.comaWidth, 1 * Me.comaHeight, Me.comaWidth, Me.comaHeight)
        preG.DrawImage(Me.img, drawInfo_A, cutInfo_A, GraphicsUnit.Pixel)

        ' preG is released before preBitmap is read as the source for enlargement.
        preG.Dispose()

        '拡大する
        Dim destRect = New Rectangle(0, 0, width_notZoom * Me.sprite.intZoom, height_notZoom * Me.sprite.intZoom)
        Dim srcRect = New Rectangle(0, 0, width_notZoom, height_notZoom)
        g.DrawImage(preBitmap, destRect, srcRect, GraphicsUnit.Pixel)

        '終了処理
        g.Dispose()
        preBitmap.Dispose()

        Me.output = output
    End Sub

    Public Sub nextFrame()
        ' The counts are reread from the shared settings on each call, so a changed setting takes
        ' effect on the next draw.
        If Me.sprite.intPatternMode = 0 Then
            Me.intDirection = 4
        Else
            Me.intDirection = 8
        End If

        If Me.sprite.intAnime = 0 Then
            Me.intMaxPattern = 3
        Else
            Me.intMaxPattern = 5

        End If
        '歩行時のパターン
        If Me.intMaxPattern - 1 = intPattern Or Me.intPattern = 0 Then
            Me.intPatternDiff *= -1
        End If

        intPattern += Me.intPatternDiff

        Dim arrDirection As Integer()
        If 8 = Me.intDirection Then
            ' Together with arrTransTo, this order circles the grid clockwise: bottom,
            ' bottom-left, left, top-left, top, top-right, right, bottom-right. The 4-facing order
            ' is bottom, left, top, right.
            arrDirection = New Integer() {0, 4, 1, 6, 3, 7, 2, 5}
        Else
            arrDirection = New Integer() {0, 1, 3, 2}
        End If

        Me.intTurnCount += 1
        ' Mod keeps the ever-growing turn count inside the order array.
        Me.currentDirection = arrDirection(Me.intTurnCount Mod Me.intDirection)
    End Sub

    Public Overrides Sub setSize(ByVal width As Integer, ByVal height As Integer)
        If Me.sprite.intPatternMode = 0 Then
            Me.intDirection = 4
        Else
            Me.intDirection = 8
        End If

        If Me.sprite.intAnime = 0 Then
            Me.intMaxPattern = 3
        Else
            Me.intMaxPattern = 5
        End If

        intWidth = width
        intHeight = height
        ' The sheet width is shared among the waiting and walking columns of each four-facing
        ' block. For example, a 288px sheet with no waiting frames, 3 patterns and 8 facings gives
        ' 288 / (3 × 2) = 48.
        Me.comaWidth = intWidth / ((Me.intTaiki + Me.intMaxPattern) * (Me.intDirection / 4))

        If Me.intTaiki = 0 Then
            Me.width_notZoom = Me.comaWidth * 3
        Else
            Me.width_notZoom = Me.comaWidth * 6
        End If

        ' The sheet has four facing rows, and the preview is three cells tall.
        Me.comaHeight = intHeight / 4
        Me.height_notZoom = Me.comaHeight * 3
    End Sub

End Class
