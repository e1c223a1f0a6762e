' Holds one pressure-loss record read from an XML row: the system-division keys it applies to, a
' position kind, a CheckHP threshold, and twelve coefficients, one for each liquid pipe size from
' 6.4 to 50.8. Each instance is created with its owning FixedPressureLosts collection and key,
' then filled by ReadFieldXML; the properties only read what that call sets.
' FixedPressureLosts.GetLostValue filters these records by system division and position, and picks
' one by CheckHP. It then multiplies the Diam coefficient that matches the tube's liquid size by
' the tube length.
Imports System.Collections.Generic
''' <summary>
''' [SeerScopData].PressureLost用FixedData管理クラス。
''' </summary>
<Serializable()> _
Public Class FixedPressureLost
    Inherits DataFixedKeyObjectItemBase(Of FixedPressureLosts, Integer, FixedPressureLost)
#Region "フィールド"
    ''' <summary>
    ''' This stays Nothing until ReadFieldXML runs. GetLostValue calls Contains on it for every
    ''' item, so each item in the collection must have been read first.
    ''' </summary>
    Protected _systemDivisonKeys As List(Of Integer) = Nothing
    Protected _position As CalcPressureLostPos = CalcPressureLostPos.None
    ''' <summary>CheckHP</summary>
    Protected _checkHP As Decimal = 0.0
    ''' <summary>Diam64</summary>
    Protected _diam64 As Decimal = 0.0
    ''' <summary>Diam95</summary>
    Protected _diam95 As Decimal = 0.0
    ''' <summary>Diam127</summary>
    Protected _diam127 As Decimal = 0.0
    ''' <summary>Diam159</summary>
    Protected _diam159 As Decimal = 0.0
    ''' <summary>Diam191</summary>
    Protected _diam191 As Decimal = 0.0
    ''' <summary>Diam222</summary>
    Protected _diam222 As Decimal = 0.0
    ''' <summary>Diam254</summary>
    Protected _diam254 As Decimal = 0.0
    ''' <summary>Diam286</summary>
    Protected _diam286 As Decimal = 0.0
    ''' <summary>Diam318</summary>
    Protected _diam318 As Decimal = 0.0
    ''' <summary>Diam381</summary>
    Protected _diam381 As Decimal = 0.0
    ''' <summary>Diam445</summary>
    Protected _diam445 As Decimal = 0.0
    ''' <summary>Diam508</summary>
    Protected _diam508 As Decimal = 0.0
#End Region

