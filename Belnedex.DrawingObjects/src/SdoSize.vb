Imports System.Drawing

''' <summary>
''' サイズを表すための構造体
''' </summary>
<Serializable()> _
Public Structure SdoSize
    ''' <summary>
    ''' 幅方向の大きさ
    ''' </summary>
    Public Width As Double
    ''' <summary>
    ''' 高さ方向の大きさ
    ''' </summary>
    Public Height As Double

    ''' <summary>
    ''' インスタンスを初期化します。
    ''' </summary>
    ''' <param name="width">幅方向の大きさ</param>
    ''' <param name="height">高さ方向の大きさ</param>
    Public Sub New(ByVal width As Double, _
                   ByVal height As Double)
        MyClass.New()
        Me.Width = width
        Me.Height = height
    End Sub

    ''' <summary>
    ''' インスタンスを初期化します。
    ''' </summary>
    ''' <param name="size">サイズ</param>
    Public Sub New(ByVal size As Size)
        ' Integer sizes convert to Double exactly. Single values from SizeF may carry binary
        ' artifacts; for example, 0.1 becomes about 0.100000001490116.
        MyClass.New()
        Me.Width = size.Width
        Me.Height = size.Height
    End Sub

    ''' <summary>
    ''' インスタンスを初期化します。
    ''' </summary>
    ''' <param name="size">サイズ</param>
    Public Sub New(ByVal size As SizeF)
        MyClass.New()
        Me.Width = size.Width
        Me.Height = size.Height
    End Sub

    ''' <summary>
    ''' サイズの中央座標を取得します。
    ''' </summary>
    ''' <value>座標</value>
    ''' <returns>座標</returns>
    ReadOnly Property Center() As SdoPoint
        Get
            ' The centre is measured from (0, 0). For example, a size of 200 × 100 gives (100,
            ' 50).
            Return New SdoPoint(Width / 2, Height / 2)
        End Get
    End Property

End Structure
