''' <summary>
''' Inherits AxHost only to reach its protected GetIPictureDispFromPicture helper.
''' </summary>
Public NotInheritable Class IconConverter
	Inherits System.Windows.Forms.AxHost

	Public Sub New()
		MyBase.New("{1EFEE9D0-A252-47af-9278-33209B5636A3}")
	End Sub

	''' <summary>
	''' Default indexer, so converter(image) returns the COM picture wrapper untyped as Object.
	''' </summary>
	Public Default ReadOnly Property GetImage(ByVal image As System.Drawing.Image) As Object
		Get
			Return Windows.Forms.AxHost.GetIPictureDispFromPicture(image)
		End Get
	End Property

	''' <summary>
	''' Shadows the protected shared base helper with a public instance method that casts its result
	''' to stdole.IPictureDisp.
	''' </summary>
	Public Shadows Function GetIPictureDispFromPicture(ByVal image As System.Drawing.Image) As stdole.IPictureDisp
		Return CType(Windows.Forms.AxHost.GetIPictureDispFromPicture(image), stdole.IPictureDisp)
	End Function
End Class
