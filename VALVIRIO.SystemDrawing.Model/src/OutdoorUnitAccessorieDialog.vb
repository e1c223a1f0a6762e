''' <summary>
''' 室外機の付属品 (オプションセット) の個数を編集するダイアログ。
''' OK で対象室外機の Options を書き換える。キャンセル時の復元は呼び出し元が行う。
''' </summary>
Public Class OutdoorUnitAccessorieDialog
    Inherits DialogBaseBase

    ''' <summary>
    ''' The unit whose Options are rewritten in place on OK, keyed by option set and then by item
    ''' key, with the count as the value.
    ''' </summary>
    Private _targetOu As OutdoorUnit = Nothing

    Public Sub New(ByVal root As IDialogArgs, ByVal targetOu As OutdoorUnit, ByVal fixedOu As FixedOutdoorUnit, ByVal systemDivisionKey As Integer)
        MyBase.New(root)

        ' この呼び出しは、Windows フォーム デザイナで必要です。
        InitializeComponent()

        _targetOu = targetOu

        _accGrid.Cols(0).Caption = Me.getString("D0001F1138")
        _accGrid.Cols(1).Caption = Me.getString("D0001F1139")
        _accGrid.Cols(2).Caption = Me.getString("D0001F1140")
        _accGrid.Cols(0).AllowEditing = False
        _accGrid.Cols(1).AllowEditing = False
        _accGrid.Cols(2).DataType = GetType(Integer)

        ' 対象の台数 (単体は1台) は OutdoorUnitProperty のオプションタブ表示と同じ数え方
        Dim uniCnt As Integer = 1
        ' A set unit counts its member units and a single unit counts as 1; only option sets whose
        ' UnitCount matches this number give rows.
        If fixedOu.SetFlag Then uniCnt = fixedOu.SetOutdoorUnits.Count

        For Each op2 As FixedOutdoorUnit_Option2 In FixedDatas.OutdoorUnit_Options2
            If op2.UnitCount <> uniCnt Then Continue For
            ' An empty OutdoorKeys or DivisionKeys list puts no limit on the set; a non-empty list
            ' must contain this unit's key or division key.
            If op2.OutdoorKeys.Count > 0 AndAlso Not op2.OutdoorKeys.Contains(fixedOu.Key) Then Continue For
            If op2.DivisionKeys.Count > 0 AndAlso Not op2.DivisionKeys.Contains(systemDivisionKey) Then Continue For
            For j As Integer = 0 To op2.SetItemCount - 1
                Dim itemKey As Integer = op2.ItemKey(j)
                Dim fou_op1 As FixedOutdoorUnit_Option = FixedDatas.OutdoorUnit_Options(itemKey)
                Dim count As Integer = 0
                If targetOu.Options.ContainsKey(op2) AndAlso targetOu.Options(op2).ContainsKey(itemKey) Then count = targetOu.Options(op2)(itemKey)
                ' Hidden or unknown items are listed only when they already have a count, so a
                ' stored count stays visible and editable.
                If (fou_op1 Is Nothing OrElse fou_op1.HideFlag) AndAlso count = 0 Then Continue For
                Dim row As C1.Win.C1FlexGrid.Row = _accGrid.Rows.Add()
                row(0) = If(fou_op1 Is Nothing, "", fou_op1.Name)
                row(1) = If(fou_op1 Is Nothing, "", fou_op1.ModelNumber)
                row(2) = count
                ' UserData keeps the set and item key so the OK handler can write each count back
                ' to the right place.
                row.UserData = New KeyValuePair(Of FixedOutdoorUnit_Option2, Integer)(op2, itemKey)
            Next
        Next
    End Sub

    Private Sub _okButton_Click(ByVal sender As Object, ByVal e As EventArgs) Handles _okButton.Click
        ' 個数が1つ以上あるオプションセットだけを室外機に設定する
        _targetOu.Options.Clear()
        For r As Integer = _accGrid.Rows.Fixed To _accGrid.Rows.Count - 1
            Dim kvp As KeyValuePair(Of FixedOutdoorUnit_Option2, Integer) = CType(_accGrid.Rows(r).UserData, KeyValuePair(Of FixedOutdoorUnit_Option2, Integer))
            Dim count As Integer = CInt(_accGrid(r, 2))
            If count <= 0 Then Continue For
            If Not _targetOu.Options.ContainsKey(kvp.Key) Then _targetOu.Options.Add(kvp.Key, New Dictionary(Of Integer, Integer))
            _targetOu.Options(kvp.Key)(kvp.Value) = count
        Next
    End Sub

End Class
