Imports Belnedex.CadDrawing
Imports Belnedex.DrawingObjects
Imports Belnedex.Win.Drawing

''' <summary>
''' 기기지정도면 처리 로직
''' </summary>
Partial Public Class InstDiagSdoTool

#Region "Delegate"

    ''' <summary>
    ''' 상태메세지 처리
    ''' </summary>
    ''' <param name="message"></param>
    ''' <remarks></remarks>
    Public Delegate Sub RefreshStatusMessageEventHandler(ByVal message As String)
#End Region

End Class ' end of class 'InstDiagSdoTool' definition. 
