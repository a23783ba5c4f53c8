Public Class Setting

    ''' <summary>
    ''' Shows the values of setting modally; OK writes the choices into that same object, and
    ''' キャンセル leaves it as it was. Either way the object given is returned.
    ''' </summary>
    Public Shared Function ShowSettings(setting As SpriteSetting) As SpriteSetting
        Dim settingForm As New Setting
        ' The pattern items for the image type are the ones SpriteForm lists for it.
        Using spForm As New SpriteForm
            spForm.cmbPicture.SelectedIndex = setting.intSpriteType
            For Each item As Object In spForm.cmbDirection.Items
                settingForm.cmbDirection.Items.Add(item)
            Next
        End Using
        settingForm.cmbDirection.SelectedIndex = setting.intPatternMode
        ' The animation choice applies to character chips only.
        settingForm.GroupBox1.Visible = setting.intSpriteType = 1
        settingForm.cmbPattern.SelectedIndex = setting.intAnime
        settingForm.cmbZoom.SelectedIndex = setting.intZoom - 1
        settingForm.numInterval.Value = setting.intInterval

        If settingForm.ShowDialog() = DialogResult.OK Then
            setting.intPatternMode = settingForm.cmbDirection.SelectedIndex
            setting.intAnime = settingForm.cmbPattern.SelectedIndex
            setting.intZoom = settingForm.cmbZoom.SelectedIndex + 1
            setting.intInterval = settingForm.numInterval.Value
        End If
        settingForm.Dispose()
        Return setting
    End Function

End Class
