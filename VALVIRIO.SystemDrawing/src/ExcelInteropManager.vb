' Wraps one late-bound Excel application and tracks the COM objects its accessors hand out, so
' they can be released together. Callers walk the object model through the accessors in order:
' WorkBooks, then AddWorkBook, OpenWorkBook or WorkBook, then Sheets, Sheet and PageSetup. Each of
' these pushes its result onto comObjectStack before returning it. ReleaseComObjects releases
' everything on that stack, while Quit releases the stack, closes Excel and releases the
' application itself. Dispose calls Quit, after which app is Nothing and every public method
' throws through defence.
Imports MultiLanguageUtility

''' <summary>
''' ExcelInteropに関わるを管理するクラス
''' </summary>
Public Class ExcelInteropManager
    Implements IDisposable

#Region "変数"

    ''' <summary>エクセルアプリケーション</summary>
    Private app As Object
    ''' <summary>COMオブジェクトスタック</summary>
    Private comObjectStack As Stack(Of Object)

#End Region

#Region "コンストラクタ"

    ''' <summary>
    ''' ExcelInteropManagerクラスの新しいインスタンスを作成します
    ''' </summary>
    Public Sub New()
        ' The ProgID is resolved at run time, so no Excel interop assembly is referenced. If Excel
        ' is not registered, the type is Nothing and CreateInstance throws.
        Dim xlsTypePath As Type = Type.GetTypeFromProgID("Excel.Application")
        Me.app = Activator.CreateInstance(xlsTypePath)
        Me.comObjectStack = New Stack(Of Object)

        ' ダイアログを非表示する
        app.DisplayAlerts = False
    End Sub

    ''' <summary>
    ''' ExcelInteropManagerクラスの新しいインスタンスを作成します
    ''' </summary>
    Public Sub New(ByVal app As Object)
        ' The passed-in application becomes owned by this instance, and Quit or Dispose will close
        ' it and release its COM reference. A Nothing argument fails at the DisplayAlerts call
        ' below.
        Me.app = app
        Me.comObjectStack = New Stack(Of Object)

        ' ダイアログを非表示する
        app.DisplayAlerts = False
    End Sub
#End Region

#Region "Dispose"

    Private disposedValue As Boolean = False ' 重複する呼び出しを検出するには

    ' IDisposable
    Protected Overridable Sub Dispose(ByVal disposing As Boolean)
        If Not Me.disposedValue Then
            If disposing Then
                ' 明示的に呼び出されたときにマネージ リソースを解放します
                If Me.app IsNot Nothing Then
                    ' Quit is reached only while app is still set, so calling Dispose after an
                    ' explicit Quit does not hit the exception in defence.
                    Me.Quit()
                End If
            End If
        End If
        ' Set whatever disposing is, so every later call skips the cleanup above.
        Me.disposedValue = True
    End Sub

    ''' <summary>
    ''' このクラスに使用されるリソースをすべて解放します
    ''' </summary>
    Public Sub Dispose() Implements IDisposable.Dispose
        ' このコードを変更しないでください。クリーンアップ コードを上の Dispose(disposing As Boolean) に記述します。
        Dispose(True)
        GC.SuppressFinalize(Me)
    End Sub

