Imports System.Collections.Specialized
Imports C1.Win.C1FlexGrid
Imports VALVIRIO.SystemDrawing.Model

''' <summary>
''' 編集リスト
''' Lists the indoor units of every system that has them (not LC or RAC, and not the Central
''' Controls, Ventilators and ERV systems), one row each, and lets their model and name be edited.
''' OK writes the changes into the document's units; the caller then refreshes the drawing.
''' </summary>
Public Class EditList
    Inherits DialogBaseBase

#Region "定数"
    Private Const ID_GAMEN_NAME As String = "D0001F0273"
    Private Const ID_SYSTEM As String = "D0001F0235"
    Private Const ID_NO As String = "D0039F0021"
    Private Const ID_TYPE As String = "D0039F0022"
    Private Const ID_MODEL As String = "D0039F0023"
    Private Const ID_NAME As String = "D0039F0024"

    Private Const COL_SYSTEM As Integer = 0
    Private Const COL_NO As Integer = 1
    Private Const COL_TYPE As Integer = 2
    Private Const COL_MODEL As Integer = 3
    Private Const COL_NAME As Integer = 4
#End Region

    Private _document As Model.Document

    Public Sub New(ByVal root As IDialogArgs, ByVal document As Model.Document)
        MyBase.New(root)
        ' この呼び出しはデザイナーで必要です。
        InitializeComponent()

        _document = document
        '共通処理で各コントロールのテキスト、Tag名を設定する
        Me.initializeWindow(Me)
        Me.Text = Me.getString(ID_GAMEN_NAME)

        _editListC1FlexGrid(0, COL_SYSTEM) = Me.getString(ID_SYSTEM)
        _editListC1FlexGrid(0, COL_NO) = Me.getString(ID_NO)
        _editListC1FlexGrid(0, COL_TYPE) = Me.getString(ID_TYPE)
        _editListC1FlexGrid(0, COL_MODEL) = Me.getString(ID_MODEL)
        _editListC1FlexGrid(0, COL_NAME) = Me.getString(ID_NAME)

        DataLoad()
    End Sub

    ''' <summary>
    ''' One row per indoor unit; the row's UserData is the unit. The model cell holds the unit's
    ''' master and offers the models of the unit's division that the project's region and the
    ''' system's division allow.
    ''' </summary>
    Private Sub DataLoad()
        For Each ts As TubingSystem In _document.TubingSystems
            If ts.IsLC OrElse ts.IsRAC Then Continue For
            Select Case ts.Text
                Case "Central Controls", "Ventilators", "ERV"
                    Continue For
            End Select

            For Each iu As IndoorUnit In ts.IndoorUnits
                Dim row As Row = _editListC1FlexGrid.Rows.Add()
                row.UserData = iu
                _editListC1FlexGrid(row.Index, COL_SYSTEM) = ts.Text
                _editListC1FlexGrid(row.Index, COL_NO) = iu.UnitNumber
                _editListC1FlexGrid(row.Index, COL_TYPE) = iu.MasterDivision.TypeName

                Dim modelMap As New ListDictionary
                For Each fiu As FixedIndoorUnit In FixedDatas.IndoorUnits
                    If Not fiu.HideFlag AndAlso fiu.DivisionKey = iu.MasterDivision.Key AndAlso fiu.RegionKeys.Contains(_document.Properties.SecondRegion) _
                        AndAlso ts.SystemDivision IsNot Nothing AndAlso fiu.SystemDivisions.ContainsKey(ts.SystemDivisionKey) Then
                        modelMap.Add(fiu, fiu.ModelName)
                    End If
                Next
                If Not modelMap.Contains(iu.Master(False)) Then
                    modelMap.Add(iu.Master(False), iu.Master(False).ModelName)
                End If
                Dim rg As CellRange = _editListC1FlexGrid.GetCellRange(row.Index, COL_MODEL)
                rg.Data = iu.Master(False)
                rg.StyleNew.DataMap = modelMap

                _editListC1FlexGrid(row.Index, COL_NAME) = iu.UnitName
            Next
        Next
        _editListC1FlexGrid.AutoSizeCols()
    End Sub

    ''' <summary>
    ''' Only the model and the name are taken; a unit keeps its master when the model is unchanged.
    ''' </summary>
    Private Sub saveData()
        For row As Integer = _editListC1FlexGrid.Rows.Fixed To _editListC1FlexGrid.Rows.Count - 1
            Dim iu As IndoorUnit = DirectCast(_editListC1FlexGrid.Rows(row).UserData, IndoorUnit)
            Dim fiu As FixedIndoorUnit = TryCast(_editListC1FlexGrid(row, COL_MODEL), FixedIndoorUnit)
            If fiu IsNot Nothing AndAlso fiu IsNot iu.Master(False) Then
                iu.Master(False) = fiu
            End If
            iu.UnitName = If(_editListC1FlexGrid(row, COL_NAME), "").ToString()
        Next
    End Sub

    Private Sub _okButton_Click(sender As Object, e As EventArgs) Handles _okButton.Click
        saveData()
        Me.DialogResult = DialogResult.OK
    End Sub

    ''' <summary>
    ''' Only the model and name columns can be edited.
    ''' </summary>
    Private Sub _editListC1FlexGrid_BeforeEdit(sender As Object, e As RowColEventArgs) Handles _editListC1FlexGrid.BeforeEdit
        e.Cancel = (e.Col <> COL_MODEL AndAlso e.Col <> COL_NAME)
    End Sub

End Class
