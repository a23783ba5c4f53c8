''' <summary>
''' A modal dialog that collects sprite settings and builds a Sprite from them. ShowSettings fills
''' the combo boxes from index arguments, shows the form and returns whatever btnOk_Click assigned,
''' which is Nothing if the form closes any other way. Picture index 0 gives a MapSprite with shape
''' choices, and any other index gives a CharaSprite with 4 or 8 facings and waiting options.
''' </summary>
Public Class SpriteForm

    Private selectedSprite As Sprite
    Public Shared Function ShowSettings(ByVal type As Integer, ByVal pattern As Integer, ByVal zoom As Integer, ByVal anime As Integer, ByVal taiki As Integer, ByVal mustTop As Boolean) As Sprite
        Dim spForm As New SpriteForm
        spForm.TopMost = mustTop
        spForm.cmbPicture.SelectedIndex = type
        spForm.cmbZoom.SelectedIndex = zoom
        ' setDirection clears and refills cmbDirection, so the picture must be chosen and the list
        ' rebuilt before the direction index is set.
        spForm.setDirection()
        spForm.cmbDirection.SelectedIndex = pattern
        spForm.cmbPattern.SelectedIndex = anime
        spForm.cmbTaiki.SelectedIndex = taiki
        spForm.ShowDialog()
        spForm.Dispose()
        ' The returned value is the reference stored in the field, read after the form is
        ' disposed.
        Return spForm.selectedSprite
    End Function

    Private Sub setDirection()
        cmbDirection.Items.Clear()
        If cmbPicture.SelectedIndex = 0 Then
            cmbDirection.Items.Add("元画像")
            cmbDirection.Items.Add("四角")
            cmbDirection.Items.Add("十字")
            cmbDirection.Items.Add("リング")
            GroupBox1.Visible = False
            Return
        End If
        cmbDirection.Items.Add("4方向対応")
        cmbDirection.Items.Add("8方向対応")
        GroupBox1.Visible = True
    End Sub

    Private Sub btnOk_Click(sender As Object, e As EventArgs) Handles btnOk.Click
        If cmbPicture.SelectedIndex = 0 Then
            selectedSprite = New MapSprite()
            selectedSprite.sprite.intZoom = cmbDirection.SelectedIndex
        Else
            Dim spr = New CharaSprite()
            If cmbPattern.SelectedIndex = 0 Then
                spr.intMaxPattern = 3
            Else
                spr.intMaxPattern = 5

            End If
            ' Index 0 means no waiting frames and 1 means a single still frame. Higher indexes
            ' give one waiting frame per walking pattern, which matches how CharaSprite.draw reads
            ' intTaiki.
            If cmbTaiki.SelectedIndex < 2 Then
                spr.intTaiki = cmbTaiki.SelectedIndex
            Else
                spr.intTaiki = spr.intMaxPattern
            End If
            ' Index 0 gives 4 facings and index 1 gives 8.
            spr.intDirection = (cmbDirection.SelectedIndex + 1) * 4

            selectedSprite = spr
        End If
        selectedSprite.sprite = New SpriteSetting()
        selectedSprite.sprite.intSpriteType = cmbPicture.SelectedIndex
        selectedSprite.sprite.intZoom = cmbZoom.SelectedIndex + 1
        ' CharaSprite reads intPatternMode and intAnime in setSize and nextFrame, where 0 means 4
        ' facings and 3 patterns.
        selectedSprite.sprite.intPatternMode = cmbDirection.SelectedIndex
        selectedSprite.sprite.intAnime = cmbPattern.SelectedIndex
        Close()
    End Sub

    Private Sub cmbPicture_SelectedIndexChanged(sender As Object, e As EventArgs) Handles cmbPicture.SelectedIndexChanged
        setDirection()
    End Sub

    Private Sub btnCancel_Click(sender As Object, e As EventArgs) Handles btnCancel.Click
        Close()
    End Sub
End Class
