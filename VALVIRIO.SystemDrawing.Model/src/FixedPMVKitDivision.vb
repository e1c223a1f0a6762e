''' <summary>
''' Holds one PMV kit division row from fixed data, keyed by an Integer inside its owning
''' FixedPMVKitDivisions collection. ReadFieldXML fills the fields from a DataTable row.
''' SetLanguageText can then overwrite the name with localized text. Within this class, the fields
''' change only through these two methods.
''' </summary>
<Serializable()> _
Public Class FixedPMVKitDivision
    Inherits DataFixedKeyObjectItemBase(Of FixedPMVKitDivisions, Integer, FixedPMVKitDivision)

#Region "Field"

    Protected _order As Integer = 0
    ''' <summary>
    ''' If the TextID column is missing, this stays 0. SetLanguageText still looks up 0, so the name
    ''' is replaced if the dictionary contains key 0.
    ''' </summary>
    Protected _textID As Integer = 0
    Protected _divisionName As String = ""
    Protected _hideFlag As Boolean = False
    Protected _imageName As String = ""

#End Region

#Region "Property"

    Public ReadOnly Property Order() As Integer
        Get
            Return _order
        End Get
    End Property
    Public ReadOnly Property TextID() As Integer
        Get
            Return _textID
        End Get
    End Property
    Public ReadOnly Property DivisionName() As String
        Get
            Return _divisionName
        End Get
    End Property
    Public ReadOnly Property HideFlag() As Boolean
        Get
            Return _hideFlag
        End Get
    End Property
    ''' <summary>
    ''' 画像名を取得します
    ''' </summary>
    ''' <returns>画像名</returns>
    Public ReadOnly Property ImageName() As String
        Get
            Return _imageName
        End Get
    End Property

#End Region

#Region "Method"

    Public Sub New(ByVal ownerCollection As FixedPMVKitDivisions, ByVal key As Integer)
        MyBase.New(ownerCollection, key)
    End Sub

    ''' <summary>
    ''' DivisionName from the XML is a fallback until SetLanguageText finds TextID.
    ''' </summary>
    Public Sub ReadFieldXML(ByRef dt As DataTable, ByVal dr As DataRow)
        ' Each read passes the same default as the matching field initializer, so a missing column
        ' leaves the initial value unchanged.
        _order = FixedDatas.ReadFixedDataInteger(dt, dr, "Order", 0)
        _textID = FixedDatas.ReadFixedDataInteger(dt, dr, "TextID", 0)
        _divisionName = FixedDatas.ReadFixedDataString(dt, dr, "DivisionName", "")
        _hideFlag = FixedDatas.ReadFixedDataBoolean(dt, dr, "HideFlag", False)
        _imageName = FixedDatas.ReadFixedDataString(dt, dr, "ImageName", "")
    End Sub

    ''' <summary>言語に応じたテキストを設定します</summary>
    ''' <param name="lang">言語</param>
    Public Sub SetLanguageText(ByVal lang As GlobalModule.LanguageKeys)
        If (FixedDatas.Text_Dictionary IsNot Nothing) Then
            ' The name is replaced only when the text dictionary exists and contains TextID.
            ' Otherwise the value read from the XML is kept.
            If (FixedDatas.Text_Dictionary.ContainsKey(_textID)) Then
                ' The lookup uses TextID rather than the current name, so calling this again with
                ' another language switches the text. Once replaced, the XML value is gone until
                ' ReadFieldXML runs again.
                _divisionName = FixedDatas.Text_Dictionary(_textID).Text(lang)
            End If
        End If
    End Sub

#End Region

End Class
