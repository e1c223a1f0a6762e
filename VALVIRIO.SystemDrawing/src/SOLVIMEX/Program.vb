' Starts the application: it enables visual styles, selects GDI-based text rendering as the
' default, then passes the command-line arguments to Root and runs it.
Imports VALVIRIO.SystemDrawing
Namespace Global.SOLVIMEX
Module Program
    ''' <summary>
    ''' アプリケーションのメイン エントリ ポイントです。
    ''' </summary>
    <STAThread()> _
    Sub Main(args As String())
        System.Windows.Forms.Application.EnableVisualStyles()
        ' This must be called before any window is created, or it throws.
        System.Windows.Forms.Application.SetCompatibleTextRenderingDefault(False)

        Dim root As New Root(args)
        root.Run()
    End Sub

End Module
End Namespace