#End Region

    ''' <summary>
    ''' COMオブジェクトを解放します
    ''' </summary>
    Public Sub ReleaseComObjects()
        Me.defence()

        ' Enumerating a Stack yields the most recently pushed object first, so a PageSetup is
        ' released before its sheet and a sheet before its workbook. Each pushed entry gets
        ' exactly one ReleaseComObject call.
        For Each comObj As Object In comObjectStack
            Runtime.InteropServices.Marshal.ReleaseComObject(comObj)
        Next

        ' Clearing keeps a second call, including the one made from Quit, from releasing the same
        ' wrappers again.
        Me.comObjectStack.Clear()
    End Sub

    ''' <summary>
    ''' Excelを閉じます
    ''' </summary>
    Public Sub Quit()
        Me.defence()

        ' Tracked children are released before Excel quits, so none of them outlives the
        ' application.
        If Me.comObjectStack.Count <> 0 Then
            Me.ReleaseComObjects()
        End If

        Me.app.Quit()

        Runtime.InteropServices.Marshal.ReleaseComObject(Me.app)
        ' Clearing app makes defence reject every later call and makes Dispose skip Quit.
        Me.app = Nothing

    End Sub

    ''' <summary>
    ''' Excelアプリケーションを取得します
    ''' </summary>
    ''' <returns>Excelアプリケーション</returns>
    Public Function ExcelApplication() As Object
        ' The application object is not pushed onto the stack, so anything the caller reads from
        ' it directly is not released by ReleaseComObjects.
        Me.defence()

        Return Me.app
    End Function

    ''' <summary>
    ''' エクセルアプリケーションのActiveWindowを返します
    ''' </summary>
    ''' <returns>エクセルアプリケーションのActiveWindow</returns>
    Public Function ActiveWindow() As Object

        Me.defence()

        Dim window As Object = app.ActiveWindow

        Me.comObjectStack.Push(window)

        Return window
    End Function

    ''' <summary>
    ''' エクセルアプリケーションのWorkBooksを取得します
    ''' </summary>
    ''' <returns>エクセルアプリケーションのWorkBooks</returns>
    Public Function WorkBooks() As Object

        Me.defence()

        Dim books As Object = app.Workbooks

        Me.comObjectStack.Push(books)

        Return books
    End Function

    ''' <summary>
    ''' エクセルファイルを新規追加します
    ''' </summary>
    ''' <returns>エクセルファイル</returns>
    Public Function AddWorkBook(ByVal workBooks As Object) As Object

        Me.defence()

        Dim workBook As Object = workBooks.Add

        Me.comObjectStack.Push(workBook)

        Return workBook
    End Function

    ''' <summary>
    ''' エクセルファイルを開き返します
    ''' </summary>
    ''' <param name="workBooks">WorkBooksオブジェクト</param>
    ''' <param name="fileName">開くエクセルファイル</param>
    ''' <returns>開いたエクセルファイル</returns>
    Public Function OpenWorkBook(ByVal workBooks As Object,
        ByVal fileName As String) As Object

        Me.defence()

        Dim workBook As Object = workBooks.Open(fileName)

        Me.comObjectStack.Push(workBook)

        Return workBook
    End Function

    ''' <summary>
    ''' エクセルファイルを返します
    ''' </summary>
    ''' <param name="workBooks">WorkBooksオブジェクト</param>
    ''' <param name="index">WorkBooksのインデックス</param>
    ''' <returns>エクセルファイル</returns>
    Public Function WorkBook(ByVal workBooks As Object,
        ByVal index As Integer) As Object

        Me.defence()

        Dim book As Object = workBooks.Item(index)

        Me.comObjectStack.Push(book)

        Return book
    End Function

    ''' <summary>
    ''' エクセルファイルWorksheetsを返します
    ''' </summary>
    ''' <param name="workBook">エクセルファイル</param>
    ''' <returns>エクセルファイルWorksheets</returns>
    Public Function Sheets(ByVal workBook As Object) As Object

        Me.defence()

        Dim worksheets As Object = workBook.Worksheets

        Me.comObjectStack.Push(worksheets)

        Return worksheets
    End Function

    ''' <summary>
    ''' エクセルファイルWorksheetを返します
    ''' </summary>
    ''' <param name="sheets">エクセルファイルWorksheets</param>
    ''' <param name="index">WorksheetsのItem</param>
    ''' <returns>エクセルファイルWorksheet</returns>
    Public Function Sheet(ByVal sheets As Object,
        ByVal index As Integer) As Object

        Me.defence()

        Dim worksheet As Object = sheets.Item(index)

        Me.comObjectStack.Push(worksheet)

        Return worksheet
    End Function

    ''' <summary>
    ''' エクセルファイルWorksheetのPageSetupを返します
    ''' </summary>
    ''' <param name="sheet">エクセルファイルWorksheet</param>
    ''' <returns>エクセルファイルWorksheetのPageSetup</returns>
    Public Function PageSetup(ByVal sheet As Object) As Object

        Me.defence()

        Dim setup As Object = sheet.PageSetup

        Me.comObjectStack.Push(setup)

        Return setup
    End Function


    ''' <summary>
    ''' クラス内の操作が正常終了するための防御処理
    ''' </summary>
    Private Sub defence()
        If Me.app Is Nothing Then
            ' Raised once the application has been quit or disposed; the message text comes from
            ' the resource key.
            Throw New ArgumentException(ResourceUtility.GetInstance.GetString("D0053M0008"))
        ElseIf Me.comObjectStack Is Nothing Then
            ' Rebuilds the stack if it is Nothing, so the Push calls in the accessors cannot fail
            ' on it.
            Me.comObjectStack = New Stack(Of Object)
        End If
    End Sub

End Class
