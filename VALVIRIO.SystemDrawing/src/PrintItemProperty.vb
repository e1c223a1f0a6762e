''' <summary>
''' Dialog for editing a print item's name and orientation: the constructor fills the text box and
''' orientation list from the item and restores the saved window position, the caller then calls
''' ReflectionInputData to copy the edits onto an item, and closing saves the window bounds.
''' </summary>
Public Class PrintItemProperty
    Inherits DialogBase

    Private _printItem As VALVIRIO.SystemDrawing.Model.SystemDiaglamPrintItem = Nothing

    Public Sub New( _
        ByVal root As Root, _
        ByVal pi As VALVIRIO.SystemDrawing.Model.SystemDiaglamPrintItem _
    )
        MyBase.New(root)

        InitializeComponent()
        InitializeForm()

        ' Manual start position is needed so the saved Location is honoured rather than overridden
        ' by Windows placement.
        StartPosition = FormStartPosition.Manual
        Location = _root.AppConfig.GetFormLocation(Me)
        _root.AppConfig.SetFormPosInScreen(Me)

        _printItem = pi
        printItemNameTextBox.Text = _printItem.Text

        ' Items are added before SelectedItem is set.
        Me._orientationComboBox.Items.Clear()
        Me._orientationComboBox.Items.Add(VALVIRIO.SystemDrawing.Model.SystemDiaglamPrintItem.OrientationMode.Landscape)
        Me._orientationComboBox.Items.Add(VALVIRIO.SystemDrawing.Model.SystemDiaglamPrintItem.OrientationMode.Portrait)
        Me._orientationComboBox.SelectedItem = pi.Orientation

        initializeWindow(Me)
        Dim tag As String = Me.getString("D0016F0005")
        Me.Text = tag
    End Sub

    ''' <summary>
    ''' Writes to the item passed here, not the one stored by the constructor.
    ''' </summary>
    Public Sub ReflectionInputData(ByVal pi As VALVIRIO.SystemDrawing.Model.SystemDiaglamPrintItem)
        pi.Text = Me.printItemNameTextBox.Text
        pi.Orientation = CType(Me._orientationComboBox.SelectedItem, VALVIRIO.SystemDrawing.Model.SystemDiaglamPrintItem.OrientationMode)

    End Sub

    Private Sub PrintItemProperty_FormClosed( _
        ByVal sender As System.Object, _
        ByVal e As System.Windows.Forms.FormClosedEventArgs) _
        Handles Me.FormClosed

        ' Saves the window bounds so GetFormLocation can restore them next time.
        Me._root.AppConfig.SetFormBounds(Me)

    End Sub
End Class
