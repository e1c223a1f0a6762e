' Keeps one shared CentralControl that caches, for one TubingSystem at a time, the thumbnail
' groups and the central controller images placed on them, and answers lookups from those caches.
' GetInstance has to run first: it creates the instance, disposes the cached groups, images and
' address items when a different system is passed, and rebuilds the groups and images from that
' system's owning document. Most of the shared queries return an empty list, Nothing or False when
' the instance or either cache is absent. Groups are found by a system key among their items, or
' by a tag made of "HE" or "EK" followed by a ventilator or ERV kit key. Controllers are found by
' group key, and where a group holds several, the one whose pin has the largest Y is chosen.
Imports System.Windows.Forms
Imports Belnedex.CadDrawing
Imports Belnedex.DrawingObjects
Imports ST.Common

Partial Public Class CentralControl

#Region "Constants"
	''' <summary>
	''' Prefix joined to a ventilator key to form the tag compared with each group item's ToString,
	''' so ventilator key 12 is looked up as "HE12".
	''' </summary>
	Public Const _thumbnailHeatExchangerTagKey As String = "HE"
	''' <summary>
	''' Prefix joined to an ERV kit key in the same way, so ERV kit key 3 is looked up as "EK3".
	''' </summary>
	Public Const _thumbnailERVKitTagKey As String = "EK"

	''' <summary>
	''' Format : Frontで表示するTCC-Link内のCentral Address表示形式
	''' </summary>
	''' <remarks>[showのみ]TCC-Line1 / Relay Address9 / Central Address:31</remarks>
	Public Const _fmt_CentralAddress As String = "TCC-Line{0} / Relay Address{1} / Central Address:{2}"

	''' <summary>
	''' Format : Frontで表示するTCC-Link内のSystem Address表示形式
	''' </summary>
	''' <remarks>[showのみ]TCC-Line1 / Relay Address9 / System Address:31</remarks>
	Public Const _fmt_SystemAddress As String = "TCC-Line{0} / Relay Address{1} / System Address:{2}"

	''' <summary>
	''' Indesign レポート内に記載するSystem Address とIndoor Address の表示フォーマット
	''' </summary>
	''' <remarks></remarks>
	Public Const _fmt_IndoorUnitAddress As String = "System Address:{0} - IndoorUnit Address:{1}"

#End Region

#Region "Field"
	Private _sysAdrsVntErv As String = ControllerAddressItem.TCC_LINK_Adapter_SystemAddress.ToString
	''' <summary>
	''' Groups for the system last passed to GetInstance. Nothing until GetInstance builds them, and
	''' disposed and rebuilt whenever another system is passed.
	''' </summary>
	Private _thumbnailGroups As ThumbnailImageGroups = Nothing
	''' <summary>
	''' Controller images for the same system. ControllerImages exposes this field, and GetInstance
	''' disposes and rebuilds it together with the groups.
	''' </summary>
	Private _controllerImages As CentralControllerImages = Nothing

	''' <summary>
	''' Address item lists. GetInstance clears and disposes each one and empties the list when the
	''' system changes.
	''' </summary>
	Private _controllerAddress As List(Of ControllerAddressItems) = New List(Of ControllerAddressItems)
	''' <summary>
	''' Counter that goes back to 0 whenever GetInstance empties the address item list.
	''' </summary>
	Private _controllerAddressKey As Integer = 0

	''' <summary>
	''' Hash of the last system seen by GetInstance. It starts at 0, so a first system whose hash is
	''' 0 skips the reset branch, which does no harm because nothing is cached yet.
	''' </summary>
	Private _tsHashCode As Integer = 0

	' TCC LINKの設定用データを設定するためのXMLデータ
	Private _controllerAddressXml As Xml.XmlElement = Nothing

	''' <summary>
	''' The one instance used by all shared members. The private constructor leaves GetInstance as
	''' the only way to create it.
	''' </summary>
	Private Shared _instance As CentralControl = Nothing
#End Region

#Region "Constructor"
	''' <summary>
	''' コンストラクタ
	''' </summary>
	''' <remarks></remarks>
	Private Sub New()
	End Sub

