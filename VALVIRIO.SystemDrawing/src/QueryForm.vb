''' <summary>
''' Shows a modal confirmation dialog that lists the entries of a string dictionary before they are
''' appended or updated, and returns the user's DialogResult. The constructor passes the root to
''' DialogBase, builds the designer controls and then applies initializeWindow, so the form is ready
''' before DoModal is called. DoModal picks the label text and column set by mode, fills rows from
''' the dictionary's keys and values, widens narrow columns and then shows the form. An empty
''' dictionary returns None without showing anything.
''' </summary>
Public Class QueryForm
    Inherits DialogBase

    Public Enum QueryMode
        Append
        Update
    End Enum

    Public Sub New(ByVal root As Root)
        MyBase.New(root, False)

        '---------------------------------------------------------------------------
        '   この呼び出しは、Windows フォーム デザイナで必要です。
        '---------------------------------------------------------------------------
        InitializeComponent()

        '---------------------------------------------------------------------------
        '   InitializeComponet()呼び出しの後で初期化を追加します。
        '---------------------------------------------------------------------------
        initializeWindow(Me)

    End Sub

    ''' <summary>
    ''' If qMode holds a value that matches neither case, result stays None and the dialog is never
    ''' shown.
    ''' </summary>
    Public Function DoModal(ByVal qMode As QueryMode, ByVal dataDic As Dictionary(Of String, String)) As DialogResult
        Dim result As DialogResult = DialogResult.None

        If dataDic.Count = 0 Then
            result = DialogResult.None
            Return result
        End If

        ' Clearing both rows and headers lets one form instance be reused across calls without
        ' stacking old content.
        _lvw.Items.Clear()
        _lvw.Columns.Clear()

        Select Case qMode
            Case QueryMode.Append
                '[%1]は追加しますか？（項目名：マスタ一覧ID, マスタ名）
                _lbl.Text = Me.getString("D0001M0184")
                Dim ch1 As New ColumnHeader() With
                {
                    .Text = Me.getString("D0001F1325")
                }
                _lvw.Columns.Add(ch1)
                Dim ch2 As New ColumnHeader() With
                {
                    .Text = Me.getString("D0001F1326")
                }
                _lvw.Columns.Add(ch2)
                For Each dic As KeyValuePair(Of String, String) In dataDic
                    ' Each key fills the first column, and in Append mode the whole value fills
                    ' the second.
                    Dim lvi As ListViewItem = _lvw.Items.Add(dic.Key)
                    lvi.SubItems.Add(dic.Value)
                Next
                _lvw.AutoResizeColumns(ColumnHeaderAutoResizeStyle.ColumnContent)
                _lvw.AutoResizeColumns(ColumnHeaderAutoResizeStyle.None)
                ' Columns narrower than 100 after content sizing are raised to 100, so a 60-wide
                ' column becomes 100 and a 150-wide one stays.
                For Each ch As ColumnHeader In _lvw.Columns
                    If ch.Width < 100 Then
                        ch.Width = 100
                    End If
                Next
                result = Me.ShowDialog()
            Case QueryMode.Update
                '[%1]はデータが存在します。
                '更新を行いますか？（項目名：マスタ一覧ID, バージョンID1, バージョンID2）
                _lbl.Text = Me.getString("D0001M0185")
                Dim ch1 As New ColumnHeader() With
                {
                    .Text = Me.getString("D0001F1325")
                }
                _lvw.Columns.Add(ch1)
                Dim ch2 As New ColumnHeader() With
                {
                    .Text = Me.getString("D0001F1339")
                }
                _lvw.Columns.Add(ch2)
                Dim ch3 As New ColumnHeader() With
                {
                    .Text = Me.getString("D0001F1340")
                }
                _lvw.Columns.Add(ch3)

                For Each dic As KeyValuePair(Of String, String) In dataDic
                    Dim lvi As ListViewItem = _lvw.Items.Add(dic.Key)
                    ' Values are split on commas, so "3,4" gives the sub-items 3 and 4, and any
                    ' parts after the second are ignored. A value with no comma leaves the row
                    ' showing only its key.
                    Dim values() As String = dic.Value.Split(","c)
                    If values.Length >= 2 Then
                        Dim ver1 As String = values(0)
                        Dim ver2 As String = values(1)
                        lvi.SubItems.Add(ver1)
                        lvi.SubItems.Add(ver2)
                    End If
                Next
                _lvw.AutoResizeColumns(ColumnHeaderAutoResizeStyle.ColumnContent)
                _lvw.AutoResizeColumns(ColumnHeaderAutoResizeStyle.None)
                ' indx counts column positions, so the first column gets a minimum of 100 and
                ' every later column gets 200.
                Dim indx As Integer = 0
                For Each ch As ColumnHeader In _lvw.Columns
                    Dim MinWidth As Integer = 0
                    If indx = 0 Then
                        MinWidth = 100
                    Else
                        MinWidth = 200
                    End If
                    If ch.Width < MinWidth Then
                        ch.Width = MinWidth
                    End If
                    indx += 1
                Next
                ' The result of ShowDialog is returned unchanged to the caller.
                result = Me.ShowDialog()
        End Select

        Return result

    End Function


End Class
