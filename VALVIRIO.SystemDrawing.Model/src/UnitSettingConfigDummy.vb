''' <summary>
''' Hands the given Document to UnitSettiong.LoadData when the form is built, then to
''' UnitSettiong.SaveData when the close button is clicked, and closes with OK.
''' </summary>
Public Class UnitSettingConfigDummy
    Dim _document As Document = Nothing

    ''' <summary>
    ''' コンストラクタ
    ''' </summary>
    Public Sub New(document As Document)
        InitializeComponent()

        ' Kept so the close handler saves to the same document that was loaded.
        _document = document

        UnitSettiong.LoadData(document)
    End Sub

    Private Sub Button1_Click(sender As Object, e As EventArgs) Handles _closeButton.Click
        ' Saving runs before DialogResult is set and the form closes.
        UnitSettiong.SaveData(_document)

        Me.DialogResult = System.Windows.Forms.DialogResult.OK
        Me.Close()
    End Sub
End Class
