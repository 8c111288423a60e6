' Supplies the images that stand for ZENMEFEN.EventsLog.EventType values in Windows Forms, either
' one at a time from the project resources or as a complete ImageList. GetEventIcon maps an event
' type and one of two sizes to a resource image. GetEventsLogImageList calls it once for every
' type so that the list keys match the type names. All members are shared and the constructor is
' private, so code outside the class cannot create an instance.
Imports System.Drawing
Imports System.Windows.Forms

Public Class EventsLog
    Private Sub New()
    End Sub

    ''' <summary>
    ''' Builds a new ImageList on each call. It uses 32-bit color depth with alpha and square images
    ''' of the requested edge length. Each event type gets one image, keyed by the type's name, so a
    ''' list or tree view can pick an icon with the EventType's ToString. A size other than 16 or 48
    ''' makes GetEventIcon throw while the list is being filled.
    ''' </summary>
    Public Shared Function GetEventsLogImageList(ByVal IconSize As EventIconSize) As ImageList
        Dim iml As New ImageList
        iml.ColorDepth = ColorDepth.Depth32Bit
        iml.ImageSize = New Size(IconSize, IconSize)
        Dim a As ZENMEFEN.EventsLog.EventType
        ' Enum.GetValues returns the values sorted by their numeric value, so image indices follow
        ' that order. The name keys do not depend on that order.
        For Each a In [Enum].GetValues(GetType(ZENMEFEN.EventsLog.EventType))
            iml.Images.Add(a.ToString, GetEventIcon(a, IconSize))
        Next
        Return iml
    End Function
    ''' <summary>
    ''' Each value is the image's edge length in pixels, so the enum converts directly into the Size
    ''' set on the ImageList.
    ''' </summary>
    Public Enum EventIconSize As Integer
        Size16 = 16
        Size48 = 48
    End Enum
    ''' <summary>
    ''' Returns the resource image for the given type at the given size. Custom shares the Edit
    ''' image with any type that has no case of its own, so every EventType value gets an image.
    ''' Only the size is validated.
    ''' </summary>
    Public Shared Function GetEventIcon(ByVal EventType As ZENMEFEN.EventsLog.EventType, ByVal IconSize As EventIconSize) As Image
        Select Case IconSize
            Case EventIconSize.Size16
                Select Case EventType
                    Case ZENMEFEN.EventsLog.EventType.Critical : Return My.Resources.Critical16
                    Case ZENMEFEN.EventsLog.EventType.Custom : Return My.Resources.Edit16
                    Case ZENMEFEN.EventsLog.EventType.Debug : Return My.Resources.Gears16
                    Case ZENMEFEN.EventsLog.EventType.Information : Return My.Resources.Info16
                    Case ZENMEFEN.EventsLog.EventType.Start : Return My.Resources.GreenLed16
                    Case ZENMEFEN.EventsLog.EventType.Stop : Return My.Resources.RedLed16
                    Case ZENMEFEN.EventsLog.EventType.Warning : Return My.Resources.Exclamation16
                    Case ZENMEFEN.EventsLog.EventType.AllOk : Return My.Resources.Spunta16
                    Case ZENMEFEN.EventsLog.EventType.Add : Return My.Resources.Add16
                    Case ZENMEFEN.EventsLog.EventType.Remove : Return My.Resources.Remove16
                    Case ZENMEFEN.EventsLog.EventType.Cancel : Return My.Resources.Cancel16
                    Case ZENMEFEN.EventsLog.EventType.Lock : Return My.Resources.Lock16
                    Case ZENMEFEN.EventsLog.EventType.Hint : Return My.Resources.LightBulb16
                    Case ZENMEFEN.EventsLog.EventType.Print : Return My.Resources.Print16
                    Case ZENMEFEN.EventsLog.EventType.Refresh : Return My.Resources.Refresh16
                    Case ZENMEFEN.EventsLog.EventType.Save : Return My.Resources.Save16
                    Case ZENMEFEN.EventsLog.EventType.Shutdown : Return My.Resources.Shutdown16
                    Case ZENMEFEN.EventsLog.EventType.Synchronization : Return My.Resources.Sync16
                    Case ZENMEFEN.EventsLog.EventType.Terminal : Return My.Resources.Term16
                    Case Else : Return My.Resources.Edit16
                End Select
            Case EventIconSize.Size48
                Select Case EventType
                    Case ZENMEFEN.EventsLog.EventType.Critical : Return My.Resources.Critical48
                    Case ZENMEFEN.EventsLog.EventType.Custom : Return My.Resources.Edit48
                    Case ZENMEFEN.EventsLog.EventType.Debug : Return My.Resources.Gears48
                    Case ZENMEFEN.EventsLog.EventType.Information : Return My.Resources.Info48
                    Case ZENMEFEN.EventsLog.EventType.Start : Return My.Resources.GreenLed48
                    Case ZENMEFEN.EventsLog.EventType.Stop : Return My.Resources.RedLed48
                    Case ZENMEFEN.EventsLog.EventType.Warning : Return My.Resources.Exclamation48
                    Case ZENMEFEN.EventsLog.EventType.AllOk : Return My.Resources.Spunta48
                    Case ZENMEFEN.EventsLog.EventType.Add : Return My.Resources.Add48
                    Case ZENMEFEN.EventsLog.EventType.Remove : Return My.Resources.Remove48
                    Case ZENMEFEN.EventsLog.EventType.Cancel : Return My.Resources.Cancel48
                    Case ZENMEFEN.EventsLog.EventType.Lock : Return My.Resources.Lock48
                    Case ZENMEFEN.EventsLog.EventType.Hint : Return My.Resources.LightBulb48
                    Case ZENMEFEN.EventsLog.EventType.Print : Return My.Resources.Print48
                    Case ZENMEFEN.EventsLog.EventType.Refresh : Return My.Resources.Refresh48
                    Case ZENMEFEN.EventsLog.EventType.Save : Return My.Resources.Save48
                    Case ZENMEFEN.EventsLog.EventType.Shutdown : Return My.Resources.Shutdown48
                    Case ZENMEFEN.EventsLog.EventType.Synchronization : Return My.Resources.Sync48
                    Case ZENMEFEN.EventsLog.EventType.Terminal : Return My.Resources.Term48
                    Case Else : Return My.Resources.Edit48
                End Select
            Case Else
                ' Reached when IconSize holds an integer cast to the enum that is neither 16 nor
                ' 48; there is no fallback size.
                Throw New ArgumentOutOfRangeException("IconSize", "IconSize può valere 16 o 48")
        End Select
    End Function
End Class
