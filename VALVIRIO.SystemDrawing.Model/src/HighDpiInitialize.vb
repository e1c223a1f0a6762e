' Scales WinForms layout values designed at 96 DPI to the current display. EnvDpiPar96Dpi measures
' the DPI once and caches the ratio, and GetEnvDpiPixel multiplies a 96-DPI pixel value by it.
' InitFlexGrid and InitListView apply that scaling to column widths. For a grid, they also scale
' fixed-row heights and the default row size, set Tab and Enter to cycle, and select the editor's
' text when editing starts. Calling InitFlexGrid twice on one grid scales it again and attaches a
' second handler.
Imports System.ComponentModel
Imports C1.Win.C1FlexGrid

''' <summary>
''' 専用モジュール
''' </summary>
Public Module HighDpiInitialize


    ''' <summary>
    ''' 環境DPI(96dpi:1.00)
    ''' </summary>
    Dim _envDpiPar96Dpi As Double = 1.0
    ''' <summary>
    ''' Once set, later reads return the cached ratio without measuring again.
    ''' </summary>
    Dim _isCreated As Boolean = False
    Public ReadOnly Property EnvDpiPar96Dpi() As Double
        Get
            If _isCreated = False Then
                Dim bmpImage As New Bitmap(1, 1)
                Dim grImage As Graphics = Graphics.FromImage(bmpImage)
                ' The ratio is horizontal DPI over 96. For example, 144 DPI gives 1.5.
                _envDpiPar96Dpi = grImage.DpiX / 96
                grImage.Dispose()
                bmpImage.Dispose()
                _isCreated = True
            End If

            Return _envDpiPar96Dpi
        End Get
    End Property

    ''' <summary>
    ''' FlexGrid初期化(サイズ)
    ''' </summary>
    Public Sub InitFlexGrid(grid As C1FlexGrid)

        If grid Is Nothing = False Then
            For col = 0 To grid.Cols.Count - 1
                ' Every column is scaled, including fixed ones.
                grid.Cols(col).WidthDisplay = GetEnvDpiPixel(grid.Cols(col).WidthDisplay)
            Next
            ' Only fixed rows get an explicit height. Other rows follow DefaultSize, which is
            ' scaled next.
            For row As Int32 = 0 To grid.Rows.Fixed - 1
                grid.Rows(row).HeightDisplay = GetEnvDpiPixel(grid.Rows(row).HeightDisplay)
            Next
            grid.Rows.DefaultSize = GetEnvDpiPixel(grid.Rows.DefaultSize)

            grid.KeyActionTab = KeyActionEnum.Cycle
            grid.KeyActionEnter = KeyActionEnum.Cycle

            ' Each call adds another handler to the grid.
            AddHandler grid.StartEdit, AddressOf FlexGrid_StartEdit
        End If
    End Sub

    Private Sub FlexGrid_StartEdit(sender As Object, e As C1.Win.C1FlexGrid.RowColEventArgs)
        Dim grid As C1.Win.C1FlexGrid.C1FlexGrid = TryCast(sender, C1.Win.C1FlexGrid.C1FlexGrid)
        If grid.Editor Is Nothing = False Then
            'TextBox
            Dim tbx As TextBox = TryCast(grid.Editor, TextBox)
            If tbx Is Nothing = False Then
                tbx.SelectAll()
            End If

            Dim numericControl As NumericUpDown = TryCast(grid.Editor, NumericUpDown)
            If numericControl Is Nothing = False Then
                ' A length of Int32.MaxValue selects the whole text, whatever its length.
                numericControl.[Select](0, Int32.MaxValue)
            End If
        End If
    End Sub


    Public Sub InitListView(listView As System.Windows.Forms.ListView)
        If listView Is Nothing = False Then
            For col As Integer = 0 To listView.Columns.Count - 1
                listView.Columns(col).Width = GetEnvDpiPixel(listView.Columns(col).Width)
            Next
        End If
    End Sub


    ''' <summary>
    ''' 環境に応じたPixel数を返す(96dpiの座標値を環境に合わせる)
    ''' </summary>
    Public Function GetEnvDpiPixel(pixelValue As Int32) As Int32
        ' CType rounds to the nearest integer, with halves going to even. For example, at 1.25, a
        ' value of 25 becomes 31 (from 31.25), and 50 becomes 62 (from 62.5).
        Return CType(pixelValue * EnvDpiPar96Dpi, Int32)
    End Function

End Module
