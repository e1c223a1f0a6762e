' Loads the pipe-mark table from an OLE DB connection into a key-sorted list and looks up the mark
' for a given tube. ReadField keeps only rows with a positive Key and ignores later rows that
' repeat a key. GetTubeMark scans the rows in ascending key order and returns the first mark whose
' pipe type and sizes match, or "-" when none does.
Imports System.Windows.Forms

Public Class FixedTubeMarks

    Protected Structure RowData
        '【配管種類】
        Friend Type As GlobalModule.TubeTypes
        '【配管記号】
        Friend Mark As String
        '【ガス管】
        Friend GazPipe As Decimal
        '【液管】
        Friend LiquidPipe As Decimal
        '【吐出管】
        Friend DischargePipe As Decimal
    End Structure

    '【図面枠定数の行データリスト】
    Private _markList As New System.Collections.Generic.SortedList(Of Integer, RowData)

    Public Sub New(ByVal cn As System.Data.OleDb.OleDbConnection)
        Dim cmd As New System.Data.OleDb.OleDbCommand("SELECT * FROM [配管記号]", cn)
        ' ExecuteReader needs an open connection. Using disposes the reader even if ReadField
        ' throws.
        Using dr As System.Data.OleDb.OleDbDataReader = cmd.ExecuteReader

        While dr.Read

            ReadField(dr)

        End While
        End Using
    End Sub

    Private Sub ReadField(ByVal dr As System.Data.OleDb.OleDbDataReader)
        Dim key As Integer = GlobalModule.ReadDBInteger(dr, "Key")
        If key > 0 Then
            Dim rowDataStr As New RowData
            rowDataStr.Type = GlobalModule.ReadDBInteger(dr, "Type")
            rowDataStr.Mark = dr("Mark")
            rowDataStr.GazPipe = GlobalModule.ReadDBDecimal(dr, "GazPipe")
            rowDataStr.LiquidPipe = GlobalModule.ReadDBDecimal(dr, "LiquidPipe")
            rowDataStr.DischargePipe = GlobalModule.ReadDBDecimal(dr, "DischargePipe")

            If _markList.ContainsKey(key) = False Then
                '新規
                _markList.Add(key, rowDataStr)
            End If
        End If
    End Sub

    ''' <summary>
    ''' 指定された配管の配管記号を取得する
    ''' </summary>
    ''' <param name="tb"></param>
    ''' <returns></returns>
    Public Function GetTubeMark(ByVal tb As Tube) As String
        GetTubeMark = "-"

        ' SortedList enumerates in ascending key order, so when several rows match, the
        ' lowest-keyed row wins.
        For Each rd As RowData In _markList.Values
            If tb.Type = rd.Type AndAlso tb.GetPipeSize.Gaz = rd.GazPipe AndAlso tb.GetPipeSize.Liquid = rd.LiquidPipe Then
                If tb.Type = TubeTypes._3Way Then
                    ' For three-way tubes, a row with DischargePipe 0 matches any discharge size,
                    ' while a nonzero value must equal the tube's discharge size. A discharge
                    ' mismatch leaves "-" in place, and the scan continues.
                    If rd.DischargePipe = 0 Then
                        GetTubeMark = rd.Mark
                    ElseIf tb.GetPipeSize.Discharge = rd.DischargePipe Then
                        GetTubeMark = rd.Mark
                    End If
                Else
                    GetTubeMark = rd.Mark
                End If

                If GetTubeMark <> "-" Then
                    Exit For
                End If
            End If
        Next

    End Function

End Class
