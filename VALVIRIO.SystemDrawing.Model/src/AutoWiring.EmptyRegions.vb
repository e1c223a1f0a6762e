Imports VALVIRIO.SystemDrawing.ConnectIU.ConnectIU
Imports Belnedex.Common.Infrastructure
Imports Belnedex.DrawingObjects
Imports System.Windows.Forms
Imports Belnedex.CadDrawing
Imports Belnedex.ExBook.EC
Imports VALVIRIO.SystemDrawing.MultiLanguage

Partial Public Class AutoWiring

#Region "Fields"
#End Region

#Region "Private Methods"

#End Region

End Class
