''' <summary>
''' Serializable record of one sprite's layout, animation, position and timing, exchanged with
''' Sprite through getSettings and setSettings.
''' </summary>
<Serializable>
Public Class SpriteSetting
    Public Property intSpriteType As Integer
    ''' <summary>
    ''' Sprite.init overrides this default with -1.
    ''' </summary>
    Public Property intCurPattern As Integer = 0
    Public Property intColumn As Integer = 2
    Public Property intSprW As Integer = 3
    Public Property intSprH As Integer = 4
    Public Property intPatternMode As Integer = 1
    Public Property intAnime As Integer = 0
    Public Property intZoom As Integer = 1

    Public Property intCurRow As Integer = 0
    Public Property intCurCol As Integer = 0

    Public Property strSavePath As String
    Public Property intLeft As Integer = 0
    Public Property intTop As Integer = 0
    ''' <summary>
    ''' The default of 256 ms equals the Normal speed choice in Sprite.
    ''' </summary>
    Public Property intInterval As Integer = 256
    Public Property intOpacity As Integer = 255
End Class