#Region "プロパティ"
    ''' <summary>
    ''' Returns the list held by this record, not a copy, so changing it changes which system
    ''' divisions the record matches.
    ''' </summary>
    Public ReadOnly Property SystemDivisonKeys() As List(Of Integer)
        Get
            Return _systemDivisonKeys
        End Get
    End Property
    Public ReadOnly Property Position() As CalcPressureLostPos
        Get
            Return _position
        End Get
    End Property
    ''' <summary>CheckHP</summary>
    Public ReadOnly Property CheckHP() As Decimal
        Get
            CheckHP = _checkHP
        End Get
    End Property
    ''' <summary>Diam64</summary>
    Public ReadOnly Property Diam64() As Decimal
        Get
            Diam64 = _diam64
        End Get
    End Property
    ''' <summary>Diam95</summary>
    Public ReadOnly Property Diam95() As Decimal
        Get
            Diam95 = _diam95
        End Get
    End Property
    ''' <summary>Diam127</summary>
    Public ReadOnly Property Diam127() As Decimal
        Get
            Diam127 = _diam127
        End Get
    End Property
    ''' <summary>Diam159</summary>
    Public ReadOnly Property Diam159() As Decimal
        Get
            Diam159 = _diam159
        End Get
    End Property
    ''' <summary>Diam191</summary>
    Public ReadOnly Property Diam191() As Decimal
        Get
            Diam191 = _diam191
        End Get
    End Property
    ''' <summary>Diam222</summary>
    Public ReadOnly Property Diam222() As Decimal
        Get
            Diam222 = _diam222
        End Get
    End Property
    ''' <summary>Diam254</summary>
    Public ReadOnly Property Diam254() As Decimal
        Get
            Diam254 = _diam254
        End Get
    End Property
    ''' <summary>Diam286</summary>
    Public ReadOnly Property Diam286() As Decimal
        Get
            Diam286 = _diam286
        End Get
    End Property
    ''' <summary>Diam318</summary>
    Public ReadOnly Property Diam318() As Decimal
        Get
            Diam318 = _diam318
        End Get
    End Property
    ''' <summary>Diam381</summary>
    Public ReadOnly Property Diam381() As Decimal
        Get
            Diam381 = _diam381
        End Get
    End Property
    ''' <summary>Diam445</summary>
    Public ReadOnly Property Diam445() As Decimal
        Get
            Diam445 = _diam445
        End Get
    End Property
    ''' <summary>Diam508</summary>
    Public ReadOnly Property Diam508() As Decimal
        Get
            Diam508 = _diam508
        End Get
    End Property
#End Region

#Region "XML操作"
    ''' <summary>
    ''' Passes the owning collection and the key to the base class. FixedPressureLosts supplies the
    ''' key from the row's Key column.
    ''' </summary>
    Public Sub New(ownerCollection As FixedPressureLosts, key As Integer)
        MyBase.New(ownerCollection, key)
    End Sub

    Public Sub ReadFieldXML(ByRef dt As DataTable, ByVal dr As DataRow)
        _systemDivisonKeys = New List(Of Integer)
        ' A comma-separated value such as "3,5,x" gives 3 and 5, because entries that are not
        ' integers are dropped. An empty column gives an empty list, so the record matches no
        ' system division.
        For Each idStr As String In Split(FixedDatas.ReadFixedDataString(dt, dr, "SystemDivisonKeys", ""), ",")
            Dim id As Integer = 0
            If Integer.TryParse(idStr, id) Then
                _systemDivisonKeys.Add(id)
            End If
        Next idStr
        Dim src As Integer = FixedDatas.ReadFixedDataInteger(dt, dr, "Position", 0)
        ' The cast does not check the value. Any integer is stored unchanged and compared as it is
        ' with the requested position in GetLostValue.
        _position = CType(src, CalcPressureLostPos)
        ' GetLostValue compares this with the outdoor unit's capacity code for MainTube, and with
        ' the connected indoor capacity for BetweenBranch and IndoorUnit.
        _checkHP = FixedDatas.ReadFixedDataDecimal(dt, dr, "CheckHP", 0.0)
        ' Each Diam value is the coefficient for one liquid pipe size, for example Diam95 for 9.5.
        ' GetLostValue multiplies it by the tube length.
        _diam64 = FixedDatas.ReadFixedDataDecimal(dt, dr, "Diam64", 0.0)
        _diam95 = FixedDatas.ReadFixedDataDecimal(dt, dr, "Diam95", 0.0)
        _diam127 = FixedDatas.ReadFixedDataDecimal(dt, dr, "Diam127", 0.0)
        _diam159 = FixedDatas.ReadFixedDataDecimal(dt, dr, "Diam159", 0.0)
        _diam191 = FixedDatas.ReadFixedDataDecimal(dt, dr, "Diam191", 0.0)
        _diam222 = FixedDatas.ReadFixedDataDecimal(dt, dr, "Diam222", 0.0)
        _diam254 = FixedDatas.ReadFixedDataDecimal(dt, dr, "Diam254", 0.0)
        _diam286 = FixedDatas.ReadFixedDataDecimal(dt, dr, "Diam286", 0.0)
        _diam318 = FixedDatas.ReadFixedDataDecimal(dt, dr, "Diam318", 0.0)
        _diam381 = FixedDatas.ReadFixedDataDecimal(dt, dr, "Diam381", 0.0)
        _diam445 = FixedDatas.ReadFixedDataDecimal(dt, dr, "Diam445", 0.0)
        _diam508 = FixedDatas.ReadFixedDataDecimal(dt, dr, "Diam508", 0.0)
    End Sub
#End Region

End Class
