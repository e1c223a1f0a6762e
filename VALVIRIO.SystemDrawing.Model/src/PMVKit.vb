''' <summary>
''' Ties together a master entry, an image shape on the owning system's page and the key of an
''' owning indoor unit for one PmvKit. LoadXml and AppendXml save and restore the master key, the
''' shape and the owner key, and Import copies them from another kit. Import and LoadXml both tag
''' the shape with the kit, so page shapes lead back to it. Every page and indoor-unit lookup goes
''' through the owning collection's TubingSystem, so that system and its page must exist before
''' these calls.
''' </summary>
<Serializable()> _
Public Class PmvKit
	Inherits SpgDocumentCountKeyObjectItemBase(Of PmvKits, PmvKit)
	Private _master As FixedPMVKit = Nothing
	' シェイプ(PMVキット画像)
	Private _shape As Belnedex.DrawingObjects.SdoImageShape = Nothing
	' 所有室内機番号
	Private _ownerIndoorUnitKey As Integer = 0
	' PMVキット画像の右下に表示する部屋名テキストシェイプ
	Private _roomNameShape As Belnedex.DrawingObjects.SdoTextShape = Nothing

	Public Sub New(ByVal ownerCollection As PmvKits, ByVal key As Integer)
		MyBase.New(ownerCollection, key)
	End Sub

	Public Overloads Sub Import(ByVal item As PmvKit)
		MyBase.Import(item)

		Me._master = item.Master
		Me._ownerIndoorUnitKey = item._ownerIndoorUnitKey
		' An existing shape is reused; otherwise one is added to the page at the source's pin,
		' image and layer, so item.Shape must not be Nothing.
		If Me._shape Is Nothing Then Me._shape = Me._ownerCollection.TubingSystem.SdoPage.Shapes.AddImage(item.Shape.Pin, item.Shape.Image, item.Shape.LayerKey)
		Me._shape.Import(item.Shape)
		Me._shape.Refresh()
		Me._shape.Tag = Me
	End Sub

	''' <summary>
	''' By module取得専用
	''' </summary>
	''' <value></value>
	''' <returns></returns>
	Public ReadOnly Property MasterDivision As FixedPMVKitDivision
		Get
			Return Me._master.Division
		End Get
	End Property

	Public Property Master As FixedPMVKit
		Get
			Return Me._master
		End Get
		Set(ByVal value As FixedPMVKit)
			Me._master = value
		End Set
	End Property

	Public Property Shape As Belnedex.DrawingObjects.SdoImageShape
		Get
			Return Me._shape
		End Get
		Set(ByVal value As Belnedex.DrawingObjects.SdoImageShape)
			Me._shape = value
		End Set
	End Property

	Public Property RoomNameShape As Belnedex.DrawingObjects.SdoTextShape
		Get
			Return Me._roomNameShape
		End Get
		Set(ByVal value As Belnedex.DrawingObjects.SdoTextShape)
			Me._roomNameShape = value
		End Set
	End Property

	Public Property OwnerIndoorUnit As IndoorUnit
		Get
			Dim iu As IndoorUnit = Nothing

			' Returns Nothing when the stored key matches no indoor unit in the system.
			If Me._ownerCollection.TubingSystem.IndoorUnits.Contains(Me._ownerIndoorUnitKey) Then _
				iu = Me._ownerCollection.TubingSystem.IndoorUnits(Me._ownerIndoorUnitKey)

			Return iu
		End Get
		Set(value As IndoorUnit)
			If value IsNot Nothing Then
				Me._ownerIndoorUnitKey = value.Key
			Else
				Me._ownerIndoorUnitKey = -1
			End If
		End Set
	End Property

	Public ReadOnly Property ModelName As String
		Get
			Return ""
		End Get
	End Property

	Public ReadOnly Property FloorKey As Integer
		Get
			If Me._shape Is Nothing Then
				Return 0
			End If

			' Uses integer division of the layer key: a layer key of 3005 gives floor 3, and a kit
			' with no shape gives 0.
			Return Me._shape.LayerKey \ 1000
		End Get
	End Property

	Public Property UnitNo As Boolean ' not set by this program's data

	Public Overrides Sub LoadXml(ByVal parent As System.Xml.XmlElement)
		MyBase.LoadXml(parent)

		' Master
		Dim value As String = XmlTools.GetValue(parent, "MasterKey")
		Dim key As Integer = 0
		' An empty or non-numeric MasterKey leaves the current master unchanged.
		If Not String.IsNullOrEmpty(value) AndAlso Integer.TryParse(value, key) Then Me._master = FixedDatas.PMVKits(key)

		' Owner Indoor Unit
		Dim ownerIUKey As String = XmlTools.GetValue(parent, "OwnerIUKey")
		If ownerIUKey.Length > 0 Then
			Dim iuKey As Integer = CInt(ownerIUKey)
			' An owner key is taken only if that indoor unit exists, and that unit then gets
			' PMVConnect set to True; otherwise the previous key stays.
			If Me._ownerCollection.TubingSystem.IndoorUnits.Contains(iuKey) Then
				Me._ownerIndoorUnitKey = iuKey
				Me._ownerCollection.TubingSystem.IndoorUnits(iuKey).PMVConnect = True
			End If
		Else
			Me._ownerIndoorUnitKey = 0
		End If
		
		' シェイプ(PMVキット画像)
		Me._shape = Nothing
		' The shape is rebuilt from XML and then given a fixed image and a 7 by 7 size whatever
		' was saved; a missing element leaves the kit with no shape.
		If parent.Item("Shape") IsNot Nothing Then
			Me._shape = CType(Me._ownerCollection.TubingSystem.SdoPage.Shapes.Add(parent.Item("Shape"), Nothing), Belnedex.DrawingObjects.SdoImageShape)

			Me._shape.Image = Me._ownerCollection.Document.ImageManager.GetImage("pmv_onsystem")
			Me._shape.Width = 7.0
			Me._shape.Height = 7.0

			Me._shape.Tag = Me
		End If
	End Sub

	Public Overrides Sub AppendXml(ByVal parent As System.Xml.XmlElement)
		MyBase.AppendXml(parent)

		' Master
		If Me._master IsNot Nothing Then _
			XmlTools.AppendValue(parent, "MasterKey", Me._master.Key.ToString)
		' シェイプ(PMVキット画像)
		If Me._shape IsNot Nothing Then
			Dim shapeIo As Xml.XmlElement = XmlTools.AppendElement(parent, "Shape")
			Me._shape.AppendXml(shapeIo)
		End If
		' 所有室内機番号
		XmlTools.AppendValue(parent, "OwnerIUKey", Me._ownerIndoorUnitKey.ToString)
	End Sub
End Class
