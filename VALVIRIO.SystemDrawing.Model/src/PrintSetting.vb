' Holds a document's print settings: two header texts, a date mode and date, margins, paper size,
' a header image path, and extra PDF files with their insert position. LoadXml and AppendXml
' round-trip these settings; LoadXml falls back to today, A4 or the minimum date when values are
' missing or unreadable. The four margins are not in the XML, so they keep the default of 10 or
' whatever a caller sets.
Imports System.Drawing.Printing

Public Class PrintSetting
    Private Const _defaultMargin As Double = 10

    Private _document As Document
    Private _companyName As String = ""
    Private _sendTo As String = ""
    Private _marginLeft As Double = _defaultMargin
    Private _marginTop As Double = _defaultMargin
    Private _marginRight As Double = _defaultMargin
    Private _marginBottom As Double = _defaultMargin
    Private _dateClassKey As DateClassKeys = DateClassKeys.System
    ''' <summary>
    ''' Starts as the date the object is created, and LoadXml keeps it when an Input-mode file has
    ''' an empty Date.
    ''' </summary>
    Private _date As Date = Date.Today
    Private _paperSize As PaperKind = PaperKind.A4
    Private _headerImagePath As String
    Private _addPdfPosition As AddPdfPositionKeys = AddPdfPositionKeys.EndPosition
    Private _addPdfFiles As String() = Nothing

    Public Sub New(ByVal document As Document)
        _document = document
    End Sub

    Public Sub LoadXml(ByVal parent As System.Xml.XmlElement)
        _companyName = XmlTools.GetValue(parent, "CompanyName")
        _sendTo = XmlTools.GetValue(parent, "SendTo")
        _dateClassKey = CType(ConvertValue.ToInt(XmlTools.GetValue(parent, "DateClassKey")), DateClassKeys)

        Try
            ' Only Input mode reads the saved date; every other mode resets to today. AppendXml
            ' writes the date with the current culture's ToString and Parse reads it with the
            ' current culture. Text that fails to parse becomes DateTime.MinValue.
            If _dateClassKey = DateClassKeys.Input Then
                Dim dayText As String = XmlTools.GetValue(parent, "Date")
                If dayText.Length > 0 Then _date = DateTime.Parse(dayText)
            Else
                _date = DateTime.Today()
            End If
        Catch ex As Exception
            _date = DateTime.MinValue
        End Try

        Dim paperSizeValue As String = XmlTools.GetValue(parent, "PaperSize")
        ' Only numeric text is cast to PaperKind, as AppendXml writes it; empty or non-numeric
        ' text falls back to A4.
        If Not String.IsNullOrEmpty(paperSizeValue) AndAlso TextTools.IsNumberText(paperSizeValue) Then
            _paperSize = CType(ConvertValue.ToInt(paperSizeValue), PaperKind)
        Else
            _paperSize = PaperKind.A4
        End If

        _headerImagePath = XmlTools.GetValue(parent, "HeaderImagePath")
        _addPdfPosition = CType(ConvertValue.ToInt(XmlTools.GetValue(parent, "AddPdfPosition")), AddPdfPositionKeys)

        ' The array stays Nothing when there are no AddPdfFiles children. Otherwise it grows by
        ' one slot per element, for example three elements give lengths 1, 2 and 3, with each name
        ' in the last slot. Every child node must be an element, since each one is cast to
        ' XmlElement.
        _addPdfFiles = Nothing
        If Not parent.ChildNodes Is Nothing AndAlso parent.ChildNodes.Count > 0 Then
            For Each element As System.Xml.XmlElement In parent.ChildNodes
                If element.Name = "AddPdfFiles" Then
                    If _addPdfFiles Is Nothing Then
                        ReDim _addPdfFiles(0)
                    Else
                        ReDim Preserve _addPdfFiles(_addPdfFiles.Count)
                    End If
                    _addPdfFiles(_addPdfFiles.Count - 1) = XmlTools.GetElementInnerText(element, "Name")
                End If
            Next
        End If
    End Sub

    Public Sub AppendXml(ByVal parent As System.Xml.XmlElement)
        XmlTools.AppendValue(parent, "CompanyName", _companyName)
        XmlTools.AppendValue(parent, "SendTo", _sendTo)
        XmlTools.AppendValue(parent, "DateClassKey", CInt(_dateClassKey).ToString)
        ' The date is written only in Input mode, matching what LoadXml reads.
        If _dateClassKey = DateClassKeys.Input Then
            XmlTools.AppendValue(parent, "Date", _date.ToString)
        End If
        XmlTools.AppendValue(parent, "PaperSize", CInt(_paperSize).ToString)
        XmlTools.AppendValue(parent, "HeaderImagePath", _headerImagePath)
        XmlTools.AppendValue(parent, "AddPdfPosition", CInt(_addPdfPosition).ToString)
        ' Each path gets its own AddPdfFiles element with a Name child, which is the
        ' one-name-per-element shape LoadXml expects.
        If Not _addPdfFiles Is Nothing AndAlso _addPdfFiles.Count > 0 Then
            For Each filePath As String In _addPdfFiles
                XmlTools.AppendElement(XmlTools.AppendElement(parent, "AddPdfFiles"), "Name", filePath)
            Next
        End If
    End Sub

    Public Property CompanyName() As String
        Get
            Return _companyName
        End Get
        Set(ByVal value As String)
            _companyName = value
        End Set
    End Property

    Public Property SendTo() As String
        Get
            Return _sendTo
        End Get
        Set(ByVal value As String)
            _sendTo = value
        End Set
    End Property

    Public Property DateClassKey() As DateClassKeys
        Get
            Return _dateClassKey
        End Get
        Set(ByVal value As DateClassKeys)
            _dateClassKey = value
        End Set
    End Property

    Public Property DateValue() As Date
        Get
            Return _date
        End Get
        Set(ByVal value As Date)
            _date = value
        End Set
    End Property

    Public Property MarginLeft() As Double
        Get
            Return _marginLeft
        End Get
        Set(ByVal value As Double)
            _marginLeft = value
        End Set
    End Property

    Public Property MarginTop() As Double
        Get
            Return _marginTop
        End Get
        Set(ByVal value As Double)
            _marginTop = value
        End Set
    End Property

    Public Property MarginRight() As Double
        Get
            Return _marginRight
        End Get
        Set(ByVal value As Double)
            _marginRight = value
        End Set
    End Property

    Public Property MarginBottom() As Double
        Get
            Return _marginBottom
        End Get
        Set(ByVal value As Double)
            _marginBottom = value
        End Set
    End Property

    Public Property PaperSize() As PaperKind
        Get
            Return _paperSize
        End Get
        Set(ByVal value As PaperKind)
            _paperSize = value
        End Set
    End Property


    Public Property HeaderImagePath As String
        Get
            Return _headerImagePath
        End Get
        Set(ByVal value As String)
            _headerImagePath = value
        End Set
    End Property

    Public Property AddPdfPosition() As AddPdfPositionKeys
        Get
            Return _addPdfPosition
        End Get
        Set(ByVal value As AddPdfPositionKeys)
            _addPdfPosition = value
        End Set
    End Property

    Public Property AddPdfFiles() As String()
        Get
            ' Returns the internal array itself, so changes a caller makes to its items change
            ' these settings.
            Return _addPdfFiles
        End Get
        Set(ByVal value As String())
            _addPdfFiles = value
        End Set
    End Property


End Class
