Imports System.Collections.ObjectModel
Imports System.ComponentModel

''' <summary>Collection of Form Data</summary>
Public Class FormDPIDataList
    Inherits KeyedCollection(Of Form, FormDPIDataInfo)

	''' <summary>Gets/creates the form from the collection</summary>
	Public Function GetForm(Frm As Form) As FormDPIDataInfo
		' Reuses the existing record, because adding a second record for the same form would
		' throw.
		If Contains(Frm) = True Then Return Item(Frm)
		Dim FormDataInform As New FormDPIDataInfo(Frm)
		Add(FormDataInform)
		Return FormDataInform
	End Function

	''' <summary>Returns the key of the item in the collection.</summary>
	Protected Overrides Function GetKeyForItem(item As FormDPIDataInfo) As Form
		Return item.Form
	End Function

	Public Sub AddComponent(Component As Component)

	End Sub
End Class
