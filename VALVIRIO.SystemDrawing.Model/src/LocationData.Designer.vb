<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class LocationData
    Inherits DialogBaseBase

    'フォームがコンポーネントの一覧をクリーンアップするために dispose をオーバーライドします。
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

    'Windows フォーム デザイナーで必要です。
    Private components As System.ComponentModel.IContainer

    'メモ: 以下のプロシージャは Windows フォーム デザイナーで必要です。
    'Windows フォーム デザイナーを使用して変更できます。  
    'コード エディターを使って変更しないでください。
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
    Me._okButton = New System.Windows.Forms.Button()
    Me.Label11 = New System.Windows.Forms.Label()
    Me.Label10 = New System.Windows.Forms.Label()
    Me.Label9 = New System.Windows.Forms.Label()
    Me.Label8 = New System.Windows.Forms.Label()
    Me.Label7 = New System.Windows.Forms.Label()
    Me.Label6 = New System.Windows.Forms.Label()
    Me.Label5 = New System.Windows.Forms.Label()
    Me.Label4 = New System.Windows.Forms.Label()
    Me.Label3 = New System.Windows.Forms.Label()
    Me.Label2 = New System.Windows.Forms.Label()
    Me.Label1 = New System.Windows.Forms.Label()
    Me._closeButton = New System.Windows.Forms.Button()
    Me._countryComboBox = New System.Windows.Forms.ComboBox()
    Me._mailTextBox = New System.Windows.Forms.TextBox()
    Me._telNoTextBox = New System.Windows.Forms.TextBox()
    Me._contactTextBox = New System.Windows.Forms.TextBox()
    Me._postCodeTextBox = New System.Windows.Forms.TextBox()
    Me._countyTextBox = New System.Windows.Forms.TextBox()
    Me._townCityTextBox = New System.Windows.Forms.TextBox()
    Me._add3TextBox = New System.Windows.Forms.TextBox()
    Me._add2TextBox = New System.Windows.Forms.TextBox()
    Me._add1TextBox = New System.Windows.Forms.TextBox()
    Me._descriptionTextBox = New System.Windows.Forms.TextBox()
    Me.SuspendLayout()
    '
    '_okButton
    '
    Me._okButton.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
    Me._okButton.Location = New System.Drawing.Point(257, 350)
    Me._okButton.Margin = New System.Windows.Forms.Padding(3, 4, 0, 0)
    Me._okButton.Name = "_okButton"
    Me._okButton.Size = New System.Drawing.Size(75, 23)
    Me._okButton.TabIndex = 12
    Me._okButton.Tag = ""
    Me._okButton.Text = "OK"
    Me._okButton.UseVisualStyleBackColor = True
    '
    'Label11
    '
    Me.Label11.AutoSize = True
    Me.Label11.Location = New System.Drawing.Point(11, 316)
    Me.Label11.Name = "Label11"
    Me.Label11.Size = New System.Drawing.Size(39, 15)
    Me.Label11.TabIndex = 33
    Me.Label11.Tag = "D0025F0016"
    Me.Label11.Text = "Email"
    '
    'Label10
    '
    Me.Label10.AutoSize = True
    Me.Label10.Location = New System.Drawing.Point(11, 286)
    Me.Label10.Name = "Label10"
    Me.Label10.Size = New System.Drawing.Size(42, 15)
    Me.Label10.TabIndex = 32
    Me.Label10.Tag = "D0025F0015"
    Me.Label10.Text = "Tel No"
    '
    'Label9
    '
    Me.Label9.AutoSize = True
    Me.Label9.Location = New System.Drawing.Point(11, 256)
    Me.Label9.Name = "Label9"
    Me.Label9.Size = New System.Drawing.Size(49, 15)
    Me.Label9.TabIndex = 31
    Me.Label9.Tag = "D0025F0014"
    Me.Label9.Text = "Contact"
    '
    'Label8
    '
    Me.Label8.AutoSize = True
    Me.Label8.Location = New System.Drawing.Point(11, 226)
    Me.Label8.Name = "Label8"
    Me.Label8.Size = New System.Drawing.Size(49, 15)
    Me.Label8.TabIndex = 30
    Me.Label8.Tag = "D0025F0013"
    Me.Label8.Text = "Country"
    '
    'Label7
    '
    Me.Label7.AutoSize = True
    Me.Label7.Location = New System.Drawing.Point(11, 196)
    Me.Label7.Name = "Label7"
    Me.Label7.Size = New System.Drawing.Size(65, 15)
    Me.Label7.TabIndex = 29
    Me.Label7.Tag = "D0025F0012"
    Me.Label7.Text = "Post Code"
    '
    'Label6
    '
    Me.Label6.AutoSize = True
    Me.Label6.Location = New System.Drawing.Point(11, 166)
    Me.Label6.Name = "Label6"
    Me.Label6.Size = New System.Drawing.Size(45, 15)
    Me.Label6.TabIndex = 28
    Me.Label6.Tag = "D0025F0011"
    Me.Label6.Text = "County"
    '
    'Label5
    '
    Me.Label5.AutoSize = True
    Me.Label5.Location = New System.Drawing.Point(11, 136)
    Me.Label5.Name = "Label5"
    Me.Label5.Size = New System.Drawing.Size(59, 15)
    Me.Label5.TabIndex = 27
    Me.Label5.Tag = "D0025F0010"
    Me.Label5.Text = "Town/City"
    '
    'Label4
    '
    Me.Label4.AutoSize = True
    Me.Label4.Location = New System.Drawing.Point(11, 106)
    Me.Label4.Name = "Label4"
    Me.Label4.Size = New System.Drawing.Size(35, 15)
    Me.Label4.TabIndex = 26
    Me.Label4.Tag = "D0025F0009"
    Me.Label4.Text = "Add3"
    '
    'Label3
    '
    Me.Label3.AutoSize = True
    Me.Label3.Location = New System.Drawing.Point(11, 76)
    Me.Label3.Name = "Label3"
    Me.Label3.Size = New System.Drawing.Size(35, 15)
    Me.Label3.TabIndex = 25
    Me.Label3.Tag = "D0025F0008"
    Me.Label3.Text = "Add2"
    '
    'Label2
    '
    Me.Label2.AutoSize = True
    Me.Label2.Location = New System.Drawing.Point(11, 46)
    Me.Label2.Name = "Label2"
    Me.Label2.Size = New System.Drawing.Size(35, 15)
    Me.Label2.TabIndex = 24
    Me.Label2.Tag = "D0025F0007"
    Me.Label2.Text = "Add1"
    '
    'Label1
    '
    Me.Label1.AutoSize = True
    Me.Label1.Location = New System.Drawing.Point(11, 16)
    Me.Label1.Name = "Label1"
    Me.Label1.Size = New System.Drawing.Size(70, 15)
    Me.Label1.TabIndex = 23
    Me.Label1.Tag = "D0025F0018"
    Me.Label1.Text = "Description"
    '
    '_closeButton
    '
    Me._closeButton.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
    Me._closeButton.DialogResult = System.Windows.Forms.DialogResult.Cancel
    Me._closeButton.Location = New System.Drawing.Point(338, 350)
    Me._closeButton.Margin = New System.Windows.Forms.Padding(3, 4, 0, 0)
    Me._closeButton.Name = "_closeButton"
    Me._closeButton.Size = New System.Drawing.Size(75, 23)
    Me._closeButton.TabIndex = 13
    Me._closeButton.Tag = "D0025F0022"
    Me._closeButton.Text = "Close"
    Me._closeButton.UseVisualStyleBackColor = True
    '
    '_countryComboBox
    '
    Me._countryComboBox.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
    Me._countryComboBox.FormattingEnabled = True
    Me._countryComboBox.Location = New System.Drawing.Point(131, 223)
    Me._countryComboBox.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
    Me._countryComboBox.Name = "_countryComboBox"
    Me._countryComboBox.Size = New System.Drawing.Size(278, 23)
    Me._countryComboBox.TabIndex = 8
    '
    '_mailTextBox
    '
    Me._mailTextBox.Location = New System.Drawing.Point(131, 313)
    Me._mailTextBox.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
    Me._mailTextBox.Name = "_mailTextBox"
    Me._mailTextBox.Size = New System.Drawing.Size(278, 21)
    Me._mailTextBox.TabIndex = 11
    '
    '_telNoTextBox
    '
    Me._telNoTextBox.Location = New System.Drawing.Point(131, 283)
    Me._telNoTextBox.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
    Me._telNoTextBox.Name = "_telNoTextBox"
    Me._telNoTextBox.Size = New System.Drawing.Size(278, 21)
    Me._telNoTextBox.TabIndex = 10
    '
    '_contactTextBox
    '
    Me._contactTextBox.Location = New System.Drawing.Point(131, 253)
    Me._contactTextBox.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
    Me._contactTextBox.Name = "_contactTextBox"
    Me._contactTextBox.Size = New System.Drawing.Size(278, 21)
    Me._contactTextBox.TabIndex = 9
    '
    '_postCodeTextBox
    '
    Me._postCodeTextBox.Location = New System.Drawing.Point(131, 193)
    Me._postCodeTextBox.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
    Me._postCodeTextBox.Name = "_postCodeTextBox"
    Me._postCodeTextBox.Size = New System.Drawing.Size(116, 21)
    Me._postCodeTextBox.TabIndex = 7
    '
    '_countyTextBox
    '
    Me._countyTextBox.Location = New System.Drawing.Point(131, 163)
    Me._countyTextBox.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
    Me._countyTextBox.Name = "_countyTextBox"
    Me._countyTextBox.Size = New System.Drawing.Size(238, 21)
    Me._countyTextBox.TabIndex = 6
    '
    '_townCityTextBox
    '
    Me._townCityTextBox.Location = New System.Drawing.Point(131, 133)
    Me._townCityTextBox.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
    Me._townCityTextBox.Name = "_townCityTextBox"
    Me._townCityTextBox.Size = New System.Drawing.Size(238, 21)
    Me._townCityTextBox.TabIndex = 5
    '
    '_add3TextBox
    '
    Me._add3TextBox.Location = New System.Drawing.Point(131, 103)
    Me._add3TextBox.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
    Me._add3TextBox.Name = "_add3TextBox"
    Me._add3TextBox.Size = New System.Drawing.Size(238, 21)
    Me._add3TextBox.TabIndex = 4
    '
    '_add2TextBox
    '
    Me._add2TextBox.Location = New System.Drawing.Point(131, 73)
    Me._add2TextBox.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
    Me._add2TextBox.Name = "_add2TextBox"
    Me._add2TextBox.Size = New System.Drawing.Size(238, 21)
    Me._add2TextBox.TabIndex = 3
    '
    '_add1TextBox
    '
    Me._add1TextBox.Location = New System.Drawing.Point(131, 43)
    Me._add1TextBox.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
    Me._add1TextBox.Name = "_add1TextBox"
    Me._add1TextBox.Size = New System.Drawing.Size(238, 21)
    Me._add1TextBox.TabIndex = 2
    '
    '_descriptionTextBox
    '
    Me._descriptionTextBox.Location = New System.Drawing.Point(131, 13)
    Me._descriptionTextBox.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
    Me._descriptionTextBox.Name = "_descriptionTextBox"
    Me._descriptionTextBox.Size = New System.Drawing.Size(278, 21)
    Me._descriptionTextBox.TabIndex = 1
    '
    'LocationData
    '
    Me.AcceptButton = Me._okButton
    Me.AutoScaleDimensions = New System.Drawing.SizeF(96.0!, 96.0!)
    Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Dpi
    Me.CancelButton = Me._closeButton
    Me.ClientSize = New System.Drawing.Size(422, 382)
    Me.Controls.Add(Me._okButton)
    Me.Controls.Add(Me.Label11)
    Me.Controls.Add(Me.Label10)
    Me.Controls.Add(Me.Label9)
    Me.Controls.Add(Me.Label8)
    Me.Controls.Add(Me.Label7)
    Me.Controls.Add(Me.Label6)
    Me.Controls.Add(Me.Label5)
    Me.Controls.Add(Me.Label4)
    Me.Controls.Add(Me.Label3)
    Me.Controls.Add(Me.Label2)
    Me.Controls.Add(Me.Label1)
    Me.Controls.Add(Me._closeButton)
    Me.Controls.Add(Me._countryComboBox)
    Me.Controls.Add(Me._mailTextBox)
    Me.Controls.Add(Me._telNoTextBox)
    Me.Controls.Add(Me._contactTextBox)
    Me.Controls.Add(Me._postCodeTextBox)
    Me.Controls.Add(Me._countyTextBox)
    Me.Controls.Add(Me._townCityTextBox)
    Me.Controls.Add(Me._add3TextBox)
    Me.Controls.Add(Me._add2TextBox)
    Me.Controls.Add(Me._add1TextBox)
    Me.Controls.Add(Me._descriptionTextBox)
    Me.Font = New System.Drawing.Font("Arial", 9.0!)
    Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
    Me.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
    Me.MaximizeBox = False
    Me.MinimizeBox = False
    Me.Name = "LocationData"
    Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
    Me.Text = "LocationData"
    Me.ResumeLayout(False)
    Me.PerformLayout()

  End Sub
  Friend WithEvents _descriptionTextBox As System.Windows.Forms.TextBox
  Friend WithEvents _add1TextBox As System.Windows.Forms.TextBox
  Friend WithEvents _add2TextBox As System.Windows.Forms.TextBox
  Friend WithEvents _countyTextBox As System.Windows.Forms.TextBox
  Friend WithEvents _townCityTextBox As System.Windows.Forms.TextBox
  Friend WithEvents _add3TextBox As System.Windows.Forms.TextBox
  Friend WithEvents _postCodeTextBox As System.Windows.Forms.TextBox
  Friend WithEvents _mailTextBox As System.Windows.Forms.TextBox
  Friend WithEvents _telNoTextBox As System.Windows.Forms.TextBox
  Friend WithEvents _contactTextBox As System.Windows.Forms.TextBox
  Friend WithEvents _countryComboBox As System.Windows.Forms.ComboBox
  Friend WithEvents _closeButton As System.Windows.Forms.Button
  Friend WithEvents Label1 As System.Windows.Forms.Label
  Friend WithEvents Label2 As System.Windows.Forms.Label
  Friend WithEvents Label3 As System.Windows.Forms.Label
  Friend WithEvents Label4 As System.Windows.Forms.Label
  Friend WithEvents Label5 As System.Windows.Forms.Label
  Friend WithEvents Label6 As System.Windows.Forms.Label
  Friend WithEvents Label7 As System.Windows.Forms.Label
  Friend WithEvents Label8 As System.Windows.Forms.Label
  Friend WithEvents Label9 As System.Windows.Forms.Label
  Friend WithEvents Label10 As System.Windows.Forms.Label
  Friend WithEvents Label11 As System.Windows.Forms.Label
  Friend WithEvents _okButton As System.Windows.Forms.Button
End Class
