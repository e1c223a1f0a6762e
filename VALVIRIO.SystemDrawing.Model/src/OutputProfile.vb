' Stores named output profiles: for each report number, whether it is output and its option flags,
' plus extra PDF files and the position where they are added. OutputProfiles creates items and
' looks up names. Each OutputProfile keeps three dictionaries keyed by report number, which the
' constructor, Import and LoadXml fill together and AppendXml writes out. The instrumentation
' diagram report keeps its options as named flags in a separate dictionary, while other reports
' keep an ordered list of unnamed flags. Import and LoadXml replace the dictionaries outright
' rather than merging into them.
Imports System.Linq

Public Class OutputProfiles

    Inherits CountKeyCollectionBase(Of Model.OutputProfiles, Model.OutputProfile)


    ''' <summary>
    ''' Returns a new profile owned by this collection under the given key.
    ''' </summary>
    Protected Overrides Function CreateItem(key As Integer) As Object
        Return New OutputProfile(Me, key)
    End Function
    ''' <summary>
    ''' Returns True at the first profile whose Name equals the argument; with no match, or an empty
    ''' collection, the function value stays False.
    ''' </summary>
    Public Function ContaintsName(ByVal name As String) As Boolean

        ContaintsName = False
        For Each prof As OutputProfile In Me
            If prof.Name = name Then
                Return True
            End If
        Next
    End Function
End Class

Public Class OutputProfile
    Inherits CountKeyObjectItemBase(Of Model.OutputProfiles, Model.OutputProfile)

    Public Name As String = ""
    ''' <summary>
    ''' Keyed by the integer value of ReportNo; the keys of IsOutput decide which reports Import
    ''' copies and AppendXml writes.
    ''' </summary>
    Public IsOutput As New Dictionary(Of Integer, Boolean)
    Public OptionState As New Dictionary(Of Integer, List(Of Boolean))

    ''' <summary>
    ''' Filled only for the InstrumentationDiagram key; the inner dictionary maps an option name to
    ''' its state.
    ''' </summary>
    Public InstrumentationDiagramOptionState As New Dictionary(Of Integer, Dictionary(Of String, Boolean))

    Public AddPdfPosition As AddPdfPositionKeys = AddPdfPositionKeys.StartPosition

    Public AddPdfFiles As New List(Of String)

    Sub New(ByVal ownerCollection As Model.OutputProfiles, ByVal key As Integer)
        MyBase.New(ownerCollection, key)
        ' Seeds every ReportNo with not-output and an empty option list, so lookups by report
        ' number succeed on a fresh profile.
        For Each repno As ReportNo In [Enum].GetValues(GetType(ReportNo))

            IsOutput(repno) = False
            Dim li As New List(Of Boolean)
            OptionState(repno) = li
            If repno = ReportNo.InstrumentationDiagram Then
                Dim dic As New Dictionary(Of String, Boolean)
                InstrumentationDiagramOptionState(repno) = dic
            End If
        Next
    End Sub


    ''' <summary>
    ''' Passing Nothing resets the profile to an empty name, every report not output, the start
    ''' position and no PDFs. Otherwise lists and dictionaries are copied into new instances, so
    ''' later edits on either profile do not reach the other.
    ''' </summary>
    Public Overrides Sub Import(item As OutputProfile)
        If item IsNot Nothing Then MyBase.Import(item)
        Name = If(item IsNot Nothing, item.Name, "")
        IsOutput = New Dictionary(Of Integer, Boolean)
        OptionState = New Dictionary(Of Integer, List(Of Boolean))
        InstrumentationDiagramOptionState = New Dictionary(Of Integer, Dictionary(Of String, Boolean))
        If item IsNot Nothing Then

            ' Only report numbers present in item.IsOutput are copied, and options without a
            ' matching IsOutput entry are dropped. A report with no option entry gets an empty
            ' list.
            For Each pair As KeyValuePair(Of Integer, Boolean) In item.IsOutput
                IsOutput.Add(pair.Key, pair.Value)
                Dim tmp As List(Of Boolean)
                If item.OptionState.ContainsKey(pair.Key) Then
                    tmp = New List(Of Boolean)(item.OptionState(pair.Key))
                Else
                    tmp = New List(Of Boolean)
                End If
                OptionState.Add(pair.Key, tmp)

                If pair.Key = ReportNo.InstrumentationDiagram Then

                    Dim tmpdic As Dictionary(Of String, Boolean)

                    If item.InstrumentationDiagramOptionState.ContainsKey(pair.Key) Then
                        tmpdic = New Dictionary(Of String, Boolean)(item.InstrumentationDiagramOptionState(pair.Key))
                    Else
                        tmpdic = New Dictionary(Of String, Boolean)()
                    End If
                    InstrumentationDiagramOptionState.Add(pair.Key, tmpdic)

                End If

            Next
        Else

            For Each repno As ReportNo In [Enum].GetValues(GetType(ReportNo))
                IsOutput(repno) = False
                Dim li As New List(Of Boolean)
                OptionState(repno) = li
            Next
        End If

        If item IsNot Nothing Then
            AddPdfPosition = item.AddPdfPosition
            AddPdfFiles = New List(Of String)(item.AddPdfFiles)
        Else
            AddPdfPosition = AddPdfPositionKeys.StartPosition
            AddPdfFiles = New List(Of String)
        End If
    End Sub
    ''' <summary>
    ''' Writes a Reports element with one Report child per IsOutput entry, holding the report
    ''' number, the output flag and Option children. For example, a report whose OptionState is
    ''' {True, False} gets two Option children with states "True" and "False", in list order. The
    ''' instrumentation diagram instead writes one Option per dictionary pair, carrying both name
    ''' and state.
    ''' </summary>
    Public Overrides Sub AppendXml(ByVal parent As System.Xml.XmlElement)
        Dim repsxe As System.Xml.XmlElement

        MyBase.AppendXml(parent)
        XmlTools.AppendValue(parent, AppConfig.OutputProfilesNames.NameValue, Name.ToString)
        XmlTools.AppendValue(parent, AppConfig.OutputProfilesNames.AddPdfPosValue, AddPdfPosition.ToString)
        If IsOutput IsNot Nothing Then
            repsxe = XmlTools.AppendElement(parent, AppConfig.OutputProfilesNames.ReportsKey)
            For Each pair As KeyValuePair(Of Integer, Boolean) In IsOutput
                Dim repxe As System.Xml.XmlElement = XmlTools.AppendElement(repsxe, AppConfig.OutputProfilesNames.ReportKey)
                XmlTools.AppendValue(repxe, AppConfig.OutputProfilesNames.ReportNoValue, pair.Key.ToString)
                XmlTools.AppendValue(repxe, AppConfig.OutputProfilesNames.IsOutputValue, pair.Value.ToString)
                If pair.Key = ReportNo.InstrumentationDiagram Then
                    If InstrumentationDiagramOptionState.ContainsKey(pair.Key) AndAlso InstrumentationDiagramOptionState(pair.Key) IsNot Nothing AndAlso InstrumentationDiagramOptionState(pair.Key).Count > 0 Then
                        Dim dic As Dictionary(Of String, Boolean) = InstrumentationDiagramOptionState(pair.Key)
                        For Each p As KeyValuePair(Of String, Boolean) In dic

                            Dim subv As System.Xml.XmlElement = XmlTools.AppendElement(repxe, AppConfig.OutputProfilesNames.OptionKey)
                            XmlTools.AppendValue(subv, AppConfig.OutputProfilesNames.NameValue, p.Key.ToString())
                            XmlTools.AppendValue(subv, AppConfig.OutputProfilesNames.IsStateValue, p.Value.ToString())

                        Next



                    End If
                Else
                    If OptionState.ContainsKey(pair.Key) AndAlso OptionState(pair.Key) IsNot Nothing AndAlso OptionState(pair.Key).Count > 0 Then
                        For Each pp As Boolean In OptionState(pair.Key)
                            Dim subv As System.Xml.XmlElement = XmlTools.AppendElement(repxe, AppConfig.OutputProfilesNames.OptionKey)
                            XmlTools.AppendValue(subv, AppConfig.OutputProfilesNames.IsStateValue, pp.ToString)
                        Next
                    End If
                End If
            Next
        End If

        ' The PDF list element is written only when there is at least one path; LoadXml treats a
        ' missing element as an empty list.
        If AddPdfFiles IsNot Nothing AndAlso AddPdfFiles.Count > 0 Then
            Dim pdfsxe As System.Xml.XmlElement = XmlTools.AppendElement(parent, AppConfig.OutputProfilesNames.AddPdfsKey)
            For Each pdf As String In AddPdfFiles
                Dim repxe As System.Xml.XmlElement = XmlTools.AppendElement(pdfsxe, AppConfig.OutputProfilesNames.PdfKey)
                XmlTools.AppendValue(repxe, AppConfig.OutputProfilesNames.PdfPathValue, pdf)

            Next

        End If
    End Sub
    ''' <summary>
    ''' Replaces all report dictionaries, so a report number absent from the XML is also absent
    ''' afterwards rather than defaulting to not-output.
    ''' </summary>
    Public Overrides Sub LoadXml(ByVal parent As System.Xml.XmlElement)
        MyBase.LoadXml(parent)
        Name = XmlTools.GetValue(parent, AppConfig.OutputProfilesNames.NameValue)

        ' An empty or unrecognised position falls back to StartPosition.
        If Not [Enum].TryParse(XmlTools.GetValue(parent, AppConfig.OutputProfilesNames.AddPdfPosValue), AddPdfPosition) Then
            AddPdfPosition = AddPdfPositionKeys.StartPosition
        End If
        IsOutput = New Dictionary(Of Integer, Boolean)
        OptionState = New Dictionary(Of Integer, List(Of Boolean))
        InstrumentationDiagramOptionState = New Dictionary(Of Integer, Dictionary(Of String, Boolean))
        Dim repsxe As System.Xml.XmlElement = XmlTools.GetChildElement(parent, AppConfig.OutputProfilesNames.ReportsKey)
        If repsxe IsNot Nothing Then
            For Each repxe As System.Xml.XmlElement In repsxe.ChildNodes
                Dim k As ReportNo = XmlTools.GetValue(repxe, AppConfig.OutputProfilesNames.ReportNoValue)
                Dim b As Boolean = XmlTools.GetValue(repxe, AppConfig.OutputProfilesNames.IsOutputValue)
                Dim li As New List(Of Boolean)

                For Each p As System.Xml.XmlElement In repxe.ChildNodes
                    Dim v As Boolean = XmlTools.GetValue(p, AppConfig.OutputProfilesNames.IsStateValue)
                    li.Add(v)

                Next

                ' Dictionary.Add throws an ArgumentException if the same report number appears
                ' twice under Reports.
                IsOutput.Add(k, b)
                OptionState.Add(k, li)

                ' For the instrumentation diagram, the same Option children are read a second time
                ' as name and state pairs into the separate dictionary.
                If k = ReportNo.InstrumentationDiagram Then
                    Dim dic As New Dictionary(Of String, Boolean)


                    For Each p As System.Xml.XmlElement In repxe.ChildNodes

                        Dim key As String = XmlTools.GetValue(p, AppConfig.OutputProfilesNames.NameValue)
                        Dim v As Boolean = XmlTools.GetValue(p, AppConfig.OutputProfilesNames.IsStateValue)
                        ' A repeated option name within one report throws here, as Add does not
                        ' overwrite.
                        dic.Add(key, v)

                    Next
                    InstrumentationDiagramOptionState.Add(k, dic)

                End If

            Next
        End If
        AddPdfFiles = New List(Of String)
        Dim psxe As System.Xml.XmlElement = XmlTools.GetChildElement(parent, AppConfig.OutputProfilesNames.AddPdfsKey)
        If psxe IsNot Nothing Then

            For Each pxe As System.Xml.XmlElement In psxe.ChildNodes
                Dim pdfpath As String = XmlTools.GetValue(pxe, AppConfig.OutputProfilesNames.PdfPathValue)

                ' Blank or whitespace-only paths are skipped.
                If Not String.IsNullOrWhiteSpace(pdfpath) Then
                    AddPdfFiles.Add(pdfpath)
                End If
            Next
        End If


    End Sub
End Class
