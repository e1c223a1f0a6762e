' Declares the designer half of the PrintDialog form, a DialogBase subclass. It holds the form's
' child controls: option check boxes grouped on panels, checked list boxes, a profile grid and
' tree, and a tool strip. It also holds the private state the form keeps between events, such as
' output mode, system selections, footer text, profile lists and report objects. Dispose releases
' the designer's component container before handing off to the base class.
Imports VALVIRIO.SystemDrawing.Model
Imports VALVIRIO.SystemDrawing.UserControls
Imports C1.C1Pdf
Imports ST.SystemDrawing
Imports C1.Win.C1Report
Imports Belnedex.SystemDrawing.DrawingObjects
Imports ExcelCreator.XlsxCreator
Imports ST.Common
Imports C1.C1Zip
Imports C1.Win.C1Command
Imports MapiMail
Imports Belnedex.ExBook.EC
Imports System.Collections.Generic
Imports VALVIRIO.SystemDrawing.DownLoad
Imports System.Runtime.InteropServices
Imports System.Drawing.Printing
Imports C1.C1Report
Imports Belnedex.SystemDrawing.CadDrawing
Imports System.Diagnostics
Imports C1.Win.C1FlexGrid
Imports Aspose.Cells
Imports System.Runtime.InteropServices.ComTypes

<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Public Class PrintDialog
    Inherits DialogBase

    'フォームがコンポーネントの一覧をクリーンアップするために dispose をオーバーライドします。
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        ' Owned components are released only on an explicit Dispose (disposing True) and only if
        ' the container was ever created. On the finalizer path, managed objects are left alone.
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        ' Runs in both paths and after the container is released, so DialogBase still cleans up
        ' its own resources even when no components exist.
        MyBase.Dispose(disposing)
    End Sub

    'Windows フォーム デザイナで必要です。
    Private components As System.ComponentModel.IContainer

    ''' <summary>
    ''' WithEvents lets any handler declared with a Handles clause on these fields bind whenever the
    ''' field is assigned, and rebind if it is reassigned.
    ''' </summary>
    Friend WithEvents spcOption3 As System.Windows.Forms.CheckBox
    Friend WithEvents spcOption2 As System.Windows.Forms.CheckBox
    Friend WithEvents spcOption7 As System.Windows.Forms.CheckBox
    Friend WithEvents spcOption6 As System.Windows.Forms.CheckBox
    Friend WithEvents spcOption5 As System.Windows.Forms.CheckBox
    Friend WithEvents spcOption4 As System.Windows.Forms.CheckBox
    Friend WithEvents systemsLabel As System.Windows.Forms.Label
    Friend WithEvents selectAllSystemCheck As System.Windows.Forms.CheckBox
    Friend WithEvents spcOption8 As System.Windows.Forms.CheckBox
    Friend WithEvents _editSystemsButton As System.Windows.Forms.Button
    Friend WithEvents idOptions As System.Windows.Forms.Panel
    Friend WithEvents msOptions As System.Windows.Forms.Panel
    Friend WithEvents outputProfileTabPage As System.Windows.Forms.TabPage
    Friend WithEvents _menuToolStrip As System.Windows.Forms.ToolStrip
    Friend WithEvents _saveStripButton As System.Windows.Forms.ToolStripButton
    Friend WithEvents _newStripButton As System.Windows.Forms.ToolStripButton
    Friend WithEvents _cancelStripButton As System.Windows.Forms.ToolStripButton
    Friend WithEvents _removeStripButton As System.Windows.Forms.ToolStripButton
    Friend WithEvents profilesGrid As C1.Win.C1FlexGrid.C1FlexGrid
    Friend WithEvents selectAllProfileCheck As System.Windows.Forms.CheckBox
    Friend WithEvents pawdOptions As System.Windows.Forms.Panel
    Friend WithEvents pawdOption2 As System.Windows.Forms.CheckBox
    Friend WithEvents pawdOption1 As System.Windows.Forms.CheckBox
    Friend WithEvents spcOption9 As System.Windows.Forms.CheckBox
    Friend WithEvents spcOption10 As System.Windows.Forms.CheckBox
    Friend WithEvents isometricOptions As System.Windows.Forms.Panel
    Friend WithEvents isometricOptions1 As System.Windows.Forms.Label
    Friend WithEvents isometricOptions2 As System.Windows.Forms.ComboBox
    Friend WithEvents Panel1 As System.Windows.Forms.Panel
    Friend WithEvents systemSelectList As System.Windows.Forms.CheckedListBox
    Friend WithEvents profileTreeView As TreeViewEx
    Friend WithEvents Panel2 As System.Windows.Forms.Panel
    Friend WithEvents printItemSelectList As System.Windows.Forms.CheckedListBox
    Friend WithEvents cadSystemOptions As System.Windows.Forms.Panel
    Friend WithEvents cadSystemOption2 As System.Windows.Forms.CheckBox
    Friend WithEvents cadSystemOption1 As System.Windows.Forms.CheckBox
    Friend WithEvents cadPipingOptions As System.Windows.Forms.Panel
    Friend WithEvents cadPipingOption2 As System.Windows.Forms.CheckBox
    Friend WithEvents cadWiringOptions As System.Windows.Forms.Panel
    Friend WithEvents cadWiringOption2 As System.Windows.Forms.CheckBox
    Friend WithEvents cadWiringOption1 As System.Windows.Forms.CheckBox
    Friend WithEvents cadWiringOption4 As CheckBox
    Friend WithEvents sdOption4 As CheckBox
    Friend WithEvents sdOption5 As CheckBox

