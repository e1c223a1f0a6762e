' Holds the settings that a drawing session shares: environment colors, the paper header font,
' snap permissions, printer hard margins, zoom and text defaults, and a set of behavior flags. It
' also holds the active page and the back and front device surfaces that views can share. The
' constructor fills in the default colors, the font and the snap object, and most properties are
' plain stored values read elsewhere. ActivePage raises ActivePageChanged only when the page
' really changes. Dispose releases the shared surfaces and the header font once; later calls do
' nothing.
Imports System
Imports System.Drawing
Imports System.Drawing.Printing
Imports System.Windows.Forms
Imports System.Drawing.Drawing2D
Imports System.Runtime.InteropServices
Imports Belnedex.DrawingObjects.Base
Imports Belnedex.DrawingObjects.Utilities

Public Class SdoRoot

	Implements IDisposable

#Region "コンストラクタ / デストラクタ"

	''' <summary>
	''' Paper must be set before PaperHardMargin, which copies the paper color at that point. Color
	''' is a structure, so changing Paper later leaves the hard margin color as it was. The header
	''' font created here is owned by the root and is released in Dispose or when PaperHeaderFont is
	''' replaced.
	''' </summary>
	Public Sub New()

		'システム色を取得
		Me._environmentColors.Background = _
			SystemColors.AppWorkspace

		'背景レイヤー色を設定
		Me._environmentColors.BackgroundLayer = _
			Color.FromArgb(192, 192, 192)

		'参照レイヤー色を設定
		Me._environmentColors.ReferenceViewLayer = _
			Color.FromArgb(192, 192, 192)

		'用紙色を設定
		Me._environmentColors.Paper = _
			Color.White

		'用紙枠色を設定
		Me._environmentColors.PaperBorder = _
			Color.Black

		'用紙ヘッダ色を設定
		Me._environmentColors.PaperHeader = _
			Color.Black

		'用紙ハードマージン色を設定
		Me._environmentColors.PaperHardMargin = _
			Me._environmentColors.Paper

		'用紙ヘッダフォントを設定
		Me._paperHeaderFont = _
			New Font("MS UI Gothic", 9)

           Me._allowSnaps = New SdoAllowSnaps()

	End Sub

	''' <summary>
	''' _isDisposed makes the work happen only once. The active page reference is only cleared, not
	''' disposed. Because the field is written directly, ActivePageChanged is not raised.
	''' </summary>
	Protected Overridable Overloads Sub Dispose(ByVal disposing As Boolean)

		If Me._isDisposed = False Then

			'アクティブ頁を破棄
			Me._activePage = Nothing

			'共有画面用デバイスサーフェイスが有る場合
			If Me._sharedFrontDeviceSurface Is Nothing = False Then

				'破棄
				Me._sharedFrontDeviceSurface.Dispose()

				Me._sharedFrontDeviceSurface = Nothing

			End If

			'共有画面用デバイスサーフェイスが有る場合
			If Me._sharedBackDeviceSurface Is Nothing = False Then

				'破棄
				Me._sharedBackDeviceSurface.Dispose()

				Me._sharedBackDeviceSurface = Nothing

			End If

			'用紙ヘッダフォントが有る場合
			If Me._paperHeaderFont Is Nothing = False Then

				'破棄
				Me._paperHeaderFont.Dispose()

				Me._paperHeaderFont = Nothing

			End If

			'破棄されていることを設定
			Me._isDisposed = True

		End If

	End Sub

	Public Overloads Sub Dispose() _
		Implements IDisposable.Dispose

		Me.Dispose(True)
		' Tells the garbage collector that finalization is no longer needed for this object, since
		' Dispose has already released its resources.
		GC.SuppressFinalize(Me)

	End Sub

#End Region

