' Shows a dialog that edits the AutoCAD 3D export options of an IsometricData object in place. The
' constructor builds the controls, keeps the item, sets the title from a string key and copies the
' item's legend, label orientation and border flag into radio buttons and a checkbox. OK writes
' the control states back into that same item and then closes with OK. Cancel closes without
' writing, so the item changes only through OK.
Imports VALVIRIO.SystemDrawing.Model
Imports System.IO

Partial Public Class AutoCad3DExportDialog
    Inherits DialogBase
    Public Sub New(item As IsometricData)
        MyBase.New()

        Me.InitializeComponent()

        ' Stored before LoadData so that OK can save back to the same object; with a null item the
        ' controls keep their designer states and OK saves nothing.
        Me._item = item

        Me.initializeWindow(Me)

        Dim _AutoCad3DExportDialogText As String = Me.getString("D0074F0000")
        Me.Text = _AutoCad3DExportDialogText

        If Me._item IsNot Nothing Then
            Me.LoadData(item)
        End If
    End Sub
    Private _item As IsometricData = Nothing

    Private Sub _okButton_Click(sender As Object, e As EventArgs) Handles _okButton.Click
        If Me._item IsNot Nothing Then
            Me.SaveData(Me._item)
        End If

        Me.DialogResult = DialogResult.OK
    End Sub

    Private Sub _cancelButton_Click(sender As Object, e As EventArgs) Handles _cancelButton.Click
        Me.DialogResult = DialogResult.Cancel
    End Sub

    Private Sub LoadData(item As IsometricData)
        Me._fileNameLabel.Text = Path.GetFileName(item.FileName)

        ' A value that matches neither key checks no button here, so the button states set in the
        ' designer stay.
        If item.ModelNumberLegendOptions = IsometricDrawingPage.LegendOptionKeys.LegendTable Then
            Me._legendTableRadioButton.Checked = True
        ElseIf item.ModelNumberLegendOptions = IsometricDrawingPage.LegendOptionKeys.FullModelNumbers Then
            Me._fullModelNumbersRadioButton.Checked = True
        End If

        If item.TextOrientationOptions = IsometricDrawingPage.TextOrientationOptionKeys.LabelsFaceCamera Then
            Me._labelsFaceCameraRadioButton.Checked = True
        ElseIf item.TextOrientationOptions = IsometricDrawingPage.TextOrientationOptionKeys.LabelsOnFloorPlane Then
            Me._labelsOnFloorPlaneRadioButton.Checked = True
        End If

        Me._includeBorderCheckBox.Checked = item.IncludeBorderAndProjectsSystemDetails
    End Sub

    Private Sub SaveData(item As IsometricData)
        ' If neither button is checked, the item keeps its existing legend option; the same holds
        ' for text orientation below.
        If Me._legendTableRadioButton.Checked Then
            item.ModelNumberLegendOptions = IsometricDrawingPage.LegendOptionKeys.LegendTable
        ElseIf Me._fullModelNumbersRadioButton.Checked Then
            item.ModelNumberLegendOptions = IsometricDrawingPage.LegendOptionKeys.FullModelNumbers
        End If

        If Me._labelsFaceCameraRadioButton.Checked Then
            item.TextOrientationOptions = IsometricDrawingPage.TextOrientationOptionKeys.LabelsFaceCamera
        ElseIf Me._labelsOnFloorPlaneRadioButton.Checked Then
            item.TextOrientationOptions = IsometricDrawingPage.TextOrientationOptionKeys.LabelsOnFloorPlane
        End If

        item.IncludeBorderAndProjectsSystemDetails = Me._includeBorderCheckBox.Checked
    End Sub
End Class
