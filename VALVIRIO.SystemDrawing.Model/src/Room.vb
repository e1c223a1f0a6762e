' Holds one room of a tubing-system drawing: its design temperatures and humidity, size, loads,
' per-room coefficients, check flags and R32 refrigerant information. Rooms are created by their
' owning Rooms collection with a key, copied from another room with Import, and saved to or
' restored from XML with AppendXml and LoadXml. Import and LoadXml both end by recalculating the
' R32 information through RefreshR32Info against the owner collection's TubingSystem. LoadXml
' looks up the Floor by key in that TubingSystem's Floors, so floors must already be loaded. The
' two read-only properties test what equipment in a given TubingSystem points at this room,
' matching on Key.
Imports VALVIRIO.SystemDrawing.Model.GlobalModule

<Serializable()>
Public Class Room
    Inherits SpgDocumentCountKeyObjectItemBase(Of VALVIRIO.SystemDrawing.Model.Rooms, VALVIRIO.SystemDrawing.Model.Room)

#Region "ROTValues"
    ''' <summary>
    ''' Each room owns its own instance of these three coefficients; the constructor, Import and
    ''' LoadXml all create a fresh one rather than sharing another room's.
    ''' </summary>
    <Serializable()>
    Public Class ROTValues
        ''' <summary>
        ''' The defaults here are also restored by Reset and used by LoadXml when an ROT attribute
        ''' is missing, so a change to one default must be made in both the initializer and Reset.
        ''' </summary>
        Public Cooling As Decimal = 0.12D
        Public Sensible As Decimal = 0.09D
        Public Heating As Decimal = 0.11D
        ''' <summary>
        ''' Sets all three coefficients back to the same numbers as the field initializers: 0.12
        ''' cooling, 0.09 sensible, 0.11 heating.
        ''' </summary>
        Public Sub Reset()
            Cooling = 0.12D
            Sensible = 0.09D
            Heating = 0.11D
        End Sub
    End Class
#End Region