#End Region

	''' <summary>
	''' The setter swaps the cached image collection without disposing the one it replaces.
	''' GetInstance disposes only the collection stored here when the system changes.
	''' </summary>
	Public Property ControllerImages() As CentralControllerImages
		Get
			Return Me._controllerImages
		End Get
		Set(value As CentralControllerImages)
			Me._controllerImages = value
		End Set
	End Property

#Region "Voids"
	''' <summary>
	''' Returns the single shared instance, rebuilt for whichever TubingSystem is passed. The
	''' system is identified by GetHashCode and by the cached groups' own system. A Nothing ts throws here.
	''' </summary>
	Public Shared Function GetInstance(ByRef ts As TubingSystem) As CentralControl
		If _instance Is Nothing Then _instance = New CentralControl

		If _instance IsNot Nothing Then
			Dim tsHash As Integer = ts.GetHashCode
			' Switching to another system disposes the cached groups, images and address
			' items, so references obtained earlier must not be used after this call.
			' Mono derives an object's hash from its address, so a new project's system can get the
			' hash of the closed project's one: the cached groups' own system is compared too.
			If tsHash <> _instance._tsHashCode OrElse (_instance._thumbnailGroups IsNot Nothing AndAlso _instance._thumbnailGroups.TubingSystem IsNot ts) Then
				' Each cache is cleared, disposed and set to Nothing, so the Is Nothing checks
				' further down rebuild it for the new system.
				If _instance._thumbnailGroups IsNot Nothing Then
					_instance._thumbnailGroups.Clear()
					_instance._thumbnailGroups.Dispose()
					_instance._thumbnailGroups = Nothing
				End If
				If _instance._controllerImages IsNot Nothing Then
					_instance._controllerImages.Clear()
					_instance._controllerImages.Dispose()
					_instance._controllerImages = Nothing
				End If

				' Every address item is cleared and disposed before the list is emptied and the
				' counter reset, so no item from the previous system survives the switch.
				If _instance._controllerAddress.Any Then
					For Each item In _instance._controllerAddress
						item.Clear()
						item.Dispose()
					Next
					_instance._controllerAddress.Clear()
					_instance._controllerAddressKey = 0
				End If
				' The new hash is stored only after the old caches are released, so the next call
				' with the same system skips this branch.
				_instance._tsHashCode = ts.GetHashCode
			End If
		End If

		' Builds missing caches from the system's owning document. This happens on the first call
		' and after a switch; otherwise the existing objects are returned unchanged.
		If _instance._thumbnailGroups Is Nothing Then
			_instance._thumbnailGroups = New ThumbnailImageGroups(ts.OwnerCollection.Document, ts)
		End If
		If _instance._controllerImages Is Nothing Then
			_instance._controllerImages = New CentralControllerImages(ts.OwnerCollection.Document, ts)
		End If

		Return _instance
	End Function

	''' <summary>
	''' 渡されたSystemKeyが所属するThumbnailImageGroup上に
	''' CentralControllerImageが存在するか否かを判定します。
	''' </summary>
	''' <param name="systemKey"></param>
	''' <param name="isVentilator"></param>
	''' <param name="isERV"></param>
	''' <param name="ccList"></param>
	''' <returns></returns>
	Public Shared Function ExistsController(systemKey As String, _
										   isVentilator As Boolean, _
										   isERV As Boolean, _
										   Optional ByRef ccList As List(Of CentralControllerImage) = Nothing) As Boolean

		' Only the instance is checked here. The group and image caches are used as they stand.
		If _instance Is Nothing Then Return False

		' When both flags are set, the ERV kit prefix wins because it is assigned last. With
		' neither flag, the tag is the bare systemKey, so isVentilator with systemKey "5" gives
		' "HE5".
		Dim tg As String = ""
		If isVentilator Then tg = _thumbnailHeatExchangerTagKey
		If isERV Then tg = _thumbnailERVKitTagKey

		tg = tg & systemKey

		' A group matches when any of its items' ToString equals the tag exactly, with case
		' sensitivity.
		Dim targetGroups = _instance._thumbnailGroups.Where(Function(t) t.Items.Any(Function(x) x.ToString().Equals(tg)))

		If targetGroups.Any Then
			For Each tgGroup In targetGroups
				' Controllers are tied to a group by GroupKey equal to the group's Key.
				Dim targetCCtrls = _instance.ControllerImages.Where(Function(c) c.GroupKey = tgGroup.Key)
				If targetCCtrls.Any Then
					' ccList is replaced, not appended to, and only when the caller passed a list.
					' Passing Nothing just asks whether a controller exists.
					If ccList IsNot Nothing Then
						ccList = targetCCtrls.ToList
					End If
					' Stops at the first matching group that has controllers, so any later
					' matching groups are not examined.
					Return True
				End If
			Next
		End If

		Return False

	End Function

	''' <summary>
	''' Collects the Master of every cached controller image in collection order. The result is
	''' empty when the instance or a cache is missing.
	''' </summary>
	Public Shared Function GetAllControllerData(ByVal document As Document) As List(Of FixedCentralController)
		Dim res As List(Of FixedCentralController) = New List(Of FixedCentralController)
		If _instance Is Nothing Then Return res
		If _instance._thumbnailGroups Is Nothing Then Return res
		If _instance._controllerImages Is Nothing Then Return res

		For Each controllerImage In _instance._controllerImages
			res.Add(controllerImage.Master)
		Next

		Return res
	End Function

	Public Shared Function GetReportAddressData(ByVal document As Document) As List(Of ReportAddressData)
		' 端末数
		Dim res As List(Of ReportAddressData) = New List(Of ReportAddressData)()
		If _instance Is Nothing Then Return res
		If _instance._thumbnailGroups Is Nothing Then Return res
		If _instance._controllerImages Is Nothing Then Return res

		' Starting count handed to getReportData for each chosen controller.
		Dim totalNum As Integer = 1
		' Controllers already reported. A controller chosen by several groups contributes its rows
		' only once.
		Dim targetList As List(Of Object) = New List(Of Object)


		For Each tg In _instance._thumbnailGroups
			Dim targetCCtrl As CentralControllerImage = Nothing
			Dim ccis = _instance._controllerImages.GetControllers(tg.Key)

			' Among the group's controllers, the highest pin Y with an address type other than
			' None is chosen. With typed controllers at Y 120 and 80, the one at 120 is used.
			Dim orderdCtrl = ccis.OrderByDescending(Function(item) item.ImageShape.Pin.Y)
			For Each oder In orderdCtrl
				If oder.GetAddressType(True) <> ControllerTypeKeys.None Then
					targetCCtrl = oder
					Exit For
				End If
			Next

			' A group with no typed controller adds no rows.
			If targetCCtrl Is Nothing Then Continue For

			If targetList.Contains(targetCCtrl) Then Continue For
			targetList.Add(targetCCtrl)

			Dim rds As List(Of ReportAddressData) = _instance.getReportData(targetCCtrl, totalNum)
			For Each rd In rds
				' A row is dropped when an earlier row has the same line, central address,
				' system address and indoor address, even if it came from another controller.
				If Not res.Where(Function(r) r.LineNo = rd.LineNo AndAlso r.CentralAddress = rd.CentralAddress AndAlso r.SystemAddress = rd.SystemAddress AndAlso r.IndoorUnitAddress = rd.IndoorUnitAddress).Any Then
					res.Add(rd)
				End If
			Next
		Next

		Return res

	End Function

	''' <summary>
	''' アプリ上で設定されているTCC-Linkアドレスを取得します
	''' </summary>
	''' <param name="groupKey">TCC-Linkアドレスを取得するためのグループキー</param>
	''' <returns>取得したTCC-Linkアドレス</returns>
	''' <remarks></remarks>
	Public Function GetCntrAdrsSetting(ByVal groupKey As Integer) As CentralControllerImage
		Dim res As CentralControllerImage = Nothing

		Dim targetCCtrl As CentralControllerImage = Nothing

		' Reads the shared instance, not Me. The same selection as GetReportAddressData follows:
		' the highest pin Y among controllers whose address type is not None.
		Dim ccis = _instance._controllerImages.GetControllers(groupKey)

		targetCCtrl = ccis.Where(Function(cci) cci.GetAddressType(True) <> ControllerTypeKeys.None). _
			OrderByDescending(Function(cci) cci.ImageShape.Pin.Y).FirstOrDefault

		If targetCCtrl IsNot Nothing Then
			Dim shapeTarget As List(Of SdoImageShape) = New List(Of SdoImageShape)
			shapeTarget.Add(targetCCtrl.ImageShape)
			Dim menuFlag As Boolean = False
			' The context menu type computed for that single shape decides whether the controller
			' is returned.
			Dim context = _instance.GetContextMenu(shapeTarget, menuFlag)
			' Only these central controller context types return the controller. Any other type
			' gives Nothing, the same result as a group with no typed controller.
			Select Case context
				Case ContextType.CNTTCC, ContextType.CNTLLC, ContextType.CNTDIC, ContextType.CNTBMS, ContextType.CntMngSK40, ContextType.CntMngSK50, ContextType.CntMngSK60, ContextType.CntMngSK70
					res = targetCCtrl
				Case Else
					res = Nothing
			End Select
		End If

		Return res

	End Function

	Public Shared Function GetReportControllerData(ByVal document As Document) As List(Of FixedCentralController)
		Dim res As List(Of FixedCentralController) = New List(Of FixedCentralController)

		If _instance Is Nothing Then Return res
		If _instance._thumbnailGroups Is Nothing Then Return res
		If _instance._controllerImages Is Nothing Then Return res

		For Each controllerImage In _instance._controllerImages
			' Only images whose IsDelete is True contribute their Master.
			If controllerImage.IsDelete Then res.Add(controllerImage.Master)
		Next

		Return res
	End Function

	Public Shared Function GetQuotationControllers(ByVal document As Document) As SortedList(Of Integer, CentralControllerImage)

		Dim res As SortedList(Of Integer, CentralControllerImage) = New SortedList(Of Integer, CentralControllerImage)

		If _instance Is Nothing Then Return res
		If _instance._thumbnailGroups Is Nothing Then Return res
		If _instance._controllerImages Is Nothing Then Return res

		' Ordered top to bottom by pin Y descending, then left to right by pin X ascending.
		Dim ordered = _instance._controllerImages.OrderByDescending(Function(CCImg) CCImg.ImageShape.Pin.Y).ThenBy(Function(CCImg) CCImg.ImageShape.Pin.X)

		' Numbering starts at 1 and advances only for included images, so the keys run 1..n with
		' no gaps. For three images where the middle one has IsDelete False, the keys are 1 and 2.
		Dim num As Integer = 1
		For Each order In ordered
			If order.IsDelete Then
				res.Add(num, order)
				num += 1
			End If
		Next

		Return res
	End Function

	''' <summary>
	''' 渡されたTubingSystemを基に、当該TubingSystemが所属するサムネイルグループ上の中央制御器を最上位まで遡って返却します。
	''' </summary>
	''' <param name="tsKey"></param>
	''' <returns></returns>
	Public Shared Function SearchParentMost(tsKey As Integer, Optional ByVal checkLine2 As Boolean = False) As CentralControllerImage

		Dim findTarget As CentralControllerImage = Nothing
		If _instance Is Nothing Then Return findTarget
		If _instance._thumbnailGroups Is Nothing Then Return findTarget
		If _instance._controllerImages Is Nothing Then Return findTarget

		' A group matches when tsKey is among the distinct system keys of its items.
		Dim targetGroups = _instance._thumbnailGroups.Where(Function(t) GetSystemKeys(t).Contains(tsKey))
		If targetGroups.Any Then
			' Only the first matching group is searched, even when several match.
			Dim thumbKey As Integer = targetGroups.First.Key
			' checkLine2 chooses the image collection's line-2 search instead of its parent-most
			' search for that group key.
			If checkLine2 Then
				findTarget = _instance._controllerImages.SearchLine2(thumbKey)
			Else
				findTarget = _instance._controllerImages.SearchParentMost(thumbKey)
			End If

		End If

		Return findTarget
	End Function

	Public Shared Function SearchParentMostVentilator(vnKey As Integer, chkLine2 As Boolean, Optional ByRef thumGroups As List(Of ThumbnailImageGroup) = Nothing) As CentralControllerImage
		Dim findTarget As CentralControllerImage = Nothing
		If _instance Is Nothing Then Return findTarget
		If _instance._thumbnailGroups Is Nothing Then Return findTarget
		If _instance._controllerImages Is Nothing Then Return findTarget

		' Builds the "HE" tag, so vnKey 8 is matched as "HE8" against item ToString values.
		Dim tghe As String = _thumbnailHeatExchangerTagKey & vnKey.ToString
		Dim targetGroups = _instance._thumbnailGroups.Where(Function(t) t.Items.Any(Function(item) item.ToString().Equals(tghe)))
		If targetGroups.Any Then

			Dim thumbKey As Integer = targetGroups.First.Key

			If chkLine2 Then
				findTarget = _instance._controllerImages.SearchLine2(thumbKey)
			Else
				findTarget = _instance._controllerImages.SearchParentMost(thumbKey)
			End If

			' Every matching group is appended to the caller's list, not just the first one used
			' for the search. Nothing is appended when the caller passed no list.
			If thumGroups IsNot Nothing Then
				thumGroups.AddRange(targetGroups.ToList)
			End If
		End If

		Return findTarget
	End Function

	Public Shared Function SearchParentMostERVKit(ekKey As Integer, chkLine2 As Boolean, Optional ByRef thumGroups As List(Of ThumbnailImageGroup) = Nothing) As CentralControllerImage
		Dim findTarget As CentralControllerImage = Nothing
		If _instance Is Nothing Then Return findTarget
		If _instance._thumbnailGroups Is Nothing Then Return findTarget
		If _instance._controllerImages Is Nothing Then Return findTarget

		' Same lookup as the ventilator case, with the "EK" tag.
		Dim thmek As String = _thumbnailERVKitTagKey & ekKey.ToString
		Dim targetGroups = _instance._thumbnailGroups.Where(Function(t) t.Items.Any(Function(x) x.ToString().Equals(thmek)))
		If targetGroups.Any Then

			Dim thumbKey As Integer = targetGroups.First.Key

			If chkLine2 Then
				findTarget = _instance._controllerImages.SearchLine2(thumbKey)
			Else
				findTarget = _instance._controllerImages.SearchParentMost(thumbKey)
			End If

			If thumGroups IsNot Nothing Then
				thumGroups.AddRange(targetGroups.ToList)
			End If
		End If

		Return findTarget
	End Function

	''' <summary>
	''' CADに書かれたTubingSystemとTCC-Linkのデータリストを取得します。
	''' </summary>
	''' <param name="tsKey"></param>
	''' <param name="sortLeft"></param>
	''' <returns></returns>
	Public Shared Function GetCADTCCLinkData(tsKey As Integer, Optional ByVal sortLeft As Boolean = False) As List(Of KeyValuePair(Of Integer, CentralControl.CADTCCLinkType))
		Dim res As List(Of KeyValuePair(Of Integer, CentralControl.CADTCCLinkType))
		res = New List(Of KeyValuePair(Of Integer, CentralControl.CADTCCLinkType))()
		If _instance Is Nothing Then Return res
		If _instance._thumbnailGroups Is Nothing Then Return res
		If _instance._controllerImages Is Nothing Then Return res

		' Data is taken from the first group whose item system keys contain tsKey. sortLeft is
		' passed through unchanged.
		Dim targetGroups = _instance._thumbnailGroups.Where(Function(t) GetSystemKeys(t).Contains(tsKey))
		If targetGroups.Any Then
			res.AddRange(_instance.getCADTCCLinkDataMain(targetGroups.First, sortLeft))
		End If

		Return res
	End Function

	Public Shared Function GetCADTCCLinkDataVentilator(vnKey As Integer) As List(Of KeyValuePair(Of Integer, CentralControl.CADTCCLinkType))
		Dim res As List(Of KeyValuePair(Of Integer, CentralControl.CADTCCLinkType))
		res = New List(Of KeyValuePair(Of Integer, CentralControl.CADTCCLinkType))

		If _instance Is Nothing Then Return res
		If _instance._thumbnailGroups Is Nothing Then Return res
		If _instance._controllerImages Is Nothing Then Return res

		' The ventilator and ERV kit variants always call getCADTCCLinkDataMain with sortLeft
		' False.
		Dim tghe As String = _thumbnailHeatExchangerTagKey & vnKey.ToString()
		Dim targetGroups = _instance._thumbnailGroups.Where(Function(t) t.Items.Any(Function(x) x.ToString().Equals(tghe)))
		If targetGroups.Any Then
			res.AddRange(_instance.getCADTCCLinkDataMain(targetGroups.First, False))
		End If

		Return res

	End Function

	Public Shared Function GetCADTCCLinkDataERVKit(ekKey As Integer) As List(Of KeyValuePair(Of Integer, CentralControl.CADTCCLinkType))
		Dim res As List(Of KeyValuePair(Of Integer, CentralControl.CADTCCLinkType))
		res = New List(Of KeyValuePair(Of Integer, CentralControl.CADTCCLinkType))

		If _instance Is Nothing Then Return res
		If _instance._thumbnailGroups Is Nothing Then Return res
		If _instance._controllerImages Is Nothing Then Return res

		Dim thmek As String = _thumbnailERVKitTagKey & ekKey.ToString()
		Dim targetGroups = _instance._thumbnailGroups.Where(Function(t) t.Items.Any(Function(x) x.ToString().Equals(thmek)))
		If targetGroups.Any Then
			res.AddRange(_instance.getCADTCCLinkDataMain(targetGroups.First, False))
		End If
		Return res
	End Function

	Public Shared Function GetThumbnailImageGroup(systemKey As String) As ThumbnailImageGroup
		Dim res As ThumbnailImageGroup = Nothing
		If _instance Is Nothing Then Return res
		If _instance._thumbnailGroups Is Nothing Then Return res
		If _instance._controllerImages Is Nothing Then Return res

		' 参照テーブルだけでグループリストを取得するためにドキュメントコレクションを取得
		Dim docCollection As TubingSystems = _instance._thumbnailGroups.TubingSystem.OwnerCollection

		' Linear search in group order. The inner Exit For leaves only the item loop, and the
		' check after it leaves the group loop, so the first group with an exact SystemKey match
		' is returned.
		For Each tg In _instance._thumbnailGroups
			For Each item In tg.Items
				If item.SystemKey = systemKey Then
					res = tg
					Exit For
				End If
			Next
			If res IsNot Nothing Then Exit For
		Next

		Return res
	End Function

	''' <summary>
	''' Converts tsKey to its decimal text, so 7 is looked up as "7". Returns -1 when no group is
	''' found or the caches are missing.
	''' </summary>
	Public Function GetThumbnailGroupKey(ByVal tsKey As Integer) As Integer
		Dim group As ThumbnailImageGroup = GetThumbnailImageGroup(tsKey.ToString())
		If group Is Nothing Then Return -1
		Return group.Key
	End Function

	''' <summary>
	''' Distinct system keys of a group's items, in first-seen order.
	''' </summary>
	Private Shared Function GetSystemKeys(ByVal group As ThumbnailImageGroup) As List(Of String)
		Return group.Items.Select(Function(item) item.SystemKey).Distinct().ToList()
	End Function

	Public Shared Function SearchTubingSystemList(groupKey As Integer) As List(Of String)
		Dim res As List(Of String) = New List(Of String)

		If _instance Is Nothing Then Return res
		If _instance._thumbnailGroups Is Nothing Then Return res
		If _instance._controllerImages Is Nothing Then Return res

		' Every group with this Key is scanned. Each system key is added once, in the order first
		' met.
		Dim targetGroups = _instance._thumbnailGroups.Where(Function(t) t.Key = groupKey)
		If targetGroups.Any Then
			For Each tg In targetGroups
				For Each thumbImg In tg.Items
					If Not res.Contains(thumbImg.SystemKey) Then res.Add(thumbImg.SystemKey)
				Next
			Next
		End If

		Return res
	End Function

	Public Shared Sub ErrorCheckCentralControls()
		If _instance Is Nothing Then Return
		If _instance._thumbnailGroups Is Nothing Then Return
		If _instance._controllerImages Is Nothing Then Return

		' Hands both caches to the check on the image collection's TubingSystem, so they must
		' belong to the same system. GetInstance keeps them paired.
		_instance._controllerImages.TubingSystem.ErrorCheckCentralControls(_instance._thumbnailGroups, _instance._controllerImages, False)
	End Sub

	''' <summary>
	''' 渡されたCentralControllerImageが属する TCC下のTubingSystemKey を返却します
	''' </summary>
	''' <param name="cci"></param>
	''' <param name="line2">TCC2下のTSを返却したい場合はtrue</param>
	''' <returns></returns>
	Public Shared Function GetTubingSystemKeysBelongCentralControl(cci As CentralControllerImage, line2 As Boolean) As List(Of Integer)

		Dim res As List(Of Integer) = New List(Of Integer)
		If _instance Is Nothing Then Return res
		If _instance._thumbnailGroups Is Nothing Then Return res
		If _instance._controllerImages Is Nothing Then Return res

		Dim groupKey As Integer = cci.GroupKey
		If line2 Then
			If cci.GroupKeyLineSetting.HasValue Then
				If cci.GroupKeyLineSetting.HasValue Then
					groupKey = cci.GroupKeyLineSetting.Value
				Else
					Return res
				End If
			Else
				Return res
			End If
		End If

		' Only the first group with the chosen key is read. A group whose TubingSystemKeys is
		' Nothing gives an empty result.
		For Each tg In _instance._thumbnailGroups
			If tg.Key = groupKey Then

				If tg.TubingSystemKeys Is Nothing Then Exit For

				For Each sk In tg.TubingSystemKeys
					' Keys that IsNumeric rejects are skipped rather than parsed.
					If IsNumeric(sk) Then
						Dim skInt As Integer = Integer.Parse(sk)
						res.Add(skInt)
					End If
				Next

				Exit For
			End If
		Next

		Return res

	End Function

	''' <summary>
	''' Text variant of the lookup above. It returns every key of the first matching group as
	''' stored, in order, with no numeric filtering.
	''' </summary>
	Public Shared Function GetTSKeysBelongCCtrlr(cCtrlrImg As CentralControllerImage, line2 As Boolean) As List(Of String)

		Dim res As List(Of String) = New List(Of String)
		If _instance Is Nothing Then Return res
		If _instance._thumbnailGroups Is Nothing Then Return res
		If _instance._controllerImages Is Nothing Then Return res

		Dim grpKey As Integer = cCtrlrImg.GroupKey
		If line2 Then
			If Not cCtrlrImg.GroupKeyLineSetting.HasValue Then Return res
			If Not cCtrlrImg.GroupKeyLineSetting.HasValue Then Return res
			grpKey = cCtrlrImg.GroupKeyLineSetting.Value
		End If

		For Each tg In _instance._thumbnailGroups
			If tg.Key = grpKey Then

				If tg.TubingSystemKeys Is Nothing Then Exit For

				For Each sk In tg.TubingSystemKeys
					res.Add(sk)
				Next
				Exit For
			End If
		Next

		Return res
	End Function

	''' <summary>
	''' Returns the controllers registered under the controller's line-2 group key. The result is
	''' empty when cCtrlrImg is Nothing, when GroupKeyLineSetting has no value, or when the caches
	''' are missing.
	''' </summary>
	Public Shared Function GetLines2BelongCCtrlr(cCtrlrImg As CentralControllerImage) As List(Of CentralControllerImage)
		Dim res As List(Of CentralControllerImage) = New List(Of CentralControllerImage)

		If cCtrlrImg Is Nothing Then Return res
		If _instance Is Nothing Then Return res
		If _instance._thumbnailGroups Is Nothing Then Return res
		If _instance._controllerImages Is Nothing Then Return res

		Dim grpKey As Integer
		If Not cCtrlrImg.GroupKeyLineSetting.HasValue Then Return res
		If Not cCtrlrImg.GroupKeyLineSetting.HasValue Then Return res
		grpKey = cCtrlrImg.GroupKeyLineSetting.Value

		res.AddRange(_instance._controllerImages.GetControllers(grpKey))

		Return res
	End Function

	''' <summary>
	''' Returns the controllers registered under the controller's own GroupKey, using the same
	''' collection lookup as the line-2 variant.
	''' </summary>
	Public Shared Function GetLines1BelongCCtrlr(cCtrlrImg As CentralControllerImage) As List(Of CentralControllerImage)
		Dim res As List(Of CentralControllerImage) = New List(Of CentralControllerImage)

		If cCtrlrImg Is Nothing Then Return res
		If _instance Is Nothing Then Return res
		If _instance._thumbnailGroups Is Nothing Then Return res
		If _instance._controllerImages Is Nothing Then Return res

		Dim grpKey As Integer = cCtrlrImg.GroupKey

		res.AddRange(_instance._controllerImages.GetControllers(grpKey))

		Return res
	End Function


#End Region
End Class