#Region "内部処理"

       Private _activePage As SdoPage
       ''' <summary>
       ''' Anyone can read it, but only code in the same assembly can set it. Assigning the page
       ''' that is already active does nothing and raises no event.
       ''' </summary>
       Public Property ActivePage() As SdoPage
           Get
               Return Me._activePage
           End Get
           Friend Set(ByVal value As SdoPage)
               If Me._activePage IsNot value Then
                   Me._activePage = value
                   Me.OnActivePageChanged(EventArgs.Empty)
               End If
           End Set
       End Property
       Protected Sub OnActivePageChanged(e As EventArgs)
           RaiseEvent ActivePageChanged(Me, e)
       End Sub
       Public Event ActivePageChanged As ActivePageChangedEventHandler
       Public Delegate Sub ActivePageChangedEventHandler(sender As Object, e As EventArgs)

	''' <summary>
	''' Defaults to True only on Win32NT-family platforms, checked once when the root is created;
	''' callers may override it afterwards.
	''' </summary>
	Private _isGdiScreemDrawingSupported As Boolean = (Environment.OSVersion.Platform = PlatformID.Win32NT)
	Public Property IsGdiScreemDrawingSupported() As Boolean
		Get
			Return Me._isGdiScreemDrawingSupported
		End Get
		Set(ByVal value As Boolean)
			Me._isGdiScreemDrawingSupported = value
		End Set
	End Property

	''' <summary>
	''' When this is False, writes to IsSharedUpdateDeviceSurface are ignored.
	''' </summary>
	Private _isSharedDeviceSurface As Boolean = True
	Public Property IsSharedDeviceSurface() As Boolean
		Get
			Return Me._isSharedDeviceSurface
		End Get
		Set(ByVal value As Boolean)
			Me._isSharedDeviceSurface = value
		End Set
	End Property

       Private _isSyncViewLocation As Boolean = False
       Public Property IsSyncViewLocation() As Boolean
           Get
               Return Me._isSyncViewLocation
           End Get
           Set(ByVal value As Boolean)
               Me._isSyncViewLocation = value
           End Set
       End Property

       Private _isAutoLineTipConnection As Boolean = False
       Public Property IsAutoLineTipConnection() As Boolean
           Get
               Return Me._isAutoLineTipConnection
           End Get
           Set(ByVal value As Boolean)
               Me._isAutoLineTipConnection = value
           End Set
       End Property

       Private _isAutoImageAction As Boolean = True
       Public Property IsAutoImageAction() As Boolean
           Get
               Return Me._isAutoImageAction
           End Get
           Set(ByVal value As Boolean)
               Me._isAutoImageAction = value
           End Set
       End Property

       Private _isKeybordActionShapeMove As Boolean = False
       Public Property IsKeybordActionShapeMove() As Boolean
           Get
               Return Me._isKeybordActionShapeMove
           End Get
           Set(ByVal value As Boolean)
               Me._isKeybordActionShapeMove = value
           End Set
       End Property

       Private _isOtherAppShapePaste As Boolean = False
       Public Property IsOtherAppShapePaste() As Boolean
           Get
               Return Me._isOtherAppShapePaste
           End Get
           Set(ByVal value As Boolean)
               Me._isOtherAppShapePaste = value
           End Set
       End Property

       ''' <summary>
       ''' Assigning a surface here or to SharedFrontDeviceSurface does not dispose the one it
       ''' replaces; Dispose releases only the surfaces held at that moment.
       ''' </summary>
       Friend Property SharedBackDeviceSurface() As SdoDeviceSurface
		Get
			Return Me._sharedBackDeviceSurface
		End Get
		Set(ByVal value As SdoDeviceSurface)
			Me._sharedBackDeviceSurface = value
		End Set
	End Property
	Private _sharedBackDeviceSurface As SdoDeviceSurface = Nothing

	Friend Property SharedFrontDeviceSurface() As SdoDeviceSurface
		Get
			Return Me._sharedFrontDeviceSurface
		End Get
		Set(ByVal value As SdoDeviceSurface)
			Me._sharedFrontDeviceSurface = value
		End Set
	End Property
	Private _sharedFrontDeviceSurface As SdoDeviceSurface = Nothing

	''' <summary>
	''' The setter stores the value only while IsSharedDeviceSurface is True; otherwise the previous
	''' value, initially True, stays.
	''' </summary>
	Friend Property IsSharedUpdateDeviceSurface() As Boolean
		Get
			Return Me._isSharedUpdateDeviceSurface
		End Get
		Set(ByVal value As Boolean)

			If Me._isSharedDeviceSurface Then
				Me._isSharedUpdateDeviceSurface = value
			End If

		End Set
	End Property
	Private _isSharedUpdateDeviceSurface As Boolean = True

	Public Property EnvironmentColors() As SdoEnvironmentColors
		Get
			Return Me._environmentColors
		End Get
		Set(ByVal value As SdoEnvironmentColors)
			Me._environmentColors = value
		End Set
	End Property
	Private _environmentColors As New SdoEnvironmentColors()

	''' <summary>
	''' Replacing the font disposes the old one, unless the same instance is assigned again;
	''' assigning Nothing also disposes it. The root then owns the new font and disposes it in
	''' Dispose, so a font handed over here should not be disposed by the caller, and a replaced
	''' font should not be used again.
	''' </summary>
	Public Property PaperHeaderFont() As Font
		Get
			Return Me._paperHeaderFont
		End Get
           Set(ByVal value As Font)
               If Me._paperHeaderFont IsNot Nothing AndAlso Me._paperHeaderFont IsNot value Then
                   Me._paperHeaderFont.Dispose()
               End If
               Me._paperHeaderFont = value
           End Set
	End Property
	Private _paperHeaderFont As Font = Nothing

       Public Property AutoScroll() As Boolean
           Get
               Return Me._autoScroll
           End Get
           Set(ByVal value As Boolean)
               Me._autoScroll = value
           End Set
       End Property
	Private _autoScroll As Boolean = False

       Private _maxUndoCount As Integer = SdoConstants.DefaultMaxUndoCount

       Public Property DefaultTextFontHeight() As Single
           Get
               Return Me._defaultTextFontHeight
           End Get
           Set(ByVal value As Single)
               Me._defaultTextFontHeight = value
           End Set
       End Property
       Private _defaultTextFontHeight As Single = SdoConstants.DefaultTextFontHeight

       Public Property CircleDivMaxLineLength() As Integer
           Get
               Return Me._circleDivMaxLineLength
           End Get
           Set(ByVal value As Integer)
               Me._circleDivMaxLineLength = value
           End Set
       End Property
       Private _circleDivMaxLineLength As Integer = SdoConstants.CircleDivMaxLineLength

       Public Property CircleDivMinCount() As Integer
           Get
               Return Me._circleDivMinCount
           End Get
           Set(ByVal value As Integer)
               Me._circleDivMinCount = value
           End Set
       End Property
       Private _circleDivMinCount As Integer = SdoConstants.CircleDivMinCount

       Public Property RightAngleActionMode() As Boolean
           Get
               Return Me._rightAngleActionMode
           End Get
           Set(ByVal value As Boolean)
               Me._rightAngleActionMode = value
           End Set
       End Property
       Private _rightAngleActionMode As Boolean = False

       ''' <summary>
       ''' Created once in the constructor and never replaced, so callers change its contents rather
       ''' than the object.
       ''' </summary>
       Public ReadOnly Property AllowSnaps() As SdoAllowSnaps
           Get
               Return Me._allowSnaps
           End Get
       End Property
       Private _allowSnaps As SdoAllowSnaps = Nothing

       ''' <summary>
       ''' The setter stores a new SdoMargins built from the assigned value rather than the assigned
       ''' instance, while the getter returns the stored instance itself.
       ''' </summary>
       Public Property PrinterHardMargins() As SdoMargins
           Get
               Return Me._printerHardMargins
           End Get
           Set(ByVal value As SdoMargins)
               Me._printerHardMargins = New SdoMargins(value)
           End Set
       End Property
       Private _printerHardMargins As New SdoMargins(0, 0, 0, 0)

       Public Property MouseWheelZoomRate() As Double
           Get
               Return Me._mouseWheelZoomRate
           End Get
           Set(ByVal value As Double)
               Me._mouseWheelZoomRate = value
           End Set
       End Property
       Private _mouseWheelZoomRate As Double = SdoConstants.MouseWheelZoomRate

       Private Shared _lineTipPointStyles As SdoLineTipPointStyleCollection = Nothing
       ''' <summary>
       ''' Created on first read and then shared by every SdoRoot; no lock guards the creation.
       ''' </summary>
       Public Shared ReadOnly Property LineTipPointStyles() As SdoLineTipPointStyleCollection
           Get
               If SdoRoot._lineTipPointStyles Is Nothing Then

                   SdoRoot._lineTipPointStyles = _
                       New SdoLineTipPointStyleCollection

               End If
               Return SdoRoot._lineTipPointStyles
           End Get
       End Property

       Public Property IsPrinterHardMarginOffset() As Boolean
           Get
               Return Me._isPrinterHardMarginOffset
           End Get
           Set(ByVal value As Boolean)
               Me._isPrinterHardMarginOffset = value
           End Set
       End Property
       Private _isPrinterHardMarginOffset As Boolean = False

       Private _isDisposed As Boolean = False

       ''' <summary>
       ''' Shared field, so a change applies to every root at once.
       ''' </summary>
       Public Shared IsImageDraggingFullView As Boolean = True

#End Region

   End Class
