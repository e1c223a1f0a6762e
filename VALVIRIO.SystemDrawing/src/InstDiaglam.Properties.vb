' Wraps private fields as properties for the active page, the selected tab's diagram and the wire
' kind.
Imports Belnedex.DrawingObjects
Imports VALVIRIO.SystemDrawing.Model
Imports C1.C1Zip

Partial Public Class InstDiaglam
    Inherits System.Windows.Forms.Form


#Region "Members"
#End Region

#Region "Private property"
    Private Property ActivePage() As SdoPage
        Get
            Return _sdoActivePage
        End Get
        Set(ByVal value As SdoPage)
            _sdoActivePage = value
            ' The tool only gets the page if it exists; otherwise the page is just stored.
            If _sdoTool IsNot Nothing Then _sdoTool.ActivePage = value
        End Set
    End Property
#End Region

#Region "Public property"
    Public ReadOnly Property ActiveInstrumentDiagram() As InstrumentDiagram
        Get
            ' Gives Nothing when the tab's Tag is not an InstrumentDiagram.
            Return TryCast(_sdoTab.SelectedTab.Tag, InstrumentDiagram)
        End Get
    End Property

    Public Property WireKind() As GlobalModule.WireKinds
        Get
            Return _wireKind
        End Get
        Set(ByVal value As GlobalModule.WireKinds)
            _wireKind = value
        End Set
    End Property
#End Region

End Class
