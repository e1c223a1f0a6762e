' Draws the paper-space page for the drawing library. The paper and border are drawn as polygons
' through the given points, and the margins as a dashed rectangle built from short polylines.
' Points 0 to 3 are taken as consecutive rectangle corners.
Imports Teigha.DatabaseServices
Imports Teigha.Geometry
Imports Teigha.GraphicsSystem
Imports Teigha.GraphicsInterface

Public Class LayoutPaper
	Inherits LayoutPaperPE

	Public Sub New()
	End Sub

	Public Overrides Function DrawPaper(ByVal layout As Layout, ByVal worldDraw As WorldDraw, ByVal points As Point3dCollection) As Boolean
		worldDraw.Geometry.Polygon(points)
		Return True
	End Function

	Public Overrides Function DrawBorder(ByVal layout As Layout, ByVal worldDraw As WorldDraw, ByVal points As Point3dCollection) As Boolean
		worldDraw.Geometry.Polygon(points)
		Return True
	End Function

	Public Overrides Function DrawMargins(ByVal layout As Layout, ByVal worldDraw As WorldDraw, ByVal points As Point3dCollection) As Boolean
		' A rectangle with zero-length sides draws no margin but still reports success.
		If points(0) = points(1) OrElse points(1) = points(2) Then
			Return True
		End If

		' Sixteen dashes and fifteen gaps, each one step long, fill the first side exactly: 31
		' steps.
		Dim n As Integer = 15
		Dim i As Integer
		Dim worldGeometry As WorldGeometry = worldDraw.Geometry
		' Each collection starts with two copies of its start point, so index 1 exists before the
		' loop writes it.
		Dim corner1 As New Point3dCollection()
		Dim corner2 As New Point3dCollection()
		Dim [step] As Vector3d = (points(1) - points(0)) / (n * 2 + 1)
		corner1.Add(points(0))
		corner2.Add(points(2))
		corner1.Add(points(0))
		corner2.Add(points(2))
		' One Polyline object is reused; its points are replaced before each dash is drawn.
		Dim line As New Teigha.GraphicsInterface.Polyline(corner1, New Vector3d(), New IntPtr(0))
		For i = 0 To n
			' Draws a dash forward from corner 0 and a matching dash backward from corner 2 along
			' the opposite side, then skips a gap.
			corner1(1) = corner1(0) + [step]
			line.Points = corner1
			worldGeometry.Polyline(line)
			corner1(0) = corner1(1) + [step]
			corner2(1) = corner2(0) - [step]
			line.Points = corner2
			worldGeometry.Polyline(line)
			corner2(0) = corner2(1) - [step]
		Next
		' Chooses the dash count for the other sides so their dashes stay close in length to the
		' first ones. Example: with side 0-1 of length 31, step 1, and side 1-2 of length 21, n =
		' 20 \ 2 = 10, which gives 11 dashes of length 1.
		n = CInt((points(2) - points(1)).Length / [step].Length - 1) \ 2
		[step] = (points(2) - points(1)) / (n * 2 + 1)
		corner1(0) = points(1)
		corner2(0) = points(3)
		For i = 0 To n
			corner1(1) = corner1(0) + [step]
			line.Points = corner1
			worldGeometry.Polyline(line)
			corner1(0) = corner1(1) + [step]
			corner2(1) = corner2(0) - [step]
			line.Points = corner2
			worldGeometry.Polyline(line)
			corner2(0) = corner2(1) - [step]
		Next
		Return True
	End Function
End Class
