Partial Public Class MainWindow
    Inherits MultiLanguageUtility.BaseMainWindow

End Class
