' Holds the designer-managed part of a dialog class: the grids, text boxes, buttons and markup
' spinner wired with WithEvents, two markup limits, the quotation record and the per-category item
' collections. It also holds the Dispose override, which releases the designer's component
' container before the base dialog cleans up.
Imports VALVIRIO.SystemDrawing.Model
Imports C1.Win.C1FlexGrid
Imports MultiLanguageUtility

''' <summary>
''' View the qutaion of project
''' </summary>
<Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Public Class ProjectQuotationDialog
    Inherits DialogBase

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    ''' <summary>
    ''' Declaring these WithEvents lets Handles clauses in the other part of this partial class
    ''' attach to the controls' events.
    ''' </summary>
    Friend WithEvents _getToolStripButton As System.Windows.Forms.ToolStripButton
    Friend WithEvents _componentsGrid As C1.Win.C1FlexGrid.C1FlexGrid
    Friend WithEvents _editToolStripButton As System.Windows.Forms.ToolStripButton
    Friend WithEvents _quoteRegerenceTextBox As System.Windows.Forms.TextBox
    Friend WithEvents _quoteNumberTextBox As System.Windows.Forms.TextBox
    Friend WithEvents _notesTextBox As System.Windows.Forms.TextBox
    Friend WithEvents Label7 As System.Windows.Forms.Label
    Friend WithEvents _revisionTextBox As System.Windows.Forms.TextBox
    Friend WithEvents _removeSelectedItemButton As System.Windows.Forms.Button
    Friend WithEvents _pipeGrid As C1.Win.C1FlexGrid.C1FlexGrid
    Friend WithEvents _refrigerantGrid As C1.Win.C1FlexGrid.C1FlexGrid
    Friend WithEvents _customGrid As C1.Win.C1FlexGrid.C1FlexGrid
    Friend WithEvents _addButton As System.Windows.Forms.Button
    Friend WithEvents _markupNumericUpDown As System.Windows.Forms.NumericUpDown
    Friend WithEvents _currencyUnitLabel As System.Windows.Forms.Label
    Friend WithEvents _notesPanel As System.Windows.Forms.Panel

    Private Const _maxMarkupDecimalPlaces As Integer = 8
    Private Const _maxMarkupValue As Integer = 100

    Private _quotationData As QuotationData

    Private _componentsItemDatas As Dictionary(Of String, ComponetsItemValue)
    ''' <summary>
    ''' The keys are Decimal, so a lookup matches only an exactly equal numeric value.
    ''' </summary>
    Private _pipeItemData As Dictionary(Of Decimal, PipeItemValue)
    ''' <summary>
    ''' Each Integer key maps to a list, so several refrigerant entries can share one key, unlike
    ''' the component and pipe dictionaries, which hold one value per key.
    ''' </summary>
    Private _refrigerantItemDatas As Dictionary(Of Integer, List(Of RefrigerantItemValue))
    Private _customItemDatas As List(Of CustomItemsValue)






    'Form Overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            ' When disposing is False, the call comes from finalization, so managed objects such
            ' as the container are left alone. The Nothing check skips the call when no container
            ' was created.
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            ' Sitting in Finally means the base dialog is still disposed if the container's
            ' Dispose throws.
            MyBase.Dispose(disposing)
        End Try
    End Sub

End Class
