''' <summary>
''' Query a Keyboard Layout Template XML file
''' </summary>
Public Class KeyboardTemplateInfo

    ''' <summary>
    ''' The field cannot be reassigned, but rows can still be added to or removed from the
    ''' collection.
    ''' </summary>
    Public ReadOnly Rows As New KeyRowsCollection

    ''' <summary>Sets or returns the main foreground color</summary>
    Public Property ForeMainColor As Color

    ''' <summary>Sets or returns the secondary foreground color</summary>
    Public Property ForeSecondaryColor As Color

    ''' <summary>Sets or returns the background color of the window</summary>
    Public Property BackColor As Color

    ''' <summary>Sets or returns the background color of the individual keys</summary>
    Public Property KeyBackColor As Color

    Public Property Spacing As Single

End Class
