' Holds the saved settings for one isometric drawing: the piping system and optional floor it
' shows, the camera (position, target, up vector, field size, projection), which content and
' labels are visible, and the page layout and output options. Each instance belongs to an
' IsometricDataCollection, which supplies the document used to resolve keys on load and the
' fallback caption when no floor is set. AppendXml writes the state as named child values and
' LoadXml reads the same names back. LoadXml resolves the system before the floor, because floors
' are looked up only inside the resolved system. Import copies one instance's settings onto
' another.
Imports System.Xml

''' <summary>
''' Summary description for IsometricData.
''' </summary>
<Serializable()>
Public Class IsometricData
	''' <summary>
	''' Public constant with the value -1, available to callers as a floor key; no member of this
	''' class reads it.
	''' </summary>
	Public Const FloorWholeKey As Integer = -1

	''' <summary>
	''' The system and floor are set by the constructors, Import or LoadXml, and are exposed
	''' read-only; a null floor means the caption falls back to the owner collection's text.
	''' </summary>
	Private _tubingSystem As TubingSystem = Nothing
	Private _floor As Floor = Nothing

	''' <summary>
	''' Default 100 applies only until LoadXml or Import overwrites it.
	''' </summary>
	Private _FloorSpancing As Integer = 100

	''' <summary>
	''' The camera is stored as separate doubles rather than vectors, so each component maps to its
	''' own XML value.
	''' </summary>
	Private _ViewPositionX As Double
	Private _ViewPositionY As Double
	Private _ViewPositionZ As Double
	Private _ViewTargetX As Double
	Private _ViewTargetY As Double
	Private _ViewTargetZ As Double
	Private _ViewUpVectorX As Double
	Private _ViewUpVectorY As Double
	Private _ViewUpVectorZ As Double
	''' <summary>
	''' ResetView sets the two field sizes back to 0 and leaves the camera position, target and up
	''' vector as they were.
	''' </summary>
	Private _ViewFieldWidth As Double
	Private _ViewFieldHeight As Double
	Private _IsPerspective As Boolean = False

	Private _PipingComponentModelsVisible As Boolean = True
	Private _DiametersVisible As Boolean = True
	Private _IndoorOutDoorModelsVisible As Boolean = True
	Private _IsTextTransparent As Boolean = True
	Private _IsAbove As Boolean = True
	''' <summary>
	''' Default 250 applies only until LoadXml or Import overwrites it.
	''' </summary>
	Private _TextLocationHeight As Integer = 250

	''' <summary>
	''' These enum settings are written to XML as their integer values and read back as integers, so
	''' renumbering an enum member changes what saved files load as.
	''' </summary>
	Private _Thema As IsometricDrawingPage.RenderMode = IsometricDrawingPage.RenderMode.FlatShaded
	Private _LegendPosition As IsometricDrawingPage.PositionKeys = IsometricDrawingPage.PositionKeys.TopLeft
	Private _SystemDetailPosition As IsometricDrawingPage.PositionKeys = IsometricDrawingPage.PositionKeys.BottomRight

	Private _IncludeInOutput As Boolean = False
	Private _PaperOrientationKey As IsometricDrawingPage.PaperOrientationKeys = IsometricDrawingPage.PaperOrientationKeys.Portrait
	Private _DiagramLabelsSize As IsometricDrawingPage.TextSizeKeys = IsometricDrawingPage.TextSizeKeys.Normal
	Private _LegendDetailsSize As IsometricDrawingPage.TextSizeKeys = IsometricDrawingPage.TextSizeKeys.Normal
	Private _ModelNumberLegendOptions As IsometricDrawingPage.LegendOptionKeys = IsometricDrawingPage.LegendOptionKeys.LegendTable
	Private _TextOrientationOptions As IsometricDrawingPage.TextOrientationOptionKeys = IsometricDrawingPage.TextOrientationOptionKeys.LabelsFaceCamera
	Private _IncludeBorderAndProjectsSystemDetails As Boolean = True
	''' <summary>
	''' OutputPreview and FileName are copied by Import but are neither written by AppendXml nor
	''' read by LoadXml, so after a load they keep whatever value they had before.
	''' </summary>
	Private _OutputPreview As Boolean = False

	Private _FileName As String = Nothing

	''' <summary>
	''' Owner passed in at construction; LoadXml reads its Document to resolve the system key, and
	''' Text reads its WhileNSysteName when no floor is set.
	''' </summary>
	Private _ownerCollection As IsometricDataCollection = Nothing

	Public ReadOnly Property TubingSystem() As TubingSystem
		Get
			Return _tubingSystem
		End Get
	End Property

	Public ReadOnly Property Floor() As Floor
		Get
			Return _floor
		End Get
	End Property

	Public Property FloorSpancing() As Integer
		Get
			Return _FloorSpancing
		End Get
		Set(ByVal Value As Integer)
			_FloorSpancing = Value
		End Set
	End Property

	Public Property ViewPositionX() As Double
		Get
			Return _ViewPositionX
		End Get
		Set(ByVal Value As Double)
			_ViewPositionX = Value
		End Set
	End Property

	Public Property ViewPositionY() As Double
		Get
			Return _ViewPositionY
		End Get
		Set(ByVal Value As Double)
			_ViewPositionY = Value
		End Set
	End Property

	Public Property ViewPositionZ() As Double
		Get
			Return _ViewPositionZ
		End Get
		Set(ByVal Value As Double)
			_ViewPositionZ = Value
		End Set
	End Property

	Public Property ViewTargetX() As Double
		Get
			Return _ViewTargetX
		End Get
		Set(ByVal Value As Double)
			_ViewTargetX = Value
		End Set
	End Property

	Public Property ViewTargetY() As Double
		Get
			Return _ViewTargetY
		End Get
		Set(ByVal Value As Double)
			_ViewTargetY = Value
		End Set
	End Property

	Public Property ViewTargetZ() As Double
		Get
			Return _ViewTargetZ
		End Get
		Set(ByVal Value As Double)
			_ViewTargetZ = Value
		End Set
	End Property

	Public Property ViewUpVectorX() As Double
		Get
			Return _ViewUpVectorX
		End Get
		Set(ByVal Value As Double)
			_ViewUpVectorX = Value
		End Set
	End Property

	Public Property ViewUpVectorY() As Double
		Get
			Return _ViewUpVectorY
		End Get
		Set(ByVal Value As Double)
			_ViewUpVectorY = Value
		End Set
	End Property

	Public Property ViewUpVectorZ() As Double
		Get
			Return _ViewUpVectorZ
		End Get
		Set(ByVal Value As Double)
			_ViewUpVectorZ = Value
		End Set
	End Property

	Public Property ViewFieldWidth() As Double
		Get
			Return _ViewFieldWidth
		End Get
		Set(ByVal Value As Double)
			_ViewFieldWidth = Value
		End Set
	End Property

	Public Property ViewFieldHeight() As Double
		Get
			Return _ViewFieldHeight
		End Get
		Set(ByVal Value As Double)
			_ViewFieldHeight = Value
		End Set
	End Property

	Public Property IsPerspective() As Boolean
		Get
			Return _IsPerspective
		End Get
		Set(ByVal Value As Boolean)
			_IsPerspective = Value
		End Set
	End Property

	Public Property PipingComponentModelsVisible() As Boolean
		Get
			Return _PipingComponentModelsVisible
		End Get
		Set(ByVal Value As Boolean)
			_PipingComponentModelsVisible = Value
		End Set
	End Property

	Public Property DiametersVisible() As Boolean
		Get
			Return _DiametersVisible
		End Get
		Set(ByVal Value As Boolean)
			_DiametersVisible = Value
		End Set
	End Property

	Public Property IndoorOutDoorModelsVisible() As Boolean
		Get
			Return _IndoorOutDoorModelsVisible
		End Get
		Set(ByVal Value As Boolean)
			_IndoorOutDoorModelsVisible = Value
		End Set
	End Property

	Public Property IsTextTransparent() As Boolean
		Get
			Return _IsTextTransparent
		End Get
		Set(ByVal Value As Boolean)
			_IsTextTransparent = Value
		End Set
	End Property

	Public Property IsAbove() As Boolean
		Get
			Return _IsAbove
		End Get
		Set(ByVal Value As Boolean)
			_IsAbove = Value
		End Set
	End Property

	Public Property TextLocationHeight() As Integer
		Get
			Return _TextLocationHeight
		End Get
		Set(ByVal Value As Integer)
			_TextLocationHeight = Value
		End Set
	End Property

	Public Property Thema() As IsometricDrawingPage.RenderMode
		Get
			Return _Thema
		End Get
		Set(ByVal Value As IsometricDrawingPage.RenderMode)
			_Thema = Value
		End Set
	End Property

	Public Property LegendPosition() As IsometricDrawingPage.PositionKeys
		Get
			Return _LegendPosition
		End Get
		Set(ByVal Value As IsometricDrawingPage.PositionKeys)
			_LegendPosition = Value
		End Set
	End Property

	Public Property SystemDetailPosition() As IsometricDrawingPage.PositionKeys
		Get
			Return _SystemDetailPosition
		End Get
		Set(ByVal Value As IsometricDrawingPage.PositionKeys)
			_SystemDetailPosition = Value
		End Set
	End Property

	Public Property IncludeInOutput() As Boolean
		Get
			Return _IncludeInOutput
		End Get
		Set(ByVal Value As Boolean)
			_IncludeInOutput = Value
		End Set
	End Property

	Public Property PaperOrientationKey() As IsometricDrawingPage.PaperOrientationKeys
		Get
			Return _PaperOrientationKey
		End Get
		Set(ByVal Value As IsometricDrawingPage.PaperOrientationKeys)
			_PaperOrientationKey = Value
		End Set
	End Property

	Public Property DiagramLabelsSize() As IsometricDrawingPage.TextSizeKeys
		Get
			Return _DiagramLabelsSize
		End Get
		Set(ByVal Value As IsometricDrawingPage.TextSizeKeys)
			_DiagramLabelsSize = Value
		End Set
	End Property

	Public Property LegendDetailsSize() As IsometricDrawingPage.TextSizeKeys
		Get
			Return _LegendDetailsSize
		End Get
		Set(ByVal Value As IsometricDrawingPage.TextSizeKeys)
			_LegendDetailsSize = Value
		End Set
	End Property

	Public Property ModelNumberLegendOptions() As IsometricDrawingPage.LegendOptionKeys
		Get
			Return _ModelNumberLegendOptions
		End Get
		Set(ByVal Value As IsometricDrawingPage.LegendOptionKeys)
			_ModelNumberLegendOptions = Value
		End Set
	End Property

	Public Property TextOrientationOptions() As IsometricDrawingPage.TextOrientationOptionKeys
		Get
			Return _TextOrientationOptions
		End Get
		Set(ByVal Value As IsometricDrawingPage.TextOrientationOptionKeys)
			_TextOrientationOptions = Value
		End Set
	End Property

	Public Property IncludeBorderAndProjectsSystemDetails() As Boolean
		Get
			Return _IncludeBorderAndProjectsSystemDetails
		End Get
		Set(ByVal Value As Boolean)
			_IncludeBorderAndProjectsSystemDetails = Value
		End Set
	End Property

	Public Property OutputPreview() As Boolean
		Get
			Return _OutputPreview
		End Get
		Set(ByVal Value As Boolean)
			_OutputPreview = Value
		End Set
	End Property

	Public Property FileName() As String
		Get
			Return _FileName
		End Get
		Set(ByVal Value As String)
			_FileName = Value
		End Set
	End Property

	''' <summary>
	''' Joins the system text and the floor name with a single space; with no system the first part
	''' is empty, and with no floor the owner's WhileNSysteName is used instead. Example: system
	''' text "S1" and floor name "Level 2" give "S1 Level 2"; with no system and no floor the result
	''' is " " followed by WhileNSysteName.
	''' </summary>
	Public ReadOnly Property Text() As String
		Get
			' The fallback branch reads _ownerCollection, so an instance with no floor needs a
			' non-null owner before Text is read.
			Return If(_tubingSystem Is Nothing, "", _tubingSystem.Text) + " " + If(_floor Is Nothing, _ownerCollection.WhileNSysteName, _floor.FloorName)
		End Get
	End Property

	''' <summary>
	''' Creates an instance with no system and no floor, leaving both to be filled by LoadXml or
	''' Import.
	''' </summary>
	Public Sub New(ByVal ownerCollection As IsometricDataCollection)
		' Both shorter constructors chain to the three-argument one, so it is the single place
		' where the owner, system and floor are set.
		MyClass.New(ownerCollection, Nothing, Nothing)
	End Sub

	Public Sub New(ByVal ownerCollection As IsometricDataCollection, ByVal ts As TubingSystem)
		MyClass.New(ownerCollection, ts, Nothing)
	End Sub

	Public Sub New(ByVal ownerCollection As IsometricDataCollection, ByVal ts As TubingSystem, ByVal floor As Floor)
		_ownerCollection = ownerCollection
		_tubingSystem = ts
		_floor = floor
	End Sub

	''' <summary>
	''' Copies every setting from item onto this instance, including the system and floor references
	''' and the non-persisted OutputPreview and FileName. The owner collection is not copied, so
	''' this instance stays in its own collection.
	''' </summary>
	Public Sub Import(ByVal item As IsometricData)
		' The system and floor are assigned from item's fields directly, so both instances then
		' refer to the same objects.
		_tubingSystem = item._tubingSystem
		_floor = item._floor

		' The remaining values go through the property setters, which here only store the value.
		FloorSpancing = item.FloorSpancing

		ViewPositionX = item.ViewPositionX
		ViewPositionY = item.ViewPositionY
		ViewPositionZ = item.ViewPositionZ
		ViewTargetX = item.ViewTargetX
		ViewTargetY = item.ViewTargetY
		ViewTargetZ = item.ViewTargetZ
		ViewUpVectorX = item.ViewUpVectorX
		ViewUpVectorY = item.ViewUpVectorY
		ViewUpVectorZ = item.ViewUpVectorZ
		ViewFieldWidth = item.ViewFieldWidth
		ViewFieldHeight = item.ViewFieldHeight
		IsPerspective = item.IsPerspective

		PipingComponentModelsVisible = item.PipingComponentModelsVisible
		DiametersVisible = item.DiametersVisible
		IndoorOutDoorModelsVisible = item.IndoorOutDoorModelsVisible
		IsTextTransparent = item.IsTextTransparent
		IsAbove = item.IsAbove
		TextLocationHeight = item.TextLocationHeight

		Thema = item.Thema
		LegendPosition = item.LegendPosition
		SystemDetailPosition = item.SystemDetailPosition

		IncludeInOutput = item.IncludeInOutput
		PaperOrientationKey = item.PaperOrientationKey
		DiagramLabelsSize = item.DiagramLabelsSize
		LegendDetailsSize = item.LegendDetailsSize
		ModelNumberLegendOptions = item.ModelNumberLegendOptions
		TextOrientationOptions = item.TextOrientationOptions
		IncludeBorderAndProjectsSystemDetails = item.IncludeBorderAndProjectsSystemDetails
		OutputPreview = item.OutputPreview
		FileName = item.FileName
	End Sub

	''' <summary>
	''' Reads back the values AppendXml writes, using the same element names. The system and floor
	''' are replaced only when their keys resolve. Every other setting from FloorSpancing onward is
	''' assigned unconditionally from whatever ConvertValue returns for its name.
	''' </summary>
	Public Sub LoadXml(ByVal parent As XmlElement)
		Dim key As Integer = ConvertValue.ToInt(XmlTools.GetValue(parent, "SystemKey"))
		' With no document on the owner, the system key is not resolved and any system already
		' held is kept.
		If Not _ownerCollection.Document Is Nothing Then
			' An unknown key is checked with Contains before indexing, so it leaves the current
			' system unchanged rather than indexing a missing key.
			If _ownerCollection.Document.TubingSystems.Contains(key) Then
				_tubingSystem = _ownerCollection.Document.TubingSystems(key)
			End If
		End If

		' The floor is resolved within the system found above, so this step must come after the
		' system lookup; if no system is held, the floor is left as it was.
		Dim floorKey As Integer = ConvertValue.ToInt(XmlTools.GetValue(parent, "FloorKey"))
		If Not _tubingSystem Is Nothing Then
			If _tubingSystem.Floors.Contains(floorKey) Then
				_floor = _tubingSystem.Floors(floorKey)
			End If
		End If

		FloorSpancing = ConvertValue.ToInt(XmlTools.GetValue(parent, "FloorSpancing"))

		ViewPositionX = ConvertValue.ToDouble(XmlTools.GetValue(parent, "ViewPositionX"))
		ViewPositionY = ConvertValue.ToDouble(XmlTools.GetValue(parent, "ViewPositionY"))
		ViewPositionZ = ConvertValue.ToDouble(XmlTools.GetValue(parent, "ViewPositionZ"))
		' The element name is "ViewTargerX", the same name AppendXml writes, so the two methods
		' must keep matching spellings for this value to round-trip.
		ViewTargetX = ConvertValue.ToDouble(XmlTools.GetValue(parent, "ViewTargerX"))
		ViewTargetY = ConvertValue.ToDouble(XmlTools.GetValue(parent, "ViewTargetY"))
		ViewTargetZ = ConvertValue.ToDouble(XmlTools.GetValue(parent, "ViewTargetZ"))
		ViewUpVectorX = ConvertValue.ToDouble(XmlTools.GetValue(parent, "ViewUpVectorX"))
		ViewUpVectorY = ConvertValue.ToDouble(XmlTools.GetValue(parent, "ViewUpVectorY"))
		ViewUpVectorZ = ConvertValue.ToDouble(XmlTools.GetValue(parent, "ViewUpVectorZ"))
		ViewFieldWidth = ConvertValue.ToDouble(XmlTools.GetValue(parent, "ViewFieldWidth"))
		ViewFieldHeight = ConvertValue.ToDouble(XmlTools.GetValue(parent, "ViewFieldHeight"))
		IsPerspective = ConvertValue.ToBool(XmlTools.GetValue(parent, "IsPerspective"))


		PipingComponentModelsVisible = ConvertValue.ToBool(XmlTools.GetValue(parent, "PipingComponentModelsVisible"))
		DiametersVisible = ConvertValue.ToBool(XmlTools.GetValue(parent, "DiametersVisible"))
		IndoorOutDoorModelsVisible = ConvertValue.ToBool(XmlTools.GetValue(parent, "IndoorOutDoorModelsVisible"))
		IsTextTransparent = ConvertValue.ToBool(XmlTools.GetValue(parent, "IsTextTransparent"))
		IsAbove = ConvertValue.ToBool(XmlTools.GetValue(parent, "IsAbove"))
		TextLocationHeight = ConvertValue.ToInt(XmlTools.GetValue(parent, "TextLocationHeight"))

		' The integer is assigned straight to the enum-typed property, the inverse of the
		' CType-to-Integer writes in AppendXml.
		Thema = ConvertValue.ToInt(XmlTools.GetValue(parent, "Thema"))
		LegendPosition = ConvertValue.ToInt(XmlTools.GetValue(parent, "LegendPosition"))
		SystemDetailPosition = ConvertValue.ToInt(XmlTools.GetValue(parent, "SystemDetailPosition"))

		IncludeInOutput = ConvertValue.ToBool(XmlTools.GetValue(parent, "IncludeInOutput"))
		PaperOrientationKey = ConvertValue.ToInt(XmlTools.GetValue(parent, "PaperOrientationKey"))
		DiagramLabelsSize = ConvertValue.ToInt(XmlTools.GetValue(parent, "DiagramLabelsSize"))
		LegendDetailsSize = ConvertValue.ToInt(XmlTools.GetValue(parent, "LegendDetailsSize"))
		ModelNumberLegendOptions = ConvertValue.ToInt(XmlTools.GetValue(parent, "ModelNumberLegendOptions"))
		TextOrientationOptions = ConvertValue.ToInt(XmlTools.GetValue(parent, "TextOrientationOptions"))
		IncludeBorderAndProjectsSystemDetails = ConvertValue.ToBool(XmlTools.GetValue(parent, "IncludeBorderAndProjectsSystemDetails"))
	End Sub

	''' <summary>
	''' Writes each persisted setting as a named value under parent, in the same groups LoadXml
	''' reads. The system key is written unconditionally from _tubingSystem.Key, so a system must be
	''' set before calling this.
	''' </summary>
	Public Sub AppendXml(ByVal parent As XmlElement)
		XmlTools.AppendValue(parent, "SystemKey", _tubingSystem.Key.ToString)
		' FloorKey is written only when a floor is set; on load, a missing FloorKey leaves the
		' floor unresolved unless the converted value happens to match a floor key.
		If Not _floor Is Nothing Then
			XmlTools.AppendValue(parent, "FloorKey", _floor.Key.ToString)
		End If
		XmlTools.AppendValue(parent, "FloorSpancing", FloorSpancing.ToString)

		XmlTools.AppendValue(parent, "ViewPositionX", ViewPositionX.ToString)
		XmlTools.AppendValue(parent, "ViewPositionY", ViewPositionY.ToString)
		XmlTools.AppendValue(parent, "ViewPositionZ", ViewPositionZ.ToString)
		' Written as "ViewTargerX" so that LoadXml, which reads that name, finds it.
		XmlTools.AppendValue(parent, "ViewTargerX", ViewTargetX.ToString)
		XmlTools.AppendValue(parent, "ViewTargetY", ViewTargetY.ToString)
		XmlTools.AppendValue(parent, "ViewTargetZ", ViewTargetZ.ToString)
		XmlTools.AppendValue(parent, "ViewUpVectorX", ViewUpVectorX.ToString)
		XmlTools.AppendValue(parent, "ViewUpVectorY", ViewUpVectorY.ToString)
		XmlTools.AppendValue(parent, "ViewUpVectorZ", ViewUpVectorZ.ToString)
		XmlTools.AppendValue(parent, "ViewFieldWidth", ViewFieldWidth.ToString)
		XmlTools.AppendValue(parent, "ViewFieldHeight", ViewFieldHeight.ToString)
		XmlTools.AppendValue(parent, "IsPerspective", IsPerspective.ToString)

		XmlTools.AppendValue(parent, "PipingComponentModelsVisible", PipingComponentModelsVisible.ToString)
		XmlTools.AppendValue(parent, "DiametersVisible", DiametersVisible.ToString)
		XmlTools.AppendValue(parent, "IndoorOutDoorModelsVisible", IndoorOutDoorModelsVisible.ToString)
		XmlTools.AppendValue(parent, "IsTextTransparent", IsTextTransparent.ToString)
		XmlTools.AppendValue(parent, "IsAbove", IsAbove.ToString)
		XmlTools.AppendValue(parent, "TextLocationHeight", TextLocationHeight.ToString)

		' Enums are cast to Integer before ToString so the stored text is the number, which
		' LoadXml parses with ToInt; writing the enum name instead would not be read back by
		' ToInt.
		XmlTools.AppendValue(parent, "Thema", CType(Thema, Integer).ToString())
		XmlTools.AppendValue(parent, "LegendPosition", CType(LegendPosition, Integer).ToString())
		XmlTools.AppendValue(parent, "SystemDetailPosition", CType(SystemDetailPosition, Integer).ToString())

		XmlTools.AppendValue(parent, "IncludeInOutput", IncludeInOutput.ToString)
		XmlTools.AppendValue(parent, "PaperOrientationKey", CType(PaperOrientationKey, Integer).ToString())
		XmlTools.AppendValue(parent, "DiagramLabelsSize", CType(DiagramLabelsSize, Integer).ToString())
		XmlTools.AppendValue(parent, "LegendDetailsSize", CType(LegendDetailsSize, Integer).ToString())
		XmlTools.AppendValue(parent, "ModelNumberLegendOptions", CType(ModelNumberLegendOptions, Integer).ToString())
		XmlTools.AppendValue(parent, "TextOrientationOptions", CType(TextOrientationOptions, Integer).ToString())

		' Together with the values above, this is the last one written; OutputPreview and FileName
		' are not included.
		XmlTools.AppendValue(parent, "IncludeBorderAndProjectsSystemDetails", IncludeBorderAndProjectsSystemDetails.ToString)
	End Sub

	''' <summary>
	''' Clears only the stored field width and height to 0, keeping the camera placement and every
	''' display and output option.
	''' </summary>
	Public Sub ResetView()
		ViewFieldWidth = 0
		ViewFieldHeight = 0
	End Sub
End Class
