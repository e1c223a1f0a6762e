Imports OBDALIA.MultiLanguageUtilities

''' <summary>
''' 값-주석 쌍 일반화 타입
''' </summary>
<Serializable()> _
Public Class ValueAndNoteObjectItem(Of TValue)
    Protected _value As TValue
    Protected _note As String = ""
    ''' <summary>
    ''' Items start saved, so the note given to the constructor does not count as an unsaved
    ''' change.
    ''' </summary>
    Protected _saved As Boolean = True

    ''' <summary>
    ''' 생성자
    ''' </summary>
    Public Sub New(ByVal value As TValue)
        Me.New(value, "")
    End Sub

    ''' <summary>
    ''' 생성자
    ''' </summary>
    Public Sub New(ByVal value As TValue, ByVal note As String)
        _value = value
        _note = note
    End Sub

    ''' <summary>
    ''' 계산 값
    ''' </summary>
    Public Overridable ReadOnly Property Value() As TValue
        Get
            Return _value
        End Get
    End Property

    ''' <summary>
    ''' 사용자 입력 주석
    ''' </summary>
    Public Overridable Property Note() As String
        Get
            Return _note
        End Get
        Set(ByVal value As String)
            ' The text is compared, so assigning a different instance with the same text leaves
            ' the note saved.
            If Not String.Equals(_note, value) Then
                _note = value
                _saved = False
            End If
        End Set
    End Property

    ''' <summary>
    ''' 주석 저장 상태
    ''' </summary>
    Public Overridable Property Saved() As Boolean
        Get
            Return _saved
        End Get
        Set(ByVal value As Boolean)
            _saved = value
        End Set
    End Property

    ''' <summary>
    ''' 데이터 가져오기
    ''' </summary>
    Public Overridable Sub Import(ByVal item As ValueAndNoteObjectItem(Of TValue))
        ' Copying leaves _saved as it is, as does LoadXml.
        _value = item.Value
        _note = item.Note
    End Sub

    ''' <summary>
    ''' XML 데이터 로드
    ''' </summary>
    Public Overridable Sub LoadXml(ByVal parent As Xml.XmlElement)
        If GetType(TValue) Is GetType(String) Then
            _value = DirectCast(CObj(XmlTools.GetValue(parent, "Value")), TValue)
        ElseIf GetType(TValue) Is GetType(Boolean) Then
            _value = DirectCast(CObj(ConvertValue.ToBool(XmlTools.GetValue(parent, "Value"))), TValue)
        Else
            ' Any other TValue is read as an Integer, and unboxing it with DirectCast succeeds
            ' only when TValue is exactly Integer.
            _value = DirectCast(CObj(ConvertValue.ToInt(XmlTools.GetValue(parent, "Value"))), TValue)
        End If
        _note = XmlTools.GetValue(parent, "Note")
    End Sub

    ''' <summary>
    ''' XML 데이터 셋팅
    ''' </summary>
    Public Overridable Sub AppendXml(ByVal parent As Xml.XmlElement)
        If GetType(TValue) Is GetType(String) OrElse GetType(TValue) Is GetType(Boolean) Then
            ' A String value of Nothing cannot be written here, because ToString is called on
            ' it directly.
            XmlTools.AppendValue(parent, "Value", _value.ToString)
        Else
            XmlTools.AppendValue(parent, "Value", CType(CObj(_value), Integer).ToString)
        End If

        XmlTools.AppendValue(parent, "Note", _note)
    End Sub
End Class
