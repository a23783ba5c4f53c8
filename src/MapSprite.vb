''' <summary>
''' Renders an autotile sheet into the sprite's output bitmap. Each frame on the sheet is a column
''' one chip wide and five chips tall, and frames sit side by side. Pattern mode 0 copies the
''' current frame's column as it is. Modes 1 to 3 lay out a 3x3 arrangement from arrShapes and pick
''' a chip row for each quarter of each tile through getChip. The result is enlarged by intZoom and
''' the control is resized to match it. setSize must run before draw so that chipSize and frameCount
''' are known, and each draw advances one frame.
''' </summary>
Friend Class MapSprite
    Inherits Sprite

    ''' <summary>
    ''' Sheet height \ 5; a 16x40 sheet gives 8.
    ''' </summary>
    Private chipSize As Integer '1チップの幅・高さ
    ''' <summary>
    ''' Sheet width \ chipSize; a 16x40 sheet gives 16 \ 8 = 2.
    ''' </summary>
    Private frameCount As Integer 'アニメーションのフレーム数

    ''' <summary>
    ''' 並べ方ごとの3x3のマス。1がタイルのあるマス（四角、十字、リング）
    ''' </summary>
    Private Shared ReadOnly arrShapes As Integer()(,) =
    {
        New Integer(,) {{1, 1, 1}, {1, 1, 1}, {1, 1, 1}},
        New Integer(,) {{0, 1, 0}, {1, 1, 1}, {0, 1, 0}},
        New Integer(,) {{1, 1, 1}, {1, 0, 1}, {1, 1, 1}}
    }

    Public Overrides Sub draw()
        ' init sets intCurPattern to -1, so the first draw shows frame 0.
        sprite.intCurPattern = (sprite.intCurPattern + 1) Mod frameCount
        ' With 8-pixel chips, frame 1 starts at x = 8.
        Dim frameLeft As Integer = sprite.intCurPattern * chipSize

        Dim preBitmap As Bitmap
        If sprite.intPatternMode = 0 Then
            '元画像: 現在のフレームの列をそのまま
            preBitmap = New Bitmap(chipSize, chipSize * 5)
            Using preG As Graphics = Graphics.FromImage(preBitmap)
                preG.DrawImage(Me.img, New Rectangle(0, 0, chipSize, chipSize * 5), New Rectangle(frameLeft, 0, chipSize, chipSize * 5), GraphicsUnit.Pixel)
            End Using
        Else
            preBitmap = New Bitmap(chipSize * 3, chipSize * 3)
            ' Modes 1, 2 and 3 map to index 0, 1 and 2 (square, cross, ring).
            Dim shape As Integer(,) = arrShapes(sprite.intPatternMode - 1)
            Dim half As Integer = chipSize \ 2
            Using preG As Graphics = Graphics.FromImage(preBitmap)
                For y As Integer = 0 To 2
                    For x As Integer = 0 To 2
                        If shape(y, x) = 0 Then
                            Continue For
                        End If
                        '4分の1ずつ、その側の横・縦・斜めの隣を見てチップを選ぶ
                        For qy As Integer = 0 To 1
                            For qx As Integer = 0 To 1
                                ' qx * 2 - 1 maps 0 to -1 (look left or up) and 1 to +1 (look
                                ' right or down), so each quarter examines the neighbours on its
                                ' own side.
                                Dim chip As Integer = getChip(shape, x, y, qx * 2 - 1, qy * 2 - 1)
                                ' The source is the current frame's column, shifted by the
                                ' quarter's offset inside the chip, in the row getChip picked. For
                                ' 8-pixel chips, frame 0, quarter (1, 1) and chip 4, the source
                                ' rectangle is (4, 36, 4, 4).
                                Dim cutInfo As New Rectangle(frameLeft + qx * half, chip * chipSize + qy * half, half, half)
                                ' The destination is the same quarter of tile (x, y) in the 3x3
                                ' layout.
                                Dim drawInfo As New Rectangle(x * chipSize + qx * half, y * chipSize + qy * half, half, half)
                                preG.DrawImage(Me.img, drawInfo, cutInfo, GraphicsUnit.Pixel)
                            Next
                        Next
                    Next
                Next
            End Using
        End If

        ' Mode 0 with 8-pixel chips at zoom 2 gives 16 x 80; modes 1 to 3 give 24 x 24 at zoom 1.
        Me.Width = preBitmap.Width * sprite.intZoom
        Me.Height = preBitmap.Height * sprite.intZoom

        '拡大する
        Dim output As New Bitmap(Width, Height)
        Using g As Graphics = Graphics.FromImage(output)
            ' Nearest-neighbour scaling keeps each source pixel as a solid block with no blending.
            g.InterpolationMode = Drawing2D.InterpolationMode.NearestNeighbor
            g.DrawImage(preBitmap, New Rectangle(0, 0, Width, Height), New Rectangle(0, 0, preBitmap.Width, preBitmap.Height), GraphicsUnit.Pixel)
        End Using
        preBitmap.Dispose()

        Me.output = output
    End Sub

    ''' <summary>
    ''' (x, y)のタイルの、横の隣(dx)と縦の隣(dy)に向いた4分の1に使うチップの段
    ''' </summary>
    Private Shared Function getChip(shape As Integer(,), x As Integer, y As Integer, dx As Integer, dy As Integer) As Integer
        ' Chip rows: 4 when the side, the vertical neighbour and the diagonal are all tiles; 3
        ' when both sides are tiles but the diagonal is empty; 2 for the side only; 1 for the
        ' vertical only; 0 for neither. Example: the top-left quarter of the cross centre has
        ' tiles at left and above but not at the corner, so it gets 3.
        Dim horizontal As Boolean = isTile(shape, x + dx, y)
        Dim vertical As Boolean = isTile(shape, x, y + dy)
        If horizontal AndAlso vertical Then
            If isTile(shape, x + dx, y + dy) Then
                Return 4
            End If
            Return 3
        End If
        If horizontal Then
            Return 2
        End If
        If vertical Then
            Return 1
        End If
        Return 0
    End Function

    Private Shared Function isTile(shape As Integer(,), x As Integer, y As Integer) As Boolean
        ' Cells outside the 3x3 grid count as empty. AndAlso stops before shape is indexed out of
        ' range.
        Return 0 <= x AndAlso x <= 2 AndAlso 0 <= y AndAlso y <= 2 AndAlso shape(y, x) = 1
    End Function

    ''' <summary>
    ''' 1フレームは1チップ幅、5チップ高さで、フレームが横に並ぶ
    ''' </summary>
    Public Overrides Sub setSize(ByVal width As Integer, ByVal height As Integer)
        intWidth = width
        intHeight = height
        ' The chip is square, so its side comes from the height alone. For example, a 48x32 sheet
        ' gives 32 \ 5 = 6 pixels.
        Me.chipSize = intHeight \ 5
        Me.frameCount = intWidth \ Me.chipSize
    End Sub

End Class
