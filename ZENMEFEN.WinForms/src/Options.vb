''' <summary>
''' Holds process-wide interface settings in Shared fields, so a value set anywhere is seen by every
''' reader. The fields are Friend, so code in this assembly can write them directly and skip the
''' opacity range check.
''' </summary>
Public Class Options

    Friend Shared pTouchFriendlyInterface As Boolean = False
    Friend Shared pScreenFade As Boolean = True
    Friend Shared pScreenFadeDefaultOpacity As Single = 75 / 100

    Public Shared Property TouchFriendlyInterface As Boolean
        Get
            Return pTouchFriendlyInterface
        End Get
        Set(value As Boolean)
            pTouchFriendlyInterface = value
        End Set
    End Property

    Public Shared Property ScreenFadeDefaultOpacity As Single
        Get
            Return pScreenFadeDefaultOpacity
        End Get
        Set(value As Single)
            ' Accepts 0 to 1 inclusive, so 0 and 1 pass and 1.01 throws. The starting value is
            ' 0.75.
            If value < 0 Or value > 1 Then Throw New ArgumentOutOfRangeException("ScreenFadeDefaultOpacity", "L'opacità va specificata con un valore da 0 a 1")
            pScreenFadeDefaultOpacity = value
        End Set
    End Property

    Public Shared Property ScreenFade As Boolean
        Get
            Return pScreenFade
        End Get
        Set(value As Boolean)
            pScreenFade = value
        End Set
    End Property

End Class
