Imports Belnedex.DrawingObjects
Imports MELRERO.SystemDrawing.Model
Imports C1.C1Zip

Namespace Model
Partial Public Class InstDiaglam
    Inherits System.Windows.Forms.Form

    Friend WithEvents _sdoTab As System.Windows.Forms.TabControl
    Friend WithEvents _RotationLeft45MenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents _RotationLeft60MenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents _RotationLeft75MenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents _RotationLeft90MenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents _RotationLeft105MenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents _RotationLeft120MenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents _RotationLeft135MenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents _RotationLeft150MenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents _RotationLeft165MenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents _RotationLeft180MenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents _RotationRightMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents _RotationRight15MenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents _RotationRight30MenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents _RotationRight45MenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents _RotationRight60MenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents _RotationRight75MenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents _RotationRight90MenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents _RotationRight105MenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents _RotationRight120MenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents _RotationRight135MenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents _RotationRight150MenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents _RotationRight165MenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents _RotationRight180MenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents _pipeLabel As System.Windows.Forms.Label
    Friend WithEvents _pipeCheck As System.Windows.Forms.CheckBox
    Friend WithEvents _brunchBtn As System.Windows.Forms.Button
    Friend WithEvents _textCombo As System.Windows.Forms.ComboBox
    Friend WithEvents _textBtn As System.Windows.Forms.Button
    Friend WithEvents _moveMenuSeparator As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents _moveFrontMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents _moveBackMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents _showAllPanel As System.Windows.Forms.Panel
    Friend WithEvents _showAllCheckBox As System.Windows.Forms.CheckBox

#Region "Members"
    Private _sdoTool As InstDiagSdoTool
    ''' <summary>
    ''' Because this field is declared WithEvents, assigning it detaches the Handles handlers from
    ''' the old page and attaches them to the new one. Assigning Nothing leaves no page events
    ''' connected.
    ''' </summary>
    Private WithEvents _sdoActivePage As SdoPage
#End Region

#Region "Private property"
    ''' <summary>
    ''' Always set the page through this property, not the field, so the tool keeps pointing at the
    ''' same page the form is drawing on.
    ''' </summary>
    Private Property ActivePage() As SdoPage
        Get
            Return _sdoActivePage
        End Get
        Set(ByVal value As SdoPage)
            _sdoActivePage = value
            ' The tool may not exist yet. The page is still stored, but the tool only learns of it
            ' on a later assignment made after the tool is created.
            If _sdoTool IsNot Nothing Then _sdoTool.ActivePage = value
        End Set
    End Property
#End Region

#Region "Public property"
    Public ReadOnly Property ActiveInstrumentDiagram() As InstrumentDiagram
        Get
            ' TryCast gives Nothing when the selected tab's Tag is not an InstrumentDiagram. If no
            ' tab is selected, SelectedTab is Nothing and reading Tag throws.
            Return TryCast(_sdoTab.SelectedTab.Tag, InstrumentDiagram)
        End Get
    End Property

    ''' <summary>
    ''' Get / Set wire kind
    ''' </summary>
    Private _wireKind As GlobalModule.WireKinds
    Public Property WireKind() As GlobalModule.WireKinds
        Get
            Return _wireKind
        End Get
        Set(ByVal value As GlobalModule.WireKinds)
            ' The value is only stored here. Setting it does not redraw or notify anything.
            _wireKind = value
        End Set
    End Property
#End Region

End Class
End Namespace