#Region "属性定義"
    Private _RoomName As String
    Private _Floor As Floor
    Private _CoolDB As Decimal
    Private _CoolWB As Decimal
    Private _CoolRH As Decimal
    Private _HeatDB As Decimal
    Private _AFACDB As Decimal
    Private _AFACWB As Decimal
    Private _AFARH As Decimal
    Private _AFAHDB As Decimal
    Private _Area As Decimal
    Private _Volume As Decimal
    ''' <summary>
    ''' Import copies RoomDensity, but AppendXml does not write it and LoadXml does not read it, so
    ''' after an XML round trip it holds the constructor's 0.
    ''' </summary>
    Private _RoomDensity As Decimal
    Private _LoadCooling As Decimal
    Private _LoadSensible As Decimal
    Private _LoadHeating As Decimal
    Private _ROTCheck As Boolean
    Private _ExcludeLimitDencity As Boolean
    Private _ExcludeLimitDencityReason As String
    ''' <summary>
    ''' Replaced with a new instance by the constructor, Import and LoadXml; code holding the old
    ''' reference will not see later coefficient changes.
    ''' </summary>
    Private _ROTValue As Room.ROTValues
    Private _DisableAutoSizeLeveling As Boolean
    Private _LoadMargin As Decimal
    Private _HeightLessThan2_2m As Boolean
    Private _LowestCheck As Boolean
    Private _MoveRestricted As Boolean
    ''' <summary>
    ''' Marked NonSerialized, so binary serialization does not carry this calculator; it is also
    ''' absent from the XML. The constructor creates it and RefreshR32Info recalculates it in place.
    ''' </summary>
    <NonSerialized()>
    Private _r32Info As CalcR32RefrigerantInfo
    ''' <summary>
    ''' Persisted in XML as the enum's integer value, not its name.
    ''' </summary>
    Private _R32Safety As R32SafetyMeasurements
    ''' <summary>
    ''' FsSvLengthError and FsSvErrorArea are copied by Import but are not part of the XML format,
    ''' so a loaded room has the constructor's False and 0.
    ''' </summary>
    Private _FsSvLengthError As Boolean
    Private _FsSvErrorArea As Decimal

    Private _Height As Decimal
    Private _Ventilation As Boolean

#End Region

#Region "プロパティー"
    Public Property RoomName() As String
        Get
            Return _RoomName
        End Get
        Set(value As String)
            _RoomName = value
        End Set
    End Property
    Public Property Floor() As Floor
        Get
            Return _Floor
        End Get
        Set(value As Floor)
            _Floor = value
        End Set
    End Property
    Public Property CoolDB() As Decimal
        Get
            Return _CoolDB
        End Get
        Set(value As Decimal)
            _CoolDB = value
        End Set
    End Property
    Public Property CoolWB() As Decimal
        Get
            Return _CoolWB
        End Get
        Set(value As Decimal)
            _CoolWB = value
        End Set
    End Property
    Public Property CoolRH() As Decimal
        Get
            Return _CoolRH
        End Get
        Set(value As Decimal)
            _CoolRH = value
        End Set
    End Property
    Public Property HeatDB() As Decimal
        Get
            Return _HeatDB
        End Get
        Set(value As Decimal)
            _HeatDB = value
        End Set
    End Property
    Public Property AFACDB() As Decimal
        Get
            Return _AFACDB
        End Get
        Set(value As Decimal)
            _AFACDB = value
        End Set
    End Property
    Public Property AFACWB() As Decimal
        Get
            Return _AFACWB
        End Get
        Set(value As Decimal)
            _AFACWB = value
        End Set
    End Property
    Public Property AFARH() As Decimal
        Get
            Return _AFARH
        End Get
        Set(value As Decimal)
            _AFARH = value
        End Set
    End Property
    Public Property AFAHDB() As Decimal
        Get
            Return _AFAHDB
        End Get
        Set(value As Decimal)
            _AFAHDB = value
        End Set
    End Property
    Public Property Area() As Decimal
        Get
            Return _Area
        End Get
        Set(value As Decimal)
            _Area = value
        End Set
    End Property
    Public Property Volume() As Decimal
        Get
            Return _Volume
        End Get
        Set(value As Decimal)
            _Volume = value
        End Set
    End Property
    Public Property RoomDensity() As Decimal
        Get
            Return _RoomDensity
        End Get
        Set(value As Decimal)
            _RoomDensity = value
        End Set
    End Property
    Public Property LoadCooling() As Decimal
        Get
            Return _LoadCooling
        End Get
        Set(value As Decimal)
            _LoadCooling = value
        End Set
    End Property
    Public Property LoadSensible() As Decimal
        Get
            Return _LoadSensible
        End Get
        Set(value As Decimal)
            _LoadSensible = value
        End Set
    End Property
    Public Property LoadHeating() As Decimal
        Get
            Return _LoadHeating
        End Get
        Set(value As Decimal)
            _LoadHeating = value
        End Set
    End Property
    Public Property ROTCheck() As Boolean
        Get
            Return _ROTCheck
        End Get
        Set(value As Boolean)
            _ROTCheck = value
        End Set
    End Property
    Public Property ExcludeLimitDencity() As Boolean
        Get
            Return _ExcludeLimitDencity
        End Get
        Set(value As Boolean)
            _ExcludeLimitDencity = value
        End Set
    End Property
    Public Property ExcludeLimitDencityReason() As String
        Get
            Return _ExcludeLimitDencityReason
        End Get
        Set(value As String)
            _ExcludeLimitDencityReason = value
        End Set
    End Property
    Public Property ROTValue() As Room.ROTValues
        Get
            Return _ROTValue
        End Get
        Set(value As Room.ROTValues)
            _ROTValue = value
        End Set
    End Property
    Public Property DisableAutoSizeLeveling() As Boolean
        Get
            Return _DisableAutoSizeLeveling
        End Get
        Set(value As Boolean)
            _DisableAutoSizeLeveling = value
        End Set
    End Property
    Public Property LoadMargin() As Decimal
        Get
            Return _LoadMargin
        End Get
        Set(value As Decimal)
            _LoadMargin = value
        End Set
    End Property
    Public Property HeightLessThan2_2m() As Boolean
        Get
            Return _HeightLessThan2_2m
        End Get
        Set(value As Boolean)
            _HeightLessThan2_2m = value
        End Set
    End Property
    Public Property LowestCheck() As Boolean
        Get
            Return _LowestCheck
        End Get
        Set(value As Boolean)
            _LowestCheck = value
        End Set
    End Property
    Public Property MoveRestricted() As Boolean
        Get
            Return _MoveRestricted
        End Get
        Set(value As Boolean)
            _MoveRestricted = value
        End Set
    End Property
    Public Property R32Information() As CalcR32RefrigerantInfo
        Get
            Return _r32Info
        End Get
        Set(value As CalcR32RefrigerantInfo)
            _r32Info = value
        End Set
    End Property
    Public Property R32Safety() As R32SafetyMeasurements
        Get
            Return _R32Safety
        End Get
        Set(value As R32SafetyMeasurements)
            _R32Safety = value
        End Set
    End Property
    Public Property FsSvLengthError() As Boolean
        Get
            Return _FsSvLengthError
        End Get
        Set(value As Boolean)
            _FsSvLengthError = value
        End Set
    End Property
    Public Property FsSvErrorArea() As Decimal
        Get
            Return _FsSvErrorArea
        End Get
        Set(value As Decimal)
            _FsSvErrorArea = value
        End Set
    End Property
    ''' <summary>
    ''' Being the Default property, it can be read as room(ts). Returns False when ts is Nothing.
    ''' Otherwise an indoor unit whose Room is this room wins and gives False; failing that, a flow
    ''' selector or shutoff valve in the room, an indoor unit whose PMVRoom is this room, or a leak
    ''' detector IF in the room gives True. Example: a room with one shutoff valve and one indoor
    ''' unit gives False, because the indoor-unit test runs first.
    ''' </summary>
    Default Public ReadOnly Property OnlyFsSvSet(ts As TubingSystem) As Boolean
        Get
            If Not ts Is Nothing Then
                ' Matching is by Key, not by object reference, so equipment pointing at a
                ' different Room object with the same key still counts as being in this room.
                If ts.IndoorUnits.Where(Function(iu) (Not iu.Room Is Nothing AndAlso iu.Room.Key = Me.Key)).Any Then
                    Return False
                End If
                If ts.FlowSelectors.Where(Function(fs) (Not fs.Room Is Nothing AndAlso fs.Room.Key = Me.Key)).Any OrElse
                    ts.ShutoffValves.Where(Function(sv) (Not sv.Room Is Nothing AndAlso sv.Room.Key = Me.Key)).Any Then
                    Return True
                End If
                ' Reached only when no indoor unit has this room as its Room; a unit whose PMVRoom
                ' is this room then counts the same way as a flow selector or shutoff valve.
                If ts.IndoorUnits.Where(Function(iu) (Not iu.PMVRoom Is Nothing AndAlso iu.PMVRoom.Key = Me.Key)).Any Then
                    Return True
                End If
                ' A leak detector IF alone is also enough to return True here.
                If ts.LeakDetectorIFs.Where(Function(ldif) (Not ldif.Room Is Nothing AndAlso ldif.Room.Key = Me.Key)).Any Then
                    Return True
                End If
            End If
            Return False
        End Get

    End Property
    ''' <summary>
    ''' True only when at least one leak detector IF is in this room and nothing else is tied to it:
    ''' no indoor unit by Room or by PMVRoom, no flow selector and no shutoff valve. Example: one
    ''' leak detector IF plus one flow selector gives False; the leak detector IF alone gives True.
    ''' A Nothing ts gives False.
    ''' </summary>
    Public ReadOnly Property OnlyLeakDetectorIFSet(ts As TubingSystem) As Boolean
        Get
            If Not ts Is Nothing Then
                If ts.LeakDetectorIFs.Where(Function(ldif) (Not ldif.Room Is Nothing AndAlso ldif.Room.Key = Me.Key)).Any Then
                    If ts.IndoorUnits.Where(Function(iu) (Not iu.Room Is Nothing AndAlso iu.Room.Key = Me.Key)).Any Then
                        Return False
                    ElseIf ts.FlowSelectors.Where(Function(fs) (Not fs.Room Is Nothing AndAlso fs.Room.Key = Me.Key)).Any Then
                        Return False
                    ElseIf ts.ShutoffValves.Where(Function(sv) (Not sv.Room Is Nothing AndAlso sv.Room.Key = Me.Key)).Any Then
                        Return False
                    ElseIf ts.IndoorUnits.Where(Function(iu) (Not iu.PMVRoom Is Nothing AndAlso iu.PMVRoom.Key = Me.Key)).Any Then
                        Return False
                    Else
                        Return True
                    End If
                End If
            End If
            Return False
        End Get

    End Property
    Public Property Height() As Decimal
        Get
            Return _Height
        End Get
        Set(value As Decimal)
            _Height = value
        End Set
    End Property
    Public Property Ventilation() As Boolean
        Get
            Return _Ventilation
        End Get
        Set(value As Boolean)
            _Ventilation = value
        End Set
    End Property
    <NonSerialized()>
    Private _r32InfoJP As CalcR32Refrigerant_JP
    Public Property R32InformationJP() As CalcR32Refrigerant_JP
        Get
            Return _r32InfoJP
        End Get
        Set(value As CalcR32Refrigerant_JP)
            _r32InfoJP = value
        End Set
    End Property
