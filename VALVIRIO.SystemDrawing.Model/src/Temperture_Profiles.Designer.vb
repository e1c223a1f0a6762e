<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class Temperture_Profiles
    Inherits DialogBaseBase

    'Форма переопределяет dispose для очистки списка компонентов.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

    'Является обязательной для конструктора форм Windows Forms
    Private components As System.ComponentModel.IContainer

    'Примечание: следующая процедура является обязательной для конструктора форм Windows Forms
    'Для ее изменения используйте конструктор форм Windows Form.  
    'Не изменяйте ее в редакторе исходного кода.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(Temperture_Profiles))
        Me._okButton = New System.Windows.Forms.Button
        Me._cancelButton = New System.Windows.Forms.Button
        Me._profileGrid = New C1.Win.C1FlexGrid.C1FlexGrid
        CType(Me._profileGrid, System.ComponentModel.ISupportInitialize).BeginInit()

        Me.SuspendLayout()
        '
        '_okButton
        '
        Me._okButton.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me._okButton.Font = New System.Drawing.Font("Arial", 9.0!)
        Me._okButton.Location = New System.Drawing.Point(551, 240)
        Me._okButton.Name = "_okButton"
        Me._okButton.Size = New System.Drawing.Size(75, 23)
        Me._okButton.TabIndex = 2
        Me._okButton.Tag = "D0027F0007"
        Me._okButton.Text = "OK"
        Me._okButton.UseVisualStyleBackColor = True
        '
        '_cancelButton
        '
        Me._cancelButton.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me._cancelButton.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me._cancelButton.Font = New System.Drawing.Font("Arial", 9.0!)
        Me._cancelButton.Location = New System.Drawing.Point(632, 240)
        Me._cancelButton.Name = "_cancelButton"
        Me._cancelButton.Size = New System.Drawing.Size(75, 23)
        Me._cancelButton.TabIndex = 3
        Me._cancelButton.Tag = "D0027F0008"
        Me._cancelButton.Text = "Cancel"
        Me._cancelButton.UseVisualStyleBackColor = True
        '
        '_profileGrid
        '
        Me._profileGrid.AllowDragging = C1.Win.C1FlexGrid.AllowDraggingEnum.None
        Me._profileGrid.AllowEditing = False
        Me._profileGrid.AllowMergingFixed = C1.Win.C1FlexGrid.AllowMergingEnum.Fixed
        Me._profileGrid.AllowResizing = C1.Win.C1FlexGrid.AllowResizingEnum.None
        Me._profileGrid.AllowSorting = C1.Win.C1FlexGrid.AllowSortingEnum.None
        Me._profileGrid.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me._profileGrid.BorderStyle = C1.Win.C1FlexGrid.Util.BaseControls.BorderStyleEnum.FixedSingle
        Me._profileGrid.ColumnInfo = resources.GetString("_profileGrid.ColumnInfo")
        Me._profileGrid.FocusRect = C1.Win.C1FlexGrid.FocusRectEnum.None
        Me._profileGrid.Font = New System.Drawing.Font("Arial", 9.0!)
        Me._profileGrid.Location = New System.Drawing.Point(12, 12)
        Me._profileGrid.Name = "_profileGrid"
        Me._profileGrid.Rows.Count = 3
        Me._profileGrid.Rows.DefaultSize = 18
        Me._profileGrid.Rows.Fixed = 2
        Me._profileGrid.ScrollOptions = C1.Win.C1FlexGrid.ScrollFlags.AlwaysVisible
        Me._profileGrid.SelectionMode = C1.Win.C1FlexGrid.SelectionModeEnum.Row
        Me._profileGrid.Size = New System.Drawing.Size(693, 217)
        Me._profileGrid.StyleInfo = resources.GetString("_profileGrid.StyleInfo")
        Me._profileGrid.TabIndex = 1
        '
        'Temperture_Profiles
        '
        Me.AcceptButton = Me._okButton
        Me.AutoScaleDimensions = New System.Drawing.SizeF(96.0!, 96.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Dpi
        Me.CancelButton = Me._cancelButton
        Me.ClientSize = New System.Drawing.Size(717, 271)
        Me.Controls.Add(Me._profileGrid)
        Me.Controls.Add(Me._cancelButton)
        Me.Controls.Add(Me._okButton)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "Temperture_Profiles"
        Me.Text = "Temperture Profiles"
        CType(Me._profileGrid, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents _okButton As System.Windows.Forms.Button
    Friend WithEvents _cancelButton As System.Windows.Forms.Button
    Friend WithEvents _profileGrid As C1.Win.C1FlexGrid.C1FlexGrid
End Class
