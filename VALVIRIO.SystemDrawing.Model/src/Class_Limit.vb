' <summary>
' 制御機器の制御条件の判定上の制御機器値上書き情報を保持する
' </summary>
<System.SerializableAttribute()>
Public Class LimitOverride
    Inherits CountKeyObjectItemBase(Of LimitOverrides, LimitOverride)

    ''' <summary>
    ''' CheckKey and RequestItemID are the two lookup keys searched by Find and FindByRequestID.
    ''' </summary>
    Public Property CheckKey As Integer
    Public Property RequestItemID As String
    ''' <summary>
    ''' A limit of Nothing survives a save and reload because AppendXml writes no element for it and
    ''' LoadXml reads an empty value back as Nothing.
    ''' </summary>
    Public Property LowerLimit() As System.Nullable(Of Decimal) = Nothing
    Public Property UpperLimit() As System.Nullable(Of Decimal) = Nothing

    Public Sub New(ByVal ownerCollection As LimitOverrides, ByVal key As Integer)
        MyBase.New(ownerCollection, key)
    End Sub

    Public Overrides Sub Import(ByVal item As LimitOverride)
        MyBase.Import(item)
        ' Both keys and both limits are copied; the Nullable limits are value types, so the copies
        ' are independent.
        Me.CheckKey = item.CheckKey
        Me.RequestItemID = item.RequestItemID
        Me.LowerLimit = item.LowerLimit
        Me.UpperLimit = item.UpperLimit
    End Sub

    ''' <summary>
    ''' XmlElement から値を取得して設定
    ''' </summary>
    ''' <param name="parent"></param>
    Public Overrides Sub LoadXml(ByVal parent As System.Xml.XmlElement)
        MyBase.LoadXml(parent)

        ' CheckKey must be present and numeric; an empty or non-numeric value makes the conversion
        ' throw.
        Me.CheckKey = CType(XmlTools.GetValue(parent, "CheckKey"), Integer)
        Me.RequestItemID = XmlTools.GetValue(parent, "RequestItemID")
        Dim tmp As String = XmlTools.GetValue(parent, "LowerLimit")
        If String.IsNullOrEmpty(tmp) Then
            Me.LowerLimit = Nothing
        Else
            Me.LowerLimit = ConvertValue.ToDecimal(tmp)
        End If
        tmp = XmlTools.GetValue(parent, "UpperLimit")
        If String.IsNullOrEmpty(tmp) Then
            Me.UpperLimit = Nothing
        Else
            Me.UpperLimit = ConvertValue.ToDecimal(tmp)
        End If
    End Sub

    ''' <summary>
    ''' XmlElement に値を設定
    ''' </summary>
    ''' <param name="parent"></param>
    Public Overrides Sub AppendXml(ByVal parent As System.Xml.XmlElement)
        MyBase.AppendXml(parent)

        XmlTools.AppendValue(parent, "CheckKey", Me.CheckKey.ToString())
        XmlTools.AppendValue(parent, "RequestItemID", Me.RequestItemID)
        If Me.LowerLimit.HasValue Then
            XmlTools.AppendValue(parent, "LowerLimit", Me.LowerLimit.Value.ToString())
        End If
        If Me.UpperLimit.HasValue Then
            XmlTools.AppendValue(parent, "UpperLimit", Me.UpperLimit.Value.ToString())
        End If
    End Sub
End Class

' <summary>
' 機器制御条件用表示値コレクション
' </summary>
<System.SerializableAttribute()>
Public Class LimitOverrides
    Inherits CountKeyCollectionBase(Of LimitOverrides, LimitOverride)

    ''' <summary>
    ''' コレクション初期化
    ''' </summary>
    Public Sub New()
        MyBase.New()
    End Sub

    Protected Overrides Function CreateItem(ByVal key As Integer) As Object
        Return New LimitOverride(Me, key)
    End Function

    ''' <summary>
    ''' 検索キーから上書き情報を検索する
    ''' </summary>
    ''' <param name="checkKey">検索キー</param>
    ''' <returns>上書き情報</returns>
    Public Overloads Function Find(ByVal checkKey As Integer) As LimitOverride
        ' This scans in collection order and returns the first override with the key, so a second
        ' override with the same key is never found; no match gives Nothing.
        For Each override As LimitOverride In Me
            If override.CheckKey = checkKey Then
                Return override
            End If
        Next
        Return Nothing
    End Function

    ''' <summary>
    ''' 機器制御条件IDから上書き情報を検索する
    ''' </summary>
    ''' <param name="id">機器制御条件ID</param>
    ''' <returns>上書き情報</returns>
    Public Function FindByRequestID(ByVal id As String) As LimitOverride
        For Each override As LimitOverride In Me
            ' VB string equality treats Nothing and an empty string as equal, so searching for
            ' either finds an override that has no ID.
            If override.RequestItemID = id Then
                Return override
            End If
        Next
        Return Nothing
    End Function
End Class
