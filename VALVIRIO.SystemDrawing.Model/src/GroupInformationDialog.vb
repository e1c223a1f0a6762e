''' <summary>
''' グループのメンバーを一覧表示するダイアログ。
''' 編集中のユニット (システム tsKey のユニット unitKey) は、呼び出し元が渡す一時ユニット (iu または ex) で表示する。
''' </summary>
Public Class GroupInformationDialog
    Inherits DialogBaseBase

    Public Sub New(ByVal root As IDialogArgs, ByVal unitKey As Integer, ByVal tsKey As Integer, ByVal iu As IndoorUnit, ByVal ex As Ventilator, ByVal doc As Document, ByVal arg6 As Object, ByVal arg7 As Object)
        MyBase.New(root)

        ' この呼び出しは、Windows フォーム デザイナで必要です。
        InitializeComponent()

        Dim groupControl As GlobalModule.GroupControlStats = If(iu IsNot Nothing, iu.GroupControl, ex.GroupControl)
        Dim groupName As String = If(iu IsNot Nothing, iu.GroupName, ex.GroupName)
        _memberListBox.Items.Add(If(iu IsNot Nothing, iu.UnitName, ex.UnitName))

        If doc Is Nothing Then doc = _adoc
        If groupControl = GlobalModule.GroupControlStats.Individual OrElse doc Is Nothing OrElse doc.IndoorUnitGroups Is Nothing Then Exit Sub

        ' The indoor unit dialog's working copy of a system (tsKey) stands in the document beside the system it was made of, under the same name: that one is left out.
        Dim own As TubingSystem = doc.TubingSystems.FirstOrDefault(Function(s) s.Key = tsKey)
        For Each u As IndoorUnit In doc.IndoorUnitGroups.GetIndoorUnitList(groupName, -1)
            If u.Key = unitKey AndAlso u.TubingSystem IsNot Nothing AndAlso u.TubingSystem.Key = tsKey Then Continue For
            If own IsNot Nothing AndAlso u.TubingSystem IsNot Nothing AndAlso u.TubingSystem IsNot own AndAlso u.TubingSystem.Text = own.Text Then Continue For
            _memberListBox.Items.Add(u.UnitName)
        Next
        For Each v As Ventilator In doc.IndoorUnitGroups.GetVentilatorList(groupName, -1)
            If v.Key = unitKey AndAlso v.OwnerCollection IsNot Nothing AndAlso v.OwnerCollection.TubingSystem IsNot Nothing AndAlso v.OwnerCollection.TubingSystem.Key = tsKey Then Continue For
            _memberListBox.Items.Add(v.UnitName)
        Next
    End Sub

End Class
