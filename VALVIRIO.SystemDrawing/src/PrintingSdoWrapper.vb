' Prepares a drawing-object container for printing a system diagram. The constructor keeps the
' print item, the background override sizes the paper from that item's block count, and AddSdoPage
' builds a page tied to a control with undo buffering turned off.
Imports Belnedex.DrawingObjects

Friend Class PrintingSdoWrapper
    Inherits SdoWrapperBase

    Private _printItem As VALVIRIO.SystemDrawing.Model.SystemDiaglamPrintItem = Nothing

    Public Sub New(ByVal root As Root, ByVal printItem As VALVIRIO.SystemDrawing.Model.SystemDiaglamPrintItem)
        MyBase.New(root)
        _printItem = printItem
    End Sub

    Protected Overrides Sub InitializeSdoPageBackGround(ByVal page As SdoPage)
        ' Rows and columns both come from BlockCount, so the paper is always square at 200 units
        ' per block: 3 blocks gives 600 by 600. _printItem must be set before this runs.
        Dim columnCount As Integer = _printItem.BlockCount
        Dim rowCount As Integer = _printItem.BlockCount
        Dim paperWidth As Double = 200 * columnCount
        Dim paperHeight As Double = 200 * rowCount
        page.PaperOriginalSize = New Size(CInt(paperWidth), CInt(paperHeight))
    End Sub

    Public Overloads Function AddSdoPage(ByVal container As Control) As SdoPage
        Dim page As New SdoPage(_sdo)
        page.Tag = Nothing
        page.OwnerContainer = container
        page.UndoBuffers.Enabled = False
        VALVIRIO.SystemDrawing.Model.TubingSystem.InitializeSdoPage(page, True)
        Return page
    End Function

End Class
