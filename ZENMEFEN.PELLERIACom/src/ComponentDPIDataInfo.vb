' Holds what is recorded for one component of a form: the component, its full-size image, its
' original size and its font size. It also keeps a link back to the owning FormDPIDataInfo, and
' the form is reached through that link. Each of the three constructors fills a different subset,
' and any field not passed keeps its default.
Imports System.ComponentModel

''' <summary>Wrapper class for ComponentDPIDataInfo</summary>
Public Class ComponentDPIDataInfo

	Public Parent As FormDPIDataInfo
	Public ReadOnly Property Form As Form
		Get
			' The form is not stored here; it is read through Parent on each access, so it always
			' matches the owning collection's form.
			Return Parent.Form
		End Get
	End Property
	''' <summary>
	''' This is fixed after construction because FormDPIDataInfo uses it as the key for the entry.
	''' </summary>
	Public ReadOnly Component As Component
	Public FullSizeImage As Image
	Public OriginalSize As Size
	Public FontSize As Single

	Public Sub New(Parent As FormDPIDataInfo, Component As Component, FullSizeImage As Image, OriginalSize As Size)
		Me.Parent = Parent
		Me.Component = Component
		Me.FullSizeImage = FullSizeImage
		Me.OriginalSize = OriginalSize
	End Sub
	Public Sub New(Parent As FormDPIDataInfo, Component As Component, FullSizeImage As Image, OriginalSize As Size, FontSize As Single)
		Me.Parent = Parent
		Me.Component = Component
		Me.FullSizeImage = FullSizeImage
		Me.OriginalSize = OriginalSize
		Me.FontSize = FontSize
	End Sub
	''' <summary>
	''' This font-only constructor leaves FullSizeImage as Nothing and OriginalSize as an empty
	''' Size.
	''' </summary>
	Public Sub New(Parent As FormDPIDataInfo, Component As Component, FontSize As Single)
		Me.Parent = Parent
		Me.Component = Component
		Me.FontSize = FontSize
	End Sub

	Public Overrides Function ToString() As String
		' "NULL" is substituted when Parent, its form or the image is Nothing.
		Return String.Format("Form: {0}, FullSizeImage: {1}, OriginalSize: {2}, FontSize: {3}", _
												 If(Parent IsNot Nothing AndAlso Parent.Form IsNot Nothing, Parent.Form.Name, "NULL"), _
												 If(FullSizeImage IsNot Nothing, FullSizeImage.Size.ToString(), "NULL"), _
												 OriginalSize.ToString(), FontSize)
	End Function
End Class