#End Region

#Region "Initialize"
    ''' <summary>
    ''' Sets every value to an empty or zero default, then creates the ROTValues and both R32
    ''' calculators. The Nothing assignments to the R32 fields earlier in the body are overwritten
    ''' by the last two lines, so a new room always has both calculators. Floor stays Nothing until
    ''' assigned or loaded.
    ''' </summary>
    Public Sub New(ownerCollection As Rooms, key As Integer)
        MyBase.New(ownerCollection, key)
        Me.RoomName = ""
        Me.Floor = Nothing
        Me.CoolDB = 0
        Me.CoolWB = 0
        Me.CoolRH = 0
        Me.HeatDB = 0
        Me.AFACDB = 0
        Me.AFACWB = 0
        Me.AFARH = 0
        AFAHDB = 0
        Me.Area = 0
        Me.Volume = 0
        Me.RoomDensity = 0
        Me.LoadCooling = 0
        Me.LoadSensible = 0
        Me.LoadHeating = 0
        Me.ROTCheck = False
        Me.ExcludeLimitDencity = False
        Me.ExcludeLimitDencityReason = ""
        Me.DisableAutoSizeLeveling = False
        Me.LoadMargin = 0.0D
        Me.HeightLessThan2_2m = False
        Me.LowestCheck = False
        Me.MoveRestricted = False
        Me._r32Info = Nothing
        ' A new room starts with no R32 safety measure selected.
        Me.R32Safety = R32SafetyMeasurements.none
        Me.FsSvLengthError = False
        Me.FsSvErrorArea = 0.0D
        Me.Height = 0.0D
        Me.Ventilation = False
        _r32InfoJP = Nothing
        Me.ROTValue = New Room.ROTValues
        Me._r32Info = New CalcR32RefrigerantInfo
        _r32InfoJP = New CalcR32Refrigerant_JP
    End Sub
    ''' <summary>
    ''' Copies the other room's values field by field after the base import. The R32 calculators are
    ''' not copied; instead this room's own calculators are recalculated against this room's owner
    ''' TubingSystem.
    ''' </summary>
    Public Overrides Sub Import(item As Room)
        MyBase.Import(item)
        With item
            Me.RoomName = .RoomName
            Me.Floor = .Floor
            Me.CoolDB = .CoolDB
            Me.CoolWB = .CoolWB
            Me.CoolRH = .CoolRH
            Me.HeatDB = .HeatDB
            Me.AFACDB = .AFACDB
            Me.AFACWB = .AFACWB
            Me.AFARH = .AFARH
            Me.AFAHDB = .AFAHDB
            Me.Area = .Area
            Me.Volume = .Volume
            Me.RoomDensity = .RoomDensity
            Me.LoadCooling = .LoadCooling
            Me.LoadSensible = .LoadSensible
            Me.LoadHeating = .LoadHeating
            Me.ROTCheck = .ROTCheck
            Me.ExcludeLimitDencity = .ExcludeLimitDencity
            ' The Floor reference above is assigned as-is, so both rooms point at the same Floor
            ' object from the source.
            Me.ExcludeLimitDencityReason = .ExcludeLimitDencityReason
            ' ROTValues is a class, so this room gets its own instance with the coefficients
            ' copied. A change through one room does not show in the other.
            Me.ROTValue = New Room.ROTValues
            Me.ROTValue.Cooling = .ROTValue.Cooling
            Me.ROTValue.Sensible = .ROTValue.Sensible
            Me.ROTValue.Heating = .ROTValue.Heating
            Me.DisableAutoSizeLeveling = .DisableAutoSizeLeveling
            Me.LoadMargin = .LoadMargin
            Me.HeightLessThan2_2m = .HeightLessThan2_2m
            Me.LowestCheck = .LowestCheck
            Me.MoveRestricted = .MoveRestricted
            Me.R32Safety = .R32Safety
            ' Runs after R32Safety is copied but before FsSvLengthError, FsSvErrorArea, Height and
            ' Ventilation, so at this point those four still hold this room's earlier values.
            ' Passing False means no typing information is handed to the calculator.
            RefreshR32Info(Me._ownerCollection.TubingSystem, False)
            Me.FsSvLengthError = .FsSvLengthError
            Me.FsSvErrorArea = .FsSvErrorArea
            Me.Height = .Height
            Me.Ventilation = .Ventilation
        End With
    End Sub
    ''' <summary>いろいろ設定変えたときにR32情報を更新する</summary>
    Public Sub RefreshR32Info(ts As TubingSystem, callRoomTab As Boolean, Optional typingInfo As TypingR32Info = Nothing)
        ' The region is read on each call, so the same room data feeds a different calculator
        ' depending on the build.
        If GetBuildRegionKey() = FirstRegionKeys.Japanese Then
            If callRoomTab Then
                R32InformationJP.Calc_Room(Me, ts, typingInfo)
            Else
                R32InformationJP.Calc_Room(Me, ts, Nothing)
            End If

        Else
            If callRoomTab Then
                R32Information.RefreshInfo(Me, ts, typingInfo)
            Else
                R32Information.RefreshInfo(Me, ts, Nothing)
            End If

        End If
    End Sub
