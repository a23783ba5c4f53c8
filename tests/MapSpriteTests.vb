''' <summary>
''' Checks MapSprite's rendering against the Helpers autotile sheet. On that sheet each quarter of
''' each chip has its own colour, so a sampled colour identifies the frame, chip row and quarter
''' that was copied there.
''' </summary>
Public Class MapSpriteTests

    ''' <summary>
    ''' The pattern mode is set before init and reload so that the first draw, which shows frame 0,
    ''' already uses it.
    ''' </summary>
    Private Shared Function Loaded(patternMode As Integer) As MapSprite
        Dim sp As New MapSprite()
        sp.sprite.intPatternMode = patternMode
        sp.init(AutotileFile(), Point.Empty)
        sp.reload()
        Return sp
    End Function

    ''' <summary>
    ''' The colour at the middle of quarter (qx, qy) of cell (x, y), at zoom 1.
    ''' </summary>
    Private Shared Function Piece(sp As Sprite, x As Integer, y As Integer, qx As Integer, qy As Integer) As Integer
        ' With 8-pixel cells and 4-pixel quarters, + 2 samples the middle of the quarter.
        Return sp.output.GetPixel(x * 8 + qx * 4 + 2, y * 8 + qy * 4 + 2).ToArgb()
    End Function

    <Fact>
    Public Sub OriginalShowsEachFrameInTurnAtDoubleSize()
        Dim sp = Loaded(0)
        ' 2倍 in the right-click menu.
        sp.zoom2.PerformClick()
        ' Loaded already showed frame 0, so with two frames the following reloads go 1, 0, 1.
        For Each frame In {1, 0, 1}
            sp.reload()
            ' One 8 x 40 frame column at zoom 2.
            Assert.Equal(New Size(16, 80), sp.output.Size)
            Assert.Equal(sp.output.Size, sp.Size)
            For chip = 0 To 4
                ' At double size a chip is 16 pixels, so (13, chip * 16 + 13) lies inside its
                ' bottom-right quarter.
                Assert.Equal(PieceColor(frame, chip, 1, 1), sp.output.GetPixel(13, chip * 16 + 13).ToArgb())
            Next
        Next
    End Sub

    <Fact>
    Public Sub EachQuarterTakesItsPieceFromItsNeighbours()
        Dim square = Loaded(1)
        ' Three tiles of 8 pixels each way at zoom 1.
        Assert.Equal(New Size(24, 24), square.output.Size)
        ' Top left tile: nothing outside, the right neighbour, the lower one, all three.
        Assert.Equal(PieceColor(0, 0, 0, 0), Piece(square, 0, 0, 0, 0))
        Assert.Equal(PieceColor(0, 2, 1, 0), Piece(square, 0, 0, 1, 0))
        Assert.Equal(PieceColor(0, 1, 0, 1), Piece(square, 0, 0, 0, 1))
        Assert.Equal(PieceColor(0, 4, 1, 1), Piece(square, 0, 0, 1, 1))

        Dim cross = Loaded(2)
        Assert.Equal(PieceColor(0, 3, 0, 0), Piece(cross, 1, 1, 0, 0))
        ' The cross's corner cell has no tile, so it stays transparent.
        Assert.Equal(0, Piece(cross, 0, 0, 1, 1))

        Dim ring = Loaded(3)
        ' In the ring, the top-left tile has tiles to its right and below but the empty centre on
        ' its diagonal, so its bottom-right quarter uses row 3.
        Assert.Equal(PieceColor(0, 3, 1, 1), Piece(ring, 0, 0, 1, 1))
        Assert.Equal(PieceColor(0, 2, 0, 1), Piece(ring, 1, 0, 0, 1))
        ' The ring's centre is empty.
        Assert.Equal(0, Piece(ring, 1, 1, 0, 0))
    End Sub

End Class
