''' <summary>
''' Groups a DirectDXFStream with public flags and counters in one mutable object.
''' </summary>
Public Class DirectDXFAddDatas
	Public DirectDXF As DirectDXFStream = Nothing
	Public AutoCADR13J As Boolean = False
	Public HandleEnable As Boolean = False
	Public HandleNumber As Integer = 0
	Public LtypeIndex As Integer = -1
	Public EntitiesIndex As Integer = -1
	''' <summary>
	''' Only the stream is assigned here; the other fields keep their declared defaults.
	''' </summary>
	Public Sub New(dxfStream As DirectDXFStream)
		DirectDXF = dxfStream
	End Sub
End Class