#End Region

#Region "Xml操作"
    ''' <summary>
    ''' Writes each value through XmlTools after the base class's own data. Decimals and booleans
    ''' are written with ToString, and LoadXml reads them back with CDec and CBool. Both use the
    ''' current culture, so files stay readable only if writer and reader format numbers the same
    ''' way.
    ''' </summary>
    Public Overrides Sub AppendXml(parent As System.Xml.XmlElement)
        MyBase.AppendXml(parent)
        With parent
            XmlTools.AppendValue(parent, "RoomName", Me.RoomName)
            ' With no Floor nothing is written, and LoadXml then reads the default 0 and leaves
            ' Floor unassigned.
            If Not Me.Floor Is Nothing Then
                XmlTools.AppendValue(parent, "FloorKey", Me.Floor.Key.ToString())
            End If
            XmlTools.AppendValue(parent, "CoolDB", Me.CoolDB.ToString())
            XmlTools.AppendValue(parent, "CoolWB", Me.CoolWB.ToString())
            XmlTools.AppendValue(parent, "CoolRH", Me.CoolRH.ToString())
            XmlTools.AppendValue(parent, "HeatDB", Me.HeatDB.ToString())
            XmlTools.AppendValue(parent, "AFACDB", Me.AFACDB.ToString())
            XmlTools.AppendValue(parent, "AFACWB", Me.AFACWB.ToString())
            XmlTools.AppendValue(parent, "AFARH", Me.AFARH.ToString())
            XmlTools.AppendValue(parent, "AFAHDB", Me.AFAHDB.ToString())
            XmlTools.AppendValue(parent, "Area", Me.Area.ToString())
            XmlTools.AppendValue(parent, "Volume", Me.Volume.ToString())
            XmlTools.AppendValue(parent, "LoadCooling", Me.LoadCooling.ToString())
            XmlTools.AppendValue(parent, "LoadSensible", Me.LoadSensible.ToString())
            XmlTools.AppendValue(parent, "LoadHeating", Me.LoadHeating.ToString())
            XmlTools.AppendValue(parent, "ROTCheck", Me.ROTCheck.ToString())
            XmlTools.AppendValue(parent, "ExcludeLimitDencity", Me.ExcludeLimitDencity.ToString())
            XmlTools.AppendValue(parent, "ExcludeLimitDencityReason", Me.ExcludeLimitDencityReason)
            ' The three ROT coefficients are flattened into separate attributes instead of a child
            ' element; LoadXml reads them back under the same names.
            XmlTools.AppendValue(parent, "ROTCooling", Me.ROTValue.Cooling.ToString())
            XmlTools.AppendValue(parent, "ROTSensible", Me.ROTValue.Sensible.ToString())
            XmlTools.AppendValue(parent, "ROTHeating", Me.ROTValue.Heating.ToString())
            XmlTools.AppendValue(parent, "DisableAutoSizeLeveling", Me.DisableAutoSizeLeveling.ToString())
            XmlTools.AppendValue(parent, "LoadMargin", Me.LoadMargin.ToString())
            XmlTools.AppendValue(parent, "HeightLessThan2_2m", Me.HeightLessThan2_2m.ToString())
            XmlTools.AppendValue(parent, "LowestCheck", Me.LowestCheck.ToString())
            XmlTools.AppendValue(parent, "MoveRestricted", Me.MoveRestricted.ToString())
            ' Stored as its integer value via Convert.ToInt16; LoadXml parses it back as an
            ' integer.
            XmlTools.AppendValue(parent, "R32Safety", Convert.ToInt16(Me.R32Safety).ToString())
            XmlTools.AppendValue(parent, "Height", Me.Height.ToString())
            XmlTools.AppendValue(parent, "Ventilation", Me.Ventilation.ToString())
        End With
    End Sub
    ''' <summary>
    ''' Each read uses the property's current value as the fallback, so a missing attribute keeps
    ''' what the constructor set. Exceptions are AFACDB, AFACWB and AFAHDB, which fall back to fixed
    ''' defaults, and the ROT coefficients, which fall back to the class defaults. Must run after
    ''' floors are loaded, and the R32 recalculation depends on the owner collection's TubingSystem.
    ''' </summary>
    Public Overrides Sub LoadXml(parent As System.Xml.XmlElement)
        MyBase.LoadXml(parent)
        With parent
            Me.RoomName = XmlTools.GetValue(parent, "RoomName")
            ' A missing FloorKey reads as 0, and any value of 0 or less skips the lookup. If no
            ' floor has the key, Floor keeps its previous value, Nothing for a new room.
            Dim fk As Integer = CInt(XmlTools.GetAttributeValue(parent, "FloorKey", 0))
            If fk > 0 Then
                ' Linear search that stops at the first floor whose Key matches; with duplicate
                ' keys the earlier floor is used.
                For Each fl As Floor In Me._ownerCollection.TubingSystem.Floors
                    If fl.Key = fk Then
                        Me.Floor = fl
                        Exit For
                    End If
                Next
            End If
            Me.CoolDB = CDec(XmlTools.GetAttributeValue(parent, "CoolDB", Me.CoolDB))
            Me.CoolWB = CDec(XmlTools.GetAttributeValue(parent, "CoolWB", Me.CoolWB))
            Me.CoolRH = CDec(XmlTools.GetAttributeValue(parent, "CoolRH", Me.CoolRH))
            Me.HeatDB = CDec(XmlTools.GetAttributeValue(parent, "HeatDB", Me.HeatDB))
            ' Files without these attributes get the fixed default table values for AFACDB, AFACWB
            ' and AFAHDB rather than the constructor's zero.
            If .HasAttribute("AFACDB") Then
                Me.AFACDB = CDec(XmlTools.GetAttributeValue(parent, "AFACDB", Me.AFACDB))
            Else
                Me.AFACDB = FixedDatas.DefaultValues(DefaultValueKeys.通風_全熱交換機_冷房_DB).Value
            End If
            If .HasAttribute("AFACWB") Then
                Me.AFACWB = CDec(XmlTools.GetAttributeValue(parent, "AFACWB", Me.AFACWB))
            Else
                Me.AFACWB = FixedDatas.DefaultValues(DefaultValueKeys.通風_全熱交換機_冷房_WB).Value
            End If
            ' AFARH has no table default; when absent it keeps the current value, 0 for a new
            ' room.
            If .HasAttribute("AFARH") Then
                Me.AFARH = CDec(XmlTools.GetAttributeValue(parent, "AFARH", Me.AFARH))
            End If
            If .HasAttribute("AFAHDB") Then
                Me.AFAHDB = CDec(XmlTools.GetAttributeValue(parent, "AFAHDB", Me.AFAHDB))
            Else
                Me.AFAHDB = FixedDatas.DefaultValues(DefaultValueKeys.通風_全熱交換機_暖房_DB).Value
            End If
            Me.Area = CDec(XmlTools.GetAttributeValue(parent, "Area", Me.Area))
            Me.Volume = CDec(XmlTools.GetAttributeValue(parent, "Volume", Me.Volume))
            Me.LoadCooling = CDec(XmlTools.GetAttributeValue(parent, "LoadCooling", Me.LoadCooling))
            Me.LoadSensible = CDec(XmlTools.GetAttributeValue(parent, "LoadSensible", Me.LoadSensible))
            Me.LoadHeating = CDec(XmlTools.GetAttributeValue(parent, "LoadHeating", Me.LoadHeating))
            Me.ROTCheck = CBool(XmlTools.GetAttributeValue(parent, "ROTCheck", Me.ROTCheck))
            Me.ExcludeLimitDencity = CBool(XmlTools.GetAttributeValue(parent, "ExcludeLimitDencity", Me.ExcludeLimitDencity))
            ' Like RoomName, this is read with GetValue, which takes no fallback, unlike the
            ' numeric and boolean values.
            Me.ExcludeLimitDencityReason = XmlTools.GetValue(parent, "ExcludeLimitDencityReason")
            ' A fresh instance is created before reading, so a missing ROT attribute falls back to
            ' 0.12, 0.09 or 0.11 and not to the room's previous coefficient.
            Me.ROTValue = New Room.ROTValues
            Me.ROTValue.Cooling = CDec(XmlTools.GetAttributeValue(parent, "ROTCooling", Me.ROTValue.Cooling))
            Me.ROTValue.Sensible = CDec(XmlTools.GetAttributeValue(parent, "ROTSensible", Me.ROTValue.Sensible))
            Me.ROTValue.Heating = CDec(XmlTools.GetAttributeValue(parent, "ROTHeating", Me.ROTValue.Heating))
            Me.DisableAutoSizeLeveling = CBool(XmlTools.GetAttributeValue(parent, "DisableAutoSizeLeveling", Me.DisableAutoSizeLeveling))
            Me.LoadMargin = CDec(XmlTools.GetAttributeValue(parent, "LoadMargin", Me.LoadMargin))
            Me.HeightLessThan2_2m = CBool(XmlTools.GetAttributeValue(parent, "HeightLessThan2_2m", Me.HeightLessThan2_2m))
            Me.LowestCheck = CBool(XmlTools.GetAttributeValue(parent, "LowestCheck", Me.LowestCheck))
            Me.MoveRestricted = CBool(XmlTools.GetAttributeValue(parent, "MoveRestricted", Me.MoveRestricted))
            ' When the text is not an integer, R32Safety keeps its current value. Any parsed
            ' integer is cast to the enum as is, without checking that it names a defined member.
            Dim snum As String = XmlTools.GetValue(parent, "R32Safety")
            Dim r32Num As Integer = 0
            If Integer.TryParse(snum, r32Num) Then
                Me.R32Safety = CType(r32Num, R32SafetyMeasurements)
            End If

            ' Recalculated after R32Safety is set but before Height and Ventilation are read, so
            ' at this point those two still hold the values the room had before loading.
            RefreshR32Info(Me._ownerCollection.TubingSystem, False)

            Me.Height = CDec(XmlTools.GetAttributeValue(parent, "Height", Me.Height))
            Me.Ventilation = CBool(XmlTools.GetAttributeValue(parent, "Ventilation", Me.Ventilation))
        End With
    End Sub
#End Region

#Region "ToString"
    ''' <summary>
    ''' Returns RoomName unchanged, which is an empty string for a room that has not been named.
    ''' </summary>
    Public Overrides Function ToString() As String
        Return Me.RoomName
    End Function
#End Region

End Class