#Region "プライベート変数"

    ''' <summary>
    ''' Starts as FromElse, so any logic reading this before it is assigned takes the FromElse
    ''' branch.
    ''' </summary>
    Private _OutputFrom As OutputFrom = OutputFrom.FromElse
    Private _outputMode As GlobalModule.OutputMode

    Private _isAllSystemCheck As Boolean
    ''' <summary>
    ''' Nothing until assigned, unlike the Boolean flags here, which default to False.
    ''' </summary>
    Private _outputSystemKeys As List(Of Integer)
    Private _contentFlexAirStand As Boolean
    Private _isOutputDxKit As Boolean
    Private _isOutputInstDiag As Boolean
    Private _isOutputPartLoadTable As Boolean
    Private _nowLoading As Boolean
    Private _headerImagePath As String
    Private _toalPageCnt As Integer

    ''' <summary>
    ''' These three report objects, plus the ReportBook below, are per-instance state held for the
    ''' form's lifetime rather than locals.
    ''' </summary>
    Private _indexReport As ReportObject
    Private _multiSystemReport As ReportObject
    Private _instrumentDiagramReport As ReportObject
    Private _pageCntReport As Belnedex.ExBook.EC.ReportBook

    ''' <summary>
    ''' Starts as the enum's default value until assigned, and is separate from the A4 constant
    ''' below.
    ''' </summary>
    Private _defaultPrinterPaperKind As System.Drawing.Printing.PaperKind


#End Region
#Region "定数"
    ''' <summary>
    ''' One display label covering two paper sizes, kept as a constant so every use shows the same
    ''' text.
    ''' </summary>
    Private Const _paperNameA4Letter As String = "A4 / Letter"
    ''' <summary>
    ''' Const, so PaperKind.A4 is fixed at compile time for every instance.
    ''' </summary>
    Private Const _defaultPaperKind As PaperKind = PaperKind.A4
    ''' <summary>
    ''' An ordinary mutable instance field, not a constant, even though it sits in this region.
    ''' </summary>
    Private _isCheckUseRootNode As Boolean
    ''' <summary>
    ''' Public and including the leading dot, so it can be appended straight to a file title. For
    ''' example, "Out" &amp; _excelExtension gives "Out.xlsx".
    ''' </summary>
    Public Const _excelExtension As String = ".xlsx"
    Public Const _pdfExtension As String = ".pdf"


#End Region

    Private _templateFileName As String
    Private _footerLeft As String
    Private _footerCenter As String
    Private _footerRight As String
    ''' <summary>
    ''' List counterparts of the three string footer fields, each able to carry several entries per
    ''' position instead of one string.
    ''' </summary>
    Private _footerLeftPdf As List(Of String)
    Private _footerCenterPdf As List(Of String)
    Private _footerRightPdf As List(Of String)
    Private outputFileTitleValue As String
    Private outputDirPathValue As String
    Private _existsTs As ExistsTS
    Private _tsList As List(Of TubingSystem)
    Private _tsHexErv As List(Of TubingSystem)
    Private _otherSystemName As String
    Private submittalModels As List(Of String)
    Private _activeProfiles As OutputProfiles
    Private _activeProfile As OutputProfile
    Private _profileNotProcess As Boolean
    ''' <summary>
    ''' A second OutputProfile reference alongside _activeProfile, so two profile objects can be
    ''' held at once.
    ''' </summary>
    Private _bkProfile As OutputProfile
    ''' <summary>
    ''' Shared ReadOnly, so the "EXCEL" name is set once and shared by every instance of the form.
    ''' </summary>
    Private Shared ReadOnly _excelProcessName As String = "EXCEL"

End Class
