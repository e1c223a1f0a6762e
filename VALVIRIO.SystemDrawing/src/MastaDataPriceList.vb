' Fills a price-list report sheet by writing one fixed set of values, keyed by CellKeys, into the
' sheet passed to UpdateSheet.
Imports VALVIRIO.SystemDrawing.Model
Imports Belnedex.DrawingObjects

''' <summary>
''' 単価表パーツリスト  帳票クラス
''' </summary>
Public Class MastaDataPriceList
    Inherits ReportSheet

#Region "定数定義"
    ''' <summary>
    ''' セル
    ''' </summary>
    Protected Enum CellKeys
        ''' <summary>
        ''' The members after this one count upward by one from 1, so DefaultDiscountRate is 2 and
        ''' Price is 12.
        ''' </summary>
        CustomerName = 1
        DefaultDiscountRate
        Unit
        Model
        Type
        Remarks1
        Remarks2
        Description
        UnitPrice
        DiscountRate
        Discount
        Price
    End Enum
#End Region

#Region "コンストラクタ"
    ''' <summary>
    ''' 単価表パーツリスト 帳票クラスの新しいインスタンスを生成します。
    ''' </summary>
    ''' <param name="document">ドキュメント情報</param>
    ''' <param name="pageNumber">ページ位置情報</param>
    Public Sub New(ByVal document As VALVIRIO.SystemDrawing.Model.Document,
            ByVal pageNumber As Belnedex.ExBook.EC.PageNumber)
        MyBase.New(document, pageNumber)
    End Sub
#End Region

#Region "メソッド"
    ''' <summary>
    ''' シートの内容を更新します。
    ''' </summary>
    ''' <param name="exSheet">更新するシート</param>
    ''' <returns>True - 更新を継続する / False - 更新を中止する</returns>
    Public Overrides Function UpdateSheet(ByVal exSheet As Belnedex.ExBook.EC.ExSheet) As Boolean

        ' Every key is written with the same two arguments, 0 and 1, and the remarks and
        ' description keys receive empty strings.
        exSheet.SetValue(CellKeys.CustomerName, 0, 1, "YYYYカンパニー")
        exSheet.SetValue(CellKeys.DefaultDiscountRate, 0, 1, "80")
        exSheet.SetValue(CellKeys.Unit, 0, 1, "IndoorUnit")
        exSheet.SetValue(CellKeys.Model, 0, 1, "MML-AP0074BH-E")
        exSheet.SetValue(CellKeys.Type, 0, 1, "2-Way Cussette")
        exSheet.SetValue(CellKeys.Remarks1, 0, 1, "")
        exSheet.SetValue(CellKeys.Remarks2, 0, 1, "")
        exSheet.SetValue(CellKeys.Description, 0, 1, "")
        exSheet.SetValue(CellKeys.UnitPrice, 0, 1, 50000D)
        ' CStr(80) + "%" yields the text "80%", whereas UnitPrice, Discount and Price are passed
        ' as Decimal values.
        exSheet.SetValue(CellKeys.DiscountRate, 0, 1, CStr(80) + "%")
        exSheet.SetValue(CellKeys.Discount, 0, 1, 10000D)
        ' The figures agree: 50000 less the 10000 discount leaves 40000, which is 80% of the unit
        ' price.
        exSheet.SetValue(CellKeys.Price, 0, 1, 40000D)

        ' Returning True tells the caller to keep updating.
        Return True
    End Function

#End Region

End Class
