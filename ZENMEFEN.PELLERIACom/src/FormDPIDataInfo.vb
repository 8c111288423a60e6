' Collects one form's component entries, keyed by each entry's Component. Each Add overload works
' as an upsert: when the component is already present, its entry is updated in place. Otherwise a
' new entry is created with this collection as its Parent, so each component appears at most once.
' GetFullSizeImage returns Nothing for components that were never added.
Imports System.Collections.ObjectModel
Imports System.ComponentModel

''' <summary>Wrapper class for FormDPIDataInfo</summary>
Public Class FormDPIDataInfo
    Inherits KeyedCollection(Of Component, ComponentDPIDataInfo)

    Public ReadOnly Form As Form

    Public Sub New(Frm As Form)
        Form = Frm
    End Sub
    ''' <summary>Returns the key of the item in the collection.</summary>
    Protected Overrides Function GetKeyForItem(item As ComponentDPIDataInfo) As Component
        ' The key comes from the item's read-only Component, so an entry's key cannot change after
        ' insertion.
        Return item.Component
    End Function
    Public Function GetFullSizeImage(Component As Component) As Image
        ' Nothing is returned both for an absent component and for an entry added by the font-only
        ' overload, which leaves the image unset.
        If Contains(Component) = True Then
            Return Me.Item(Component).FullSizeImage
        Else : Return Nothing
        End If
    End Function
    ''' <summary>
    ''' When updating an existing entry, this overload keeps its earlier FontSize; only the image
    ''' and size are replaced.
    ''' </summary>
    Public Overloads Sub Add(Component As Component, FullSizeImage As Image, OriginalSize As Size)
        If Contains(Component) = True Then
            With Item(Component)
                .FullSizeImage = FullSizeImage
                .OriginalSize = OriginalSize
            End With
        Else : MyBase.Add(New ComponentDPIDataInfo(Me, Component, FullSizeImage, OriginalSize))
        End If
    End Sub
    Public Overloads Sub Add(Component As Component, FullSizeImage As Image, OriginalSize As Size, FontSize As Single)
        If Contains(Component) = True Then
            With Item(Component)
                .FullSizeImage = FullSizeImage
                .OriginalSize = OriginalSize
                .FontSize = FontSize
            End With
        Else : MyBase.Add(New ComponentDPIDataInfo(Me, Component, FullSizeImage, OriginalSize, FontSize))
        End If
    End Sub
    Public Overloads Sub Add(Component As Component, FontSize As Single)
        ' For an existing entry only the font size changes and the stored image and size stay as
        ' they were; a new entry gets no image.
        If Contains(Component) = True Then Item(Component).FontSize = FontSize _
        Else : MyBase.Add(New ComponentDPIDataInfo(Me, Component, FontSize))
    End Sub
End Class
