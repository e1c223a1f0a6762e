' Holds the main window's picture boxes for the three-way gas, liquid and dis images, its
' _sdoWrapper, _root and _sdoActivePage objects, a control wire type setting and read access to
' the active document. Every field is declared WithEvents, so Handles clauses follow whichever
' object a field currently holds.
Imports System.ComponentModel
Imports System.Windows.Forms.DataVisualization.Charting
Imports Aspose.Cells
Imports Aspose.Pdf
Imports C1.Win.C1Command
Imports C1.Win.C1FlexGrid
Imports Belnedex
Imports Belnedex.CadDrawing
Imports Belnedex.DrawingObjects
Imports MultiLanguageUtility
Imports SPGDS.Utilities.Log
Imports VALVIRIO.SystemDrawing.Common
Imports VALVIRIO.SystemDrawing.Formular
Imports VALVIRIO.SystemDrawing.Model
Imports VALVIRIO.SystemDrawing.Model.Common
Imports VALVIRIO.SystemDrawing.Model.Common.GlobalDefine
Imports VALVIRIO.SystemDrawing.Model.Common.GlobalDefine.Winform
Imports VALVIRIO.SystemDrawing.Model.Common.GlobalMessageIDs
Imports VALVIRIO.SystemDrawing.Model.GlobalModule
Imports VALVIRIO.SystemDrawing.Model.MultiLanguageUtility
Imports VALVIRIO.SystemDrawing.Model.MultiLanguageUtility.MultiLanguage
Imports VALVIRIO.SystemDrawing.Validator
Imports OBDALIA.Winform
Imports ACETExportFile.Enums
Imports MapiMailClient
Imports VALVIRIO.SystemDrawing.ACETExportFile
Imports VALVIRIO.SystemDrawing.ACETImportFile
Imports VALVIRIO.SystemDrawing.Model.Commands
Imports System.Drawing
Imports System.Drawing.Printing
Imports C1.C1Pdf
Imports ST.Common

Partial Public Class MainWindow
    Inherits BaseMainWindow

#Region "Fields"

    ''' <summary>
    ''' Assigning a new PictureBox to one of these fields unhooks Handles-bound handlers from the
    ''' old box and hooks them to the new one.
    ''' </summary>
    Public WithEvents _3wayGasPictBox As System.Windows.Forms.PictureBox
    Public WithEvents _3wayLiqPictBox As System.Windows.Forms.PictureBox
    Public WithEvents _3wayDisPictBox As System.Windows.Forms.PictureBox
    ''' <summary>
    ''' Being Protected, these fields can be reached by derived forms, which can also declare their
    ''' own Handles clauses for them.
    ''' </summary>
    Protected WithEvents _sdoWrapper As SPGDSSdoWrapper
    Protected WithEvents _root As Root
    Protected WithEvents _sdoActivePage As SdoPage

#End Region

#Region "Properties"

    Public Property ControlWireTypeKey As ControlWireTypeKeys

    ''' <summary>
    ''' Returns _activeDocument with no setter, so callers can read the document but cannot replace
    ''' it through this property.
    ''' </summary>
    Public ReadOnly Property ActiveDocument As VALVIRIO.SystemDrawing.Model.Document
        Get
            Return _activeDocument
        End Get
    End Property

#End Region

End Class
