' Lets the user pick at most one battery-kit option for a flow selector, shutoff valve or leak
' detector interface, reached either directly or through a Comment's owner. The constructor
' resolves the unit, fills the combo from the visible battery-kit options and preselects the
' unit's first stored option. Selection changes refresh the quantity label. OK replaces the unit's
' option list with the chosen option, repeated once per kit, while Cancel leaves the unit
' untouched.
Imports VALVIRIO.SystemDrawing.Model

Public Class BatteryKitDialog
    Inherits DialogBase

    ''' <summary>
    ''' Number of copies written on OK; stays 1 unless the flow selector's master is multi.
    ''' </summary>
    Private _kitCount As Integer = 1
    Private _nonStr As String = ""
    Private _qtyStr As String = ""
    Private _fs As FlowSelector = Nothing
    Private _sv As ShutoffValve = Nothing
    Private _ldif As LeakDetectorIF = Nothing

    Public Sub New(ByVal unit As Object, ByVal root As VALVIRIO.SystemDrawing.Root)
        MyBase.New(root)
        InitializeComponent()

        Me.initializeWindow(Me)

        Dim allOpts = From op In FixedDatas.IndoorUnit_Options
                      Where op.HideFlag = False AndAlso op.IsBatteryKit = True
        _nonStr = Me.getString("D0020F0101") ' (非選択)
        _qtyStr = Me.getString("D0001F1140") & " : " ' Qty.

        Dim defOp As FixedIndoorUnit_Option = Nothing

        _fs = TryCast(unit, FlowSelector)
        If _fs Is Nothing AndAlso TypeOf unit Is Comment Then
            _fs = TryCast(CType(unit, Comment).OwnerObject, FlowSelector)
        End If
        If _fs IsNot Nothing Then
            If _fs.Master IsNot Nothing AndAlso _fs.Master.IsMulti Then
                ' Integer division gives one kit per four branches, so 10 branches gives 2 kits
                ' and 3 branches gives 0.
                _kitCount = _fs.Master.BranchCount \ 4
            End If
            If _fs.Options.Any() Then
                defOp = _fs.Options.First()
            End If
        End If

        _sv = TryCast(unit, ShutoffValve)
        If _sv Is Nothing AndAlso TypeOf unit Is Comment Then
            _sv = TryCast(CType(unit, Comment).OwnerObject, ShutoffValve)
        End If
        If _sv IsNot Nothing AndAlso _sv.Options.Any() Then
            defOp = _sv.Options.First()
        End If

        _ldif = TryCast(unit, LeakDetectorIF)
        If _ldif Is Nothing AndAlso TypeOf unit Is Comment Then
            _ldif = TryCast(CType(unit, Comment).OwnerObject, LeakDetectorIF)
        End If
        If _ldif IsNot Nothing Then
            ' Keeps only options whose Key the leak detector's master lists; the query is
            ' deferred, so each later use re-runs it.
            allOpts = allOpts.Where(Function(bt) _ldif.Master.Options.ContainsKey(bt.Key))
            If _ldif.Options.Any() Then
                defOp = _ldif.Options.First()
            End If
        End If

        _no1Combo.Items.Clear()
        _no1Combo.Items.Add(_nonStr)
        _no1Combo.Items.AddRange(allOpts.ToArray())

        If defOp IsNot Nothing Then
            ' Appends a stored option that the filters would hide, so it can still be shown as
            ' selected.
            If Not allOpts.Contains(defOp) Then
                _no1Combo.Items.Add(defOp)
            End If
            _no1Combo.SelectedItem = defOp
        Else
            ' Index 0 is the "none" entry added above.
            _no1Combo.SelectedIndex = 0
        End If

    End Sub

    Private Sub combo_format(ByVal sender As System.Object, ByVal e As System.Windows.Forms.ListControlConvertEventArgs) Handles _no1Combo.Format
        ' Items that are not options, such as the "none" string, keep their own text.
        Dim op = TryCast(e.ListItem, FixedIndoorUnit_Option)
        If op IsNot Nothing Then
            e.Value = op.ModelNumber
        End If
    End Sub

    Private Sub _no1Combo_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles _no1Combo.SelectedIndexChanged
        ' With zero kits the label is left as it stands.
        If _kitCount <= 0 Then
            Return
        End If

        If TypeOf Me._no1Combo.SelectedItem Is FixedIndoorUnit_Option Then
            Me._qtyLabel.Text = Me._qtyStr & Me._kitCount.ToString()
        Else
            Me._qtyLabel.Text = Me._qtyStr
        End If
    End Sub

    Private Sub _okButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles _okButton.Click
        ' Only one unit kind is written, checked in the same order as the add loop below.
        If _fs IsNot Nothing Then
            _fs.Options.Clear()
        ElseIf _sv IsNot Nothing Then
            _sv.Options.Clear()
        ElseIf _ldif IsNot Nothing Then
            _ldif.Options.Clear()
        End If

        Dim op = TryCast(_no1Combo.SelectedItem, FixedIndoorUnit_Option)
        If op IsNot Nothing Then
            ' Adds the same option once per kit; with _kitCount 0 the list stays empty.
            For i As Integer = 1 To _kitCount
                If _fs IsNot Nothing Then
                    _fs.Options.Add(op)
                ElseIf _sv IsNot Nothing Then
                    _sv.Options.Add(op)
                ElseIf _ldif IsNot Nothing Then
                    _ldif.Options.Add(op)
                End If
            Next
        End If

        Me.DialogResult = System.Windows.Forms.DialogResult.OK
        Me.Close()
    End Sub

    Private Sub _cancelButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles _cancelButton.Click
        Me.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.Close()
    End Sub
End Class
