' Represents one entry of a fixed error-check list, keyed by an integer and owned by a
' FixedErrorCheckItems collection through the generic base class. ReadFieldXML first fills TextID
' and a fallback name from a data row. SetLanguageText then maps TextID to a string-resource key
' and overwrites the name when the resource lookup yields text. The mapping is a fixed table
' inside SetLanguageText, so a new error check with a new TextID needs a Case there as well as a
' data row, or Name keeps the row's text.
Imports System.Resources
Imports MultiLanguageUtility.ResourceUtility

<Serializable()>
Public Class FixedErrorCheckItem
    Inherits DataFixedKeyObjectItemBase(Of FixedErrorCheckItems, Integer, FixedErrorCheckItem)

#Region " Constructor"
    ''' <summary>
    ''' Owner and key go straight to DataFixedKeyObjectItemBase; the collection's CreateItem calls
    ''' this constructor with itself as the owner.
    ''' </summary>
    Public Sub New(ByVal ownerCollection As FixedErrorCheckItems, ByVal key As Integer)
        MyBase.New(ownerCollection, key)
    End Sub
#End Region

#Region " Property"
    ''' <summary>
    ''' Selects the resource key in SetLanguageText; it stays 0 until ReadFieldXML runs, and 0
    ''' matches no Case, so such an item never gets translated text.
    ''' </summary>
    Protected _textID As Integer = 0

    Public ReadOnly Property TextID() As Integer
        Get
            Return _textID
        End Get
    End Property

    ''' <summary>
    ''' Starts as the row's "Name" column and is replaced only by a non-empty resource string.
    ''' </summary>
    Protected _name As String = ""
    Public ReadOnly Property Name() As String
        Get
            Return _name
        End Get
    End Property
#End Region


#Region "Multiple language process"
    ''' <summary>
    ''' Reads the "Name" column, where FixedDefaultValue reads "Text". The Key column is read by the
    ''' collection itself before this call.
    ''' </summary>
    Public Sub ReadFieldXML(ByRef dt As DataTable, ByVal dr As DataRow)
        Me._textID = FixedDatas.ReadFixedDataInteger(dt, dr, "TextID", 0)
        Me._name = FixedDatas.ReadFixedDataString(dt, dr, "Name", "")
    End Sub

    ''' <summary>
    ''' lang is consulted only for TextIDs 10004 and 10059. For every other ID the resulting text
    ''' depends solely on what GetInstance().GetString returns for the chosen key. A TextID with no
    ''' Case leaves key empty, and Name then stays unchanged.
    ''' </summary>
    Public Sub SetLanguageText(ByVal lang As LanguageKeys)
        Dim key As String = ""
        Select Case Me._textID
            Case 10001
                key = "D0001F0555"
            Case 10002
                key = "D0001F0556"
            Case 10003
                key = "D0001F0557"
            Case 10004
                'Pipe sizing check
                If lang <> LanguageKeys.English_NorthAmerica Then
                    key = "D0001F0558"
                Else
                    key = "D0001F0559"
                End If
            Case 10005
                key = "D0001F0560"
            Case 10006
                key = "D0001F0561"
            Case 10007
                key = "D0001F0562"
            Case 10008
                ' Poor quality of thermal insulation 							
                key = "D0001F0563"
            Case 10009
                key = "D0001F0564"
            Case 10010
                key = "D0001F0565"
            Case 10011
                key = "D0001F0566"
            Case 10012
                key = "D0001F0567"
            Case 10013
                key = "D0001F0568"
            Case 10014
                key = "D0001F0569"
            Case 10015
                key = "D0001F0570"
            Case 10016
                key = "D0001F0571"
            Case 10017
                key = "D0001F0572"
            Case 10018
                key = "D0001F0573"
            Case 10019
                key = "D0001F0574"
            Case 10020
                key = "D0001F0575"
            Case 10021
                key = "D0001F0576"
            Case 10022
                key = "D0001F0577"
            Case 10023
                key = "D0001F0578"
            Case 10024
                'If based_on_EXV_capacity_Then	OK! Please check proposed Fan Coil SA	
                key = "D0001F0579"
            Case 10025
                key = "D0001F0580"
            Case 10026
                key = "D0001F0581"
            Case 10027
                key = "D0001F0582"
            Case 10028
                key = "D0001F0583"
            Case 10029
                key = "D0001F0584"
            Case 10030
                key = "D0001F0585"
            Case 10031
                key = "D0001F0586"
            Case 10032
                key = "D0001F0587"
            Case 10033
                key = "D0001F0588"
            Case 10034
                key = "D0001F0589"
            Case 10035
                key = "D0001F0590"
            Case 10036
                key = "D0001F0591"
            Case 10037
                key = "D0001F0592"
            Case 10038
                key = "D0001F0593"
            Case 10039
                key = "D0001F0594"
            Case 10040
                key = "D0001F0595"
            Case 10041
                key = "D0001F0596"
            Case 10042
                key = "D0001F0597"
            Case 10043
                key = "D0001F0598"
            Case 10044
                key = "D0001F0599"
            Case 10045
                key = "D0001F0600"
            Case 10046
                key = "D0001F0601"
            Case 10047
                key = "D0001F0602"
            Case 10048
                key = "D0001F0603"
            Case 10049
                key = "D0001F0604"
            Case 10050
                key = "D0001F0605"
            Case 10051
                key = "D0001F0606"
            Case 10052
                key = "D0001F0607"
                ' The build region overrides the default here: a Japanese build uses D0001F1505
                ' for 10052, whatever lang is.
                If GetBuildRegionKey() = FirstRegionKeys.Japanese Then
                    key = "D0001F1505"
                End If
            Case 10053
                key = "D0001F0608"
            Case 10054
                key = "D0001F0609"
            Case 10055
                key = "D0001F0610"
            Case 10056
                key = "D0001F0611"
            Case 10057
                key = "D0001F0612"
            Case 10058
                key = "D0001F0613"
            Case 10059
                If lang = LanguageKeys.English_NorthAmerica Then
                    key = "D0001F0615"
                Else
                    key = "D0001F0614"
                End If
            Case 10060
                key = "D0001F0616"
            Case 10061
                key = "D0001F0617"
            Case 10062
                key = "D0001F0618"
            Case 10063
                key = "D0001F0619"
            Case 10064
                key = "D0001F0620"
            Case 10065
                key = "D0001F0621"
            Case 10066
                key = "D0001F0622"
            Case 10067
                key = "D0001F1022"
            Case 10068
                ' Refrigerant in PHX cannot be liquid or 2 phases	
                key = "D0001F1115"
            Case 10069
                key = "D0001F1116"
            Case 10070
                key = "D0001F1117"
            Case 10071
                key = "D0001F1118"
            Case 10072
                key = "D0001F1347"
            Case 10073
                key = "D0001F1348"
            Case 10074
                key = "D0001F1349"
            Case 10075
                key = "D0001F1414"
            Case 10076
                key = "D0001F1415"
            Case 10077
                key = "D0001F1416"
            Case 10078
                key = "D0001F1451"
            Case 10079
                key = "D0001F1452"
            Case 10080
                'If based_on_EXV_capacity=0 then Drain pump cannot exceed IDU nominal capacity. 
                key = "D0001F1465"
            Case 10081
                'ErrorCheckItem002
                key = "D0001F1502"
            Case 10082
                'ErrorCheckItem003
                key = "D0001F1503"
            Case 10083
                'ErrorCheckItem004
                key = "D0001F1504"

            Case 10084
                key = "D0001F1524"
            Case 10085
                key = "D0001F1525"
            Case 10086
                key = "D0001F1526"
            Case 10087
                key = "D0001F1528"
            Case 10088
                'Avoid having individual electrical box. Find solution	
                key = "D0001F1565"
            Case 10089
                ' Drain disharge point should not be higher than IDU inlet water point	
                key = "D0001F0569"
            Case 10090
                key = "D0001F0570"
            Case 10091
                ' Outdoor unit too tall for indoor control	
                key = "D0001F1566"

            Case 100001
                key = "D0063M0242"
            Case 100010
                key = "D0063M0024"
            Case 100011
                key = "D0063M0025"
            Case 100012
                key = "D0063M0026"
            Case 100013
                key = "D0063M0027"
            Case 100014
                key = "D0063M0028"
            Case 100015
                key = "D0063M0029"
            ' 100016 to 100019 reuse the keys of 100011, 100013, 100010 and 100012 in that order,
            ' and 100022 below reuses the key of 100020.
            Case 100016
                key = "D0063M0025"
            Case 100017
                key = "D0063M0027"
            Case 100018
                key = "D0063M0024"
            Case 100019
                key = "D0063M0026"
            Case 100020 ' Condensability software message	
                key = "D0063M0068"
            Case 100021 ' Thermal conductivity software message	
                key = "D0063M0074"
            Case 100022 ' Condensability software message	
                key = "D0063M0068"
            ' 100002 through 100009 match but assign nothing, so key stays empty and the name read
            ' from the row is kept.
            Case 100002
            Case 100003
            Case 100004
            Case 100005
            Case 100006
            Case 100007
            Case 100008
            Case 100009
        End Select

        ' An empty key skips the resource lookup, and a null or empty resource string also leaves
        ' Name as it was, so a missing translation never blanks the name.
        If key <> "" Then
            Dim str As String = GetInstance().GetString(key)
            If Not String.IsNullOrEmpty(str) Then
                Me._name = str
            End If
        End If

    End Sub
#End Region

End Class
