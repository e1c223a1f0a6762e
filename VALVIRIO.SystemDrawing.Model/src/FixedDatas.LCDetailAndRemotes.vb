' Looks up fixed master data for LC combination rows, usable outdoor units and remote controllers
' by filtering module-level collections with LINQ. The three-parameter GetLCDetailDatas uses
' GetBuildRegionKey to pick either the Japanese LC table or the other one. It keeps rows for the
' division and split type, then passes them to SetLCDetailDatas, which copies same-named
' properties by reflection into new LCDetailData objects. The five-parameter overload starts from
' that converted list and narrows it to one outdoor/indoor key pair, with an optional unit-class
' filter in the Japanese build. GetLCRACUsableOutdoorUnit filters OutdoorUnits directly and reads
' LCDetails_JP only for custom selection, while GetUsableRemoteController filters
' RemoteControllers by the document's AgeNumber.
Option Explicit On

Imports System.IO
Imports System.Reflection

Partial Public Module FixedDatas
#Region "室外機の吹き出し重複防止"
    '============================================================
    '   室外機の吹き出し重複防止
    '============================================================

#End Region

#Region "リモコンデータ"

#End Region

#Region "LC組合せデータ"

    ''' <summary>
    ''' LC組合せデータリストを返す
    ''' </summary>
    ''' <param name="sysDivKey">室外機データ検索キー</param>
    ''' <param name="type">チェック条件:LC組合せタイプ</param>
    ''' <param name="useHide">非表示データ使用</param>
    ''' <returns>LC組合せデータリスト</returns>
    ''' <remarks></remarks>
    Public Function GetLCDetailDatas(ByVal sysDivKey As Integer, _
                                     Optional ByVal type As LCType = LCType.none, _
                                     Optional ByVal useHide As Boolean = True) As List(Of LCDetailData)
        '---------------------------------------------------------------------------
        ' LC組合せデータリストを返す
        '---------------------------------------------------------------------------
        Dim lcDetailDatas As New List(Of LCDetailData)
        lcDetailDatas.Clear()

        Dim datas As Object = Nothing
        Dim srcType As Type = Nothing
        Dim dstType As Type = GetType(LCDetailData)

        ' The build region decides both the source table and the source type passed to
        ' SetLCDetailDatas, so the two must stay paired: the reflection copy reads properties
        ' through srcType, and a mismatched type would fail per row.
        Dim region As GlobalModule.FirstRegionKeys = GetBuildRegionKey()
        ' Both branches filter the same way: DivisionKey must equal sysDivKey, and LCType.none
        ' acts as a wildcard for SplitType. For example, type = none returns every row of the
        ' division, while any other type keeps only rows whose SplitType equals it.
        If region = FirstRegionKeys.Japanese Then
            '日本地域のLC組合せデータ取得時
            datas = LCDetails_JP.Where(Function(lcDetail) lcDetail.DivisionKey = sysDivKey _
                    AndAlso (type = LCType.none OrElse lcDetail.SplitType = type))

            srcType = GetType(FixedLCDetail_JP)
        Else
            '日本地域以外のLC組合せデータ取得時
            datas = LC_Details.Where(Function(lcDetail) lcDetail.DivisionKey = sysDivKey _
                    AndAlso (type = LCType.none OrElse lcDetail.SplitType = type))

            srcType = GetType(FixedLC_Detail)
        End If

        If datas Is Nothing Then
            Return lcDetailDatas
        End If

        ' The filtered rows are still a deferred LINQ query at this point; they are enumerated
        ' inside SetLCDetailDatas, which returns a fresh list of converted LCDetailData objects.
        Dim lcDetails As List(Of LCDetailData) = SetLCDetailDatas(datas, srcType, dstType)

        If lcDetails.Any Then
            lcDetailDatas.AddRange(lcDetails)
        End If

        Return lcDetailDatas
    End Function

    ''' <summary>
    ''' LC製品室外機データリストを返す
    ''' </summary>
    ''' <param name="sysDivKey">室外機データ検索キー</param>
    ''' <param name="rgn2ndkey">地域２種類キー(１:日本,２:海外)</param>
    ''' <returns>LC製品室外機データ</returns>
    ''' <remarks></remarks>
    ''' <history>
    '''  Date:		2014.12.05
    '''  Content:	使用できる室外機座が設定する場合、室内機の最大台数より、LC組合データの判断を追加。
    ''' </history>
    Public Function GetLCRACUsableOutdoorUnit(ByVal sysDivKey As Integer, _
                                              ByVal rgn2ndkey As GlobalModule.SecondRegionKeys, _
                                              ByVal cycleKey As Integer, _
                                              ByVal productKey As ProductEnum, _
                                              ByVal isCustom As Boolean) As List(Of FixedOutdoorUnit)
        '---------------------------------------------------------------------------
        'LC製品室外機データリストを返す(メイン)
        'NOTE:   専ら、LC室内機選択画面を表示する前に、基本画面のLC製品型式を選択する用。
        '---------------------------------------------------------------------------
        Dim dataKeys As List(Of FixedOutdoorUnit) = New List(Of FixedOutdoorUnit)
        dataKeys.Clear()

        '室外機、LC組合せデータのデータ絞込の判断
        '①室外機データ.機種区分＝単相
        Dim outdoorUnitDatas As IEnumerable(Of FixedOutdoorUnit) = Nothing
        ' Single-split products need a strict match: the unit's RegionKeys must contain rgn2ndkey
        ' and its Cycle must contain cycleKey, so a unit with an empty RegionKeys or Cycle list is
        ' never returned here.
        Select Case productKey
            Case ProductEnum.SingleSplit
                outdoorUnitDatas = OutdoorUnits.Where(Function(odu) odu.DivisionKey = sysDivKey _
                AndAlso odu.RegionKeys.Contains(rgn2ndkey) _
                AndAlso odu.Cycle.Contains(cycleKey))
            Case Else
                ' For other products, a key of zero or below is a wildcard. Because AndAlso binds
                ' tighter than OrElse, each check reads (list non-empty AndAlso contains key)
                ' OrElse key <= 0. For example, rgn2ndkey = 0 lets a unit with empty RegionKeys
                ' pass, while rgn2ndkey = 2 rejects it.
                outdoorUnitDatas = OutdoorUnits.Where(Function(odu) odu.DivisionKey = sysDivKey _
                AndAlso ((0 < odu.RegionKeys.Count) AndAlso (odu.RegionKeys.Contains(rgn2ndkey)) OrElse (rgn2ndkey = 0) OrElse (rgn2ndkey < 0)) _
                AndAlso ((0 < odu.Cycle.Count) AndAlso (odu.Cycle.Contains(cycleKey)) OrElse (cycleKey = 0) OrElse (cycleKey < 0)))
        End Select

        '②室外機データ.非表示フラグ＝0 and 機種区分.非表示フラグ＝0
        outdoorUnitDatas = outdoorUnitDatas.Where(Function(odu) odu.HideFlag = 0 _
                                                      AndAlso odu.Division IsNot Nothing _
                                                      AndAlso odu.Division.HideFlag = 0)

        ' Runs only when custom selection is requested and some outdoor units survived the hide
        ' filters, which require the unit's HideFlag and its Division's HideFlag to be 0 and the
        ' Division to be set. The combination table is always LCDetails_JP here, whatever the
        ' build region.
        If isCustom AndAlso outdoorUnitDatas.Any Then
            'カスタム選択時記録用設定
            Dim newLCDetailDatas = LCDetails_JP.Where(Function(lcDetail) lcDetail.DivisionKey = sysDivKey _
                                AndAlso lcDetail.SplitType = LCType.InnerPanelAir _
                                ).GroupBy(Function(lcDetail) New With _
                                                             { _
                                                               Key .OutdoorKey = lcDetail.OutdoorKey, _
                                                               Key .Phase = lcDetail.Phase _
                                                             } _
                                , Function(a, b) New With _
                                                 { _
                                                   a.OutdoorKey, _
                                                   a.Phase, _
                                                   .Group = b _
                                                 }) _
                                                           .Select(Function(c) New With _
                                                                                { _
                                                                                  .OutdoorKey = c.Group.First.OutdoorKey, _
                                                                                  .Phase = c.Group.First.Phase _
                                                                                })

            ' GroupBy on the anonymous key (OutdoorKey, Phase) reduces the InnerPanelAir rows to
            ' distinct pairs. For example, three rows for outdoor key 5, phase 1 become one pair.
            ' If no pair exists, the outdoor list is left unfiltered rather than emptied.
            If newLCDetailDatas.Any Then
                ' The cross join keeps each outdoor unit whose Key and Phase equal some pair.
                ' Because the pairs are distinct, a unit matches at most one pair, so the join
                ' does not duplicate units.
                outdoorUnitDatas = outdoorUnitDatas.SelectMany(Function(odu) newLCDetailDatas, Function(odu, lcDetail) New With {odu, lcDetail}) _
                                      .Where(Function(a) a.odu.Key = a.lcDetail.OutdoorKey _
                                                 AndAlso a.odu.Phase = a.lcDetail.Phase) _
                                      .Select(Function(a) a.odu)
            End If
        End If

        ' The outdoor query is deferred, so it runs here for Any and again for AddRange; the
        ' returned list is a materialized snapshot of OutdoorUnits at this call.
        If outdoorUnitDatas.Any Then
            dataKeys.AddRange(outdoorUnitDatas)
        End If

        Return dataKeys
    End Function

    ''' <summary>
    ''' LC組合せデータリストを返す
    ''' </summary>
    ''' <param name="sysDivKey">室外機データ検索キー</param>
    ''' <param name="type">チェック条件:LC組合せタイプ</param>
    '''<param name="unitClass">チェック条件:室外機ユニットクラスタイプ２種類</param>
    '''<param name="ouKey">チェック条件:確認済みの室外機</param>
    '''<param name="iuKey">チェック条件:確認済みの室内機</param>
    ''' <param name="useHide">非表示データ使用</param>
    ''' <returns>LC組合せデータリスト</returns>
    ''' <remarks></remarks>
    Public Function GetLCDetailDatas(ByVal sysDivKey As Integer, _
                                     ByVal type As LCType, _
                                     ByVal ouKey As Integer, _
                                     ByVal iuKey As Integer, _
                                     Optional ByVal unitClass As Integer = -1, _
                                     Optional ByVal useHide As Boolean = True) As List(Of LCDetailData)
        '---------------------------------------------------------------------------
        ' LC組合せデータリストを返す(内部コール)
        ' NOTE: LC組合せデータの絞込は以下データの全てまたは一部。
        '       1)	実行中の系統図の機種区分キー（Product）
        '       2)	選択されている室外機の型式（QueryOduKey）
        '       3)	選択されている室内機の型式（QueryIduKey）
        '---------------------------------------------------------------------------
        Dim lcDetails As List(Of LCDetailData) = New List(Of LCDetailData)
        lcDetails.Clear()

        ' Division and split-type filtering and the conversion to LCDetailData are done by the
        ' three-parameter overload. This method only narrows the converted list further.
        Dim lcDetailDatas As List(Of LCDetailData) = GetLCDetailDatas(sysDivKey, type, useHide)

        If lcDetailDatas.Any Then

            Dim filteredDatas As IEnumerable(Of LCDetailData) = Nothing
            Dim region As GlobalModule.FirstRegionKeys = GetBuildRegionKey()
            ' The unit-class filter applies only in the Japanese build, where -1 (the default)
            ' disables it. For example, unitClass = 2 keeps rows with UnitClass 2, and other
            ' builds ignore the argument.
            If region = FirstRegionKeys.Japanese Then
                '日本地域のLC組合せデータ取得
                '室外機、2:選択ユニット.室内機データの絞込(日本用).
                '①[絞り込み]
                '(1-1)	【2:選択ユニット】室外機の入力欄が選択されている場合
                '単相「QueryOduKey」=0でない、または三相「QueryOduKey」=0でない場合
                'a.	データベース「室外機データ.machineKey」=「QueryOduKey」に一致するすべてのデータを絞込
                'b.	上記aで絞込された業務用エアコンに使用されるパネルに一致する「室内機データ.PanelKey」
                '（下記例では「1」）を返す
                '(1-2)	【2:選択ユニット】室内機の入力欄が選択されている場合
                '単相「QueryIduKey」=0でない、または三相「QueryIduKey」=0でない場合
                'データベース「室内機データ.machineKey」=「QueryIduKey」
                'databaseのLCDeatail のKeyにより該当datasが単相、三相、また両方またを合併でもらう
                '室外機が単相、あるいは三相の場合に、「ソーシャルコード(機種選定用)」が異なるため、前記条件
                filteredDatas = lcDetailDatas.Where(Function(lcDetail) unitClass = -1 _
                                                 OrElse lcDetail.UnitClass = unitClass)
            Else
                '日本地域以外のLC組合せデータ取得
                filteredDatas = lcDetailDatas
            End If

            'databaseのLCDeatail のKeyにより該当datasが単相、三相、また両方またを合併でもらう
            '室外機が単相、あるいは三相の場合に、「ソーシャルコード(機種選定用)」が異なるため、前記条件
            filteredDatas = filteredDatas.Where(Function(lcDetail) lcDetail.OutdoorKey = ouKey _
                                             AndAlso lcDetail.IndoorKey = iuKey)

            ' After the optional unit-class step, rows must match ouKey and iuKey exactly, with no
            ' wildcard. Passing 0 returns only rows whose OutdoorKey or IndoorKey is 0, and an
            ' empty result is returned as an empty list, not Nothing.
            lcDetails.AddRange(filteredDatas)
        End If


        Return lcDetails
    End Function

    ''' <summary>
    ''' LC組合せデータリストを返す
    ''' </summary>
    ''' <param name="lcDetailList">LC組合せデータリスト</param>
    ''' <param name="srcType">データ元の型</param>
    ''' <param name="dstType">データ変換先の型</param>
    ''' <returns>LC組合せデータリスト</returns>
    Public Function SetLCDetailDatas(ByVal lcDetailList As Object, _
                                     ByVal srcType As Type, _
                                     ByVal dstType As Type) As List(Of LCDetailData)
        Dim lcDetails As List(Of LCDetailData) = New List(Of LCDetailData)
        lcDetails.Clear()

        ' Returns an empty list for Nothing. Otherwise the argument must be enumerable, since For
        ' Each runs late-bound over an Object.
        If lcDetailList Is Nothing Then
            Return lcDetails
        End If

        ' Each row is converted inside its own Try. Any exception during reading or SetValue drops
        ' that row silently and moves on, so the result can have fewer items than the input.
        For Each data As Object In lcDetailList
            Try
                Dim newData = New LCDetailData

                '変換元と変換先の両方に存在するプロパティ名を取得する
                Dim srcPropertyNames = dstType.GetProperties.Select(Function(infoProperty) infoProperty.Name)
                ' Property lists are rebuilt for every row. The outer loop walks the property
                ' names of dstType (LCDetailData), and the second list holds the names of srcType,
                ' used to check whether the source has a property of the same name.
                Dim dstPropertyNames = srcType.GetProperties.Select(Function(infoProperty) infoProperty.Name)

                ' Only properties are visited, not fields, so the public fields QueryOduKey and
                ' QueryIduKey on LCDetailData are never set here and keep their default of 0.
                For Each prop In srcPropertyNames
                    '変換元から値を取得する
                    Dim propValue As Object = Nothing
                    ' A destination property with no same-named source property gets propValue
                    ' Nothing and falls through to the default handling below, so it still
                    ' receives a value.
                    If dstPropertyNames.Contains(prop) Then
                        Dim srcPropInfo As PropertyInfo = srcType.GetProperty(prop)
                        If srcPropInfo IsNot Nothing Then
                            propValue = srcPropInfo.GetValue(data)
                        End If
                    End If

                    '変換先に値をコピーする
                    Dim dstPropInfo As PropertyInfo = dstType.GetProperty(prop)
                    ' When no value was read, a default is chosen by matching the upper-cased CLR
                    ' type name of the destination property. Matches give an empty string, 0D or
                    ' False; any other type name leaves Nothing, which is passed as is.
                    If dstPropInfo IsNot Nothing Then
                        If propValue Is Nothing Then
                            '変換元に値がNothingの場合標準値を設定
                            Select Case UCase(dstPropInfo.PropertyType.Name)
                                Case "STRING"
                                    propValue = String.Empty
                                Case "INTEGER"
                                    propValue = 0
                                Case "DECIMAL"
                                    propValue = 0D
                                Case "BOOLEAN"
                                    propValue = False
                            End Select
                        End If
                        ' SetValue requires the source value to be assignable to the destination
                        ' property type. A type mismatch throws and, through the Catch below,
                        ' discards the whole row.
                        dstPropInfo.SetValue(newData, propValue)
                    End If
                Next

                ' A row is added only after every property has been copied, so a partly filled
                ' LCDetailData never reaches the list.
                lcDetails.Add(newData)
            Catch ex As Exception

            End Try
        Next

        Return lcDetails
    End Function
#End Region

#Region "共通モジュール"

#Region "便宜上、VersionComparer クラスを作成します。"
    '''<summary>
    '''バージョン文字列を比較するためのクラス。
    ''' IComparer インタ－フェイスを実装する必要がある。
    ''' Sort() メソッドを利用するとき、IComparer の Compare() メソッドが呼ばれます。
    '''</summary>
    ''' 
    Private Class VersionComparer
        Implements IComparer
        ''' <summary>
        ''' Compares two path strings by the version parsed from their final path segment, in
        ''' reverse order, so an ascending sort yields newest first.
        ''' </summary>
        Public Function Compare(ByVal x As Object, ByVal y As Object) As Integer _
            Implements IComparer.Compare

            '比較
            Dim ret As Integer

            Try
                ' Both names must parse as System.Version. For example, x = "dir\1.2.0" and y =
                ' "dir\1.10.0" give f = 1.2.0 and s = 1.10.0, so s.CompareTo(f) is positive and
                ' 1.10.0 sorts ahead of 1.2.0.
                Dim f As Version = New Version(System.IO.Path.GetFileName(CStr(x)))
                Dim s As Version = New Version(System.IO.Path.GetFileName(CStr(y)))

                '並び順を逆にする
                ret = s.CompareTo(f)
            Catch ex As Exception
                ' Any parse or cast failure makes the pair compare as equal, so unparsable names
                ' keep no defined position relative to valid ones.
                ret = 0
            End Try

            Return ret
        End Function
    End Class

#End Region

#Region "リモートコントローラー指定"
    ''' <summary>
    ''' 使用出来るリモートコントローラーの名設定
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function GetUsableRemoteController(ByVal document As Document) As IEnumerable(Of FixedRemoteController)
        '引数.Documentの型式世代=0(新ルール)の時、型式世代=1のデータは除外して返す
        Dim usableControllers As IEnumerable(Of FixedRemoteController) = RemoteControllers.Select(Function(rmc) rmc)
        ' Only a non-Nothing document with AgeNumber 0 restricts the list. A Nothing document or
        ' any other AgeNumber returns every controller unchanged.
        Dim newDocument = document IsNot Nothing AndAlso document.AgeNumber = 0
        If newDocument Then
            ' The identity Select and this Where are deferred. The caller receives a query that
            ' reads RemoteControllers each time it is enumerated, not a fixed copy.
            usableControllers = usableControllers.Where(Function(rmc) rmc.AgeNumber = AgeNumber.TypeNew)
        End If

        ' The result may be empty if no controller has AgeNumber.TypeNew; callers get an empty
        ' sequence rather than Nothing.
        Return usableControllers
    End Function
#End Region

#End Region

    ''' <summary>
    ''' LC組み合わせデータ用データクラス
    ''' </summary>
    ''' <remarks></remarks>
    Partial Public Class LCDetailData
        ''' <summary>
        ''' QueryOduKey and QueryIduKey are plain public fields, not properties, so the reflection
        ''' copy in SetLCDetailDatas skips them.
        ''' </summary>
        Public QueryOduKey As Integer
        Public QueryIduKey As Integer

        ''' <summary>
        ''' Each backing field below is exposed through a property whose name is matched by
        ''' SetLCDetailDatas. Renaming a property stops it from receiving source values and leaves
        ''' it at the null default.
        ''' </summary>
        Private _Key As Integer
        Private _DivisionKey As Integer
        Private _HideFlag As Boolean
        Private _OutdoorKey As Integer
        Private _IndoorKey As Integer
        Private _SplitType As Integer
        Private _UnitClass As Integer
        Private _Refrigerant As Integer
        Private _SetNumber As String
        Private _WiredRC As Integer
        Private _WirelessSender As Integer
        Private _WirelessReceiver As Integer
        Private _PanelKey As Integer
        Private _MainPipeGas As Decimal
        Private _MainPipeLiquid As Decimal
        Private _IndoorPipeGas As Decimal
        Private _IndoorPipeLiquid As Decimal
        Private _BranchPipeGas As Decimal
        Private _BranchPipeLiquid As Decimal
        Private _FirstBranchKey As Integer
        Private _SecondBranchKey As Integer
        Private _SuffixWired As String
        Private _OuSeries As Integer
        Private _SuffixWireless As String
        Private _SystemCheckTableKey As Integer
        Private _CoolRated As Decimal
        Private _HeatRated As Decimal
        Private _SensibleFactor As String
        Private _SensibleRated As Decimal
        Private _MaxBendCount As Integer
        Private _ChargelessLength As Decimal
        Private _CalcAlpha As Decimal

        Public Property Key() As Integer
            Get
                Return Me._Key
            End Get
            Set(ByVal Value As Integer)
                Me._Key = Value
            End Set
        End Property

        Public Property DivisionKey() As Integer
            Get
                Return Me._DivisionKey
            End Get
            Set(ByVal Value As Integer)
                Me._DivisionKey = Value
            End Set
        End Property

        ''' <summary>
        ''' HideFlag is a Boolean here. When the source lacks a value, the copy supplies False.
        ''' </summary>
        Public Property HideFlag() As Boolean
            Get
                Return Me._HideFlag
            End Get
            Set(ByVal Value As Boolean)
                Me._HideFlag = Value
            End Set
        End Property

        ''' <summary>
        ''' OutdoorKey is compared exactly with ouKey in the five-parameter overload. The custom
        ''' path in GetLCRACUsableOutdoorUnit reads it from the Japanese source rows and matches it
        ''' with FixedOutdoorUnit.Key.
        ''' </summary>
        Public Property OutdoorKey() As Integer
            Get
                Return Me._OutdoorKey
            End Get
            Set(ByVal Value As Integer)
                Me._OutdoorKey = Value
            End Set
        End Property

        ''' <summary>
        ''' IndoorKey must equal iuKey exactly for a row to survive the five-parameter overload.
        ''' </summary>
        Public Property IndoorKey() As Integer
            Get
                Return Me._IndoorKey
            End Get
            Set(ByVal Value As Integer)
                Me._IndoorKey = Value
            End Set
        End Property

        ''' <summary>
        ''' SplitType is stored as an Integer, while the lookup methods compare the source rows'
        ''' SplitType with LCType values.
        ''' </summary>
        Public Property SplitType() As Integer
            Get
                Return Me._SplitType
            End Get
            Set(ByVal Value As Integer)
                Me._SplitType = Value
            End Set
        End Property

        ''' <summary>
        ''' UnitClass is used only by the Japanese branch of the five-parameter overload, where an
        ''' argument of -1 disables the comparison.
        ''' </summary>
        Public Property UnitClass() As Integer
            Get
                Return Me._UnitClass
            End Get
            Set(ByVal Value As Integer)
                Me._UnitClass = Value
            End Set
        End Property

        Public Property Refrigerant() As Integer
            Get
                Return Me._Refrigerant
            End Get
            Set(ByVal Value As Integer)
                Me._Refrigerant = Value
            End Set
        End Property

        ''' <summary>
        ''' String properties such as SetNumber receive String.Empty rather than Nothing when the
        ''' source has no value, so readers can skip a null check after conversion.
        ''' </summary>
        Public Property SetNumber() As String
            Get
                Return Me._SetNumber
            End Get
            Set(ByVal Value As String)
                Me._SetNumber = Value
            End Set
        End Property

        Public Property WiredRC() As Integer
            Get
                Return Me._WiredRC
            End Get
            Set(ByVal Value As Integer)
                Me._WiredRC = Value
            End Set
        End Property

        Public Property WirelessSender() As Integer
            Get
                Return Me._WirelessSender
            End Get
            Set(ByVal Value As Integer)
                Me._WirelessSender = Value
            End Set
        End Property

        Public Property WirelessReceiver() As Integer
            Get
                Return Me._WirelessReceiver
            End Get
            Set(ByVal Value As Integer)
                Me._WirelessReceiver = Value
            End Set
        End Property

        Public Property PanelKey() As Integer
            Get
                Return Me._PanelKey
            End Get
            Set(ByVal Value As Integer)
                Me._PanelKey = Value
            End Set
        End Property

        ''' <summary>
        ''' Decimal properties such as the pipe sizes below receive 0D when the source value is
        ''' missing, so a zero here can mean either a real zero or no data.
        ''' </summary>
        Public Property MainPipeGas() As Decimal
            Get
                Return Me._MainPipeGas
            End Get
            Set(ByVal Value As Decimal)
                Me._MainPipeGas = Value
            End Set
        End Property

        Public Property MainPipeLiquid() As Decimal
            Get
                Return Me._MainPipeLiquid
            End Get
            Set(ByVal Value As Decimal)
                Me._MainPipeLiquid = Value
            End Set
        End Property

        Public Property IndoorPipeGas() As Decimal
            Get
                Return Me._IndoorPipeGas
            End Get
            Set(ByVal Value As Decimal)
                Me._IndoorPipeGas = Value
            End Set
        End Property

        Public Property IndoorPipeLiquid() As Decimal
            Get
                Return Me._IndoorPipeLiquid
            End Get
            Set(ByVal Value As Decimal)
                Me._IndoorPipeLiquid = Value
            End Set
        End Property

        Public Property BranchPipeGas() As Decimal
            Get
                Return Me._BranchPipeGas
            End Get
            Set(ByVal Value As Decimal)
                Me._BranchPipeGas = Value
            End Set
        End Property

        Public Property BranchPipeLiquid() As Decimal
            Get
                Return Me._BranchPipeLiquid
            End Get
            Set(ByVal Value As Decimal)
                Me._BranchPipeLiquid = Value
            End Set
        End Property

        Public Property FirstBranchKey() As Integer
            Get
                Return Me._FirstBranchKey
            End Get
            Set(ByVal Value As Integer)
                Me._FirstBranchKey = Value
            End Set
        End Property

        Public Property SecondBranchKey() As Integer
            Get
                Return Me._SecondBranchKey
            End Get
            Set(ByVal Value As Integer)
                Me._SecondBranchKey = Value
            End Set
        End Property

        Public Property SuffixWired() As String
            Get
                Return Me._SuffixWired
            End Get
            Set(ByVal Value As String)
                Me._SuffixWired = Value
            End Set
        End Property

        Public Property OuSeries() As Integer
            Get
                Return Me._OuSeries
            End Get
            Set(ByVal Value As Integer)
                Me._OuSeries = Value
            End Set
        End Property

        Public Property SuffixWireless() As String
            Get
                Return Me._SuffixWireless
            End Get
            Set(ByVal Value As String)
                Me._SuffixWireless = Value
            End Set
        End Property

        Public Property SystemCheckTableKey() As Integer
            Get
                Return Me._SystemCheckTableKey
            End Get
            Set(ByVal Value As Integer)
                Me._SystemCheckTableKey = Value
            End Set
        End Property

        Public Property CoolRated() As Decimal
            Get
                Return Me._CoolRated
            End Get
            Set(ByVal Value As Decimal)
                Me._CoolRated = Value
            End Set
        End Property

        Public Property HeatRated() As Decimal
            Get
                Return Me._HeatRated
            End Get
            Set(ByVal Value As Decimal)
                Me._HeatRated = Value
            End Set
        End Property

        Public Property SensibleFactor() As String
            Get
                Return Me._SensibleFactor
            End Get
            Set(ByVal Value As String)
                Me._SensibleFactor = Value
            End Set
        End Property

        Public Property SensibleRated() As Decimal
            Get
                Return Me._SensibleRated
            End Get
            Set(ByVal Value As Decimal)
                Me._SensibleRated = Value
            End Set
        End Property

        Public Property MaxBendCount() As Integer
            Get
                Return Me._MaxBendCount
            End Get
            Set(ByVal Value As Integer)
                Me._MaxBendCount = Value
            End Set
        End Property

        Public Property ChargelessLength() As Decimal
            Get
                Return Me._ChargelessLength
            End Get
            Set(ByVal Value As Decimal)
                Me._ChargelessLength = Value
            End Set
        End Property

        Public Property CalcAlpha() As Decimal
            Get
                Return Me._CalcAlpha
            End Get
            Set(ByVal Value As Decimal)
                Me._CalcAlpha = Value
            End Set
        End Property

    End Class

End Module
