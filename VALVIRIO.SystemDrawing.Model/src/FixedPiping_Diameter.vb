''' <summary>
''' Holds one pipe diameter entry: its millimetre value, inch text, type name, description and
''' cross-sectional area, read from the Piping_Diameters table of the 04_Piping dataset. Load builds
''' one instance per row into a SortedDictionary keyed by ID. GetDiameterText formats the size in
''' the document's diameter unit. SetLanguageText replaces the description with localized text
''' looked up by DescriptionTextID.
''' </summary>
<Serializable()> _
Public Class FixedPiping_Diameter
#Region "Field"

    ' KEY
    Protected _iD As Integer = 0
    ' 直径
    Protected _diameter As Decimal = Decimal.Zero
    ' 直径インチ
    Protected _diameterInch As String = ""
    Protected _typeName As String = ""
    ' 説明のテキストID
    Protected _descriptionTextID As Integer = 0
    ' 説明テキスト
    Protected _description As String = ""
    ' 断面積
    Protected _crossArea As Decimal = Decimal.Zero

    ' XML情報（グローバル）
    Private Const _xmlDataSetName As String = "04_Piping"
    Private Const _xmlTableName As String = "Piping_Diameters"

#End Region

#Region "Property"

    Public ReadOnly Property ID As Integer
        Get
            Return _iD
        End Get
    End Property
    Public ReadOnly Property Diameter As Decimal
        Get
            Return _diameter
        End Get
    End Property
    Public ReadOnly Property DiameterInch As String
        Get
            Return _diameterInch
        End Get
    End Property
    Public ReadOnly Property TypeName As String
        Get
            Return _typeName
        End Get
    End Property
    Public ReadOnly Property DescriptionTextID As Integer
        Get
            Return _descriptionTextID
        End Get
    End Property
    Public ReadOnly Property Description As String
        Get
            Return _description
        End Get
    End Property
    Public ReadOnly Property CrossArea As Decimal
        Get
            Return _crossArea
        End Get
    End Property
#End Region

#Region "Method"

    ''' <summary>
    ''' Reads the raw Description column, which SetLanguageText may overwrite later.
    ''' </summary>
    Public Sub ReadFieldXML(ByRef dt As DataTable, ByVal dr As DataRow)
        _iD = FixedDatas.ReadFixedDataInteger(dt, dr, "ID", 0)
        _diameter = FixedDatas.ReadFixedDataDecimal(dt, dr, "Diameter", Decimal.Zero)
        _diameterInch = FixedDatas.ReadFixedDataString(dt, dr, "DiameterInch", "")
        _typeName = FixedDatas.ReadFixedDataString(dt, dr, "TypeName", "")
        _descriptionTextID = FixedDatas.ReadFixedDataInteger(dt, dr, "DescriptionTextID", 0)
        _description = FixedDatas.ReadFixedDataString(dt, dr, "Description", "")
        _crossArea = FixedDatas.ReadFixedDataDecimal(dt, dr, "CrossArea", Decimal.Zero)
    End Sub

    ''' <summary>
    ''' 単位に応じた文字列を取得します
    ''' </summary>
    ''' <param name="document">単位の元となるCoolDirect ⅠGUIデータモデル</param>
    ''' <param name="withoutUnit">単位を含まないかのフラグ</param>
    ''' <returns>単位に応じた文字列</returns>
    Public Function GetDiameterText(ByVal document As Document, Optional ByVal withoutUnit As Boolean = False) As String
        ' Every branch below assigns retStr, so this empty initial value is never returned.
        Dim retStr As String = ""
        ' 単位の取得
        If (document IsNot Nothing) Then
            ' Only an inch setting switches to the inch text; any other unit falls back to
            ' millimetres.
            If (document.UnitSetting.UnitSettingDict(GlobalModule.PhysicalUnitType.Diameter) = GlobalModule.PhysicalUnit.inch) Then
                retStr = _diameterInch
                If (Not withoutUnit) Then
                    ' Chr(&H22) is the double quote used as the inch mark, so the stored inch text
                    ' gets a trailing quote.
                    retStr = retStr & Chr(&H22)
                End If
            Else
                ' Decimal.ToString uses the current culture, so 12.7 becomes "12.7mm" or "12,7mm".
                ' When withoutUnit is True, only the number is returned.
                retStr = _diameter.ToString
                If (Not withoutUnit) Then
                    retStr = retStr & "mm"
                End If
            End If
        Else
            ' Without a document there are no unit settings to consult, so millimetres are used.
            retStr = _diameter.ToString
            If (Not withoutUnit) Then
                retStr = retStr & "mm"
            End If
        End If
        Return retStr
    End Function

    Public Shared Sub Load(ByRef dict As SortedDictionary(Of Integer, FixedPiping_Diameter), ByVal xmlDataSets As List(Of DataSet))
        Dim ds As DataSet = xmlDataSets.Find(Function(x As DataSet) x.DataSetName.ToUpper() = _xmlDataSetName.ToUpper())
        If (ds IsNot Nothing) Then
            If (ds.Tables.Contains(_xmlTableName)) Then
                Dim dt As DataTable = ds.Tables(_xmlTableName)
                For Each dr As DataRow In dt.Rows
                    Dim notice As New FixedPiping_Diameter
                    notice.ReadFieldXML(dt, dr)
                    ' The first row for each ID wins, and entries already in dict are kept.
                    If (Not dict.ContainsKey(notice._iD)) Then
                        dict.Add(notice._iD, notice)
                    End If
                Next
            End If
        End If
    End Sub

    ''' <summary>言語に応じたテキストを設定します</summary>
    ''' <param name="lang">言語</param>
    Public Sub SetLanguageText(ByVal lang As GlobalModule.LanguageKeys)
        If (FixedDatas.Text_Dictionary IsNot Nothing) Then
            ' With no dictionary, or no entry for the ID, the description read from XML stays.
            If (FixedDatas.Text_Dictionary.ContainsKey(_descriptionTextID)) Then
                _description = FixedDatas.Text_Dictionary(_descriptionTextID).Text(lang)
            End If
        End If

    End Sub
#End Region
End Class
