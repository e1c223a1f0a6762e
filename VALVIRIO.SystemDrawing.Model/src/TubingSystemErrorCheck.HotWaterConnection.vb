' Runs a hot-water-module connection check on central controllers and records an error on each
' controller whose connected indoor units do not fit the allowed combination. For every thumbnail
' group, the method gathers the controllers that belong to the group's numeric system keys and
' collects the indoor units wired to each one. It then counts the front and rear units per tubing
' system and derives two region-dependent flags from the controller's category and master key. The
' count and both flags go to checkHotWaterConnnected_sub, and a True result reports the error and
' marks the controller.
Imports Belnedex.CadDrawing
Imports Belnedex.Win.Drawing
Imports Belnedex.DrawingObjects
Imports VALVIRIO.WSF.Office
Imports VALVIRIO.WSF.Office.TcOffice

Partial Public Class TubingSystemErrorCheck

	''' <summary>
	''' Nothing is returned; results show up only as error-list messages and IsError flags set on
	''' CentralControllerImage objects.
	''' </summary>
	Private Sub checkHotWaterConnnected(ByVal thumbnailImageGroups As ThumbnailImageGroups, ByVal centralControllerImages As CentralControllerImages)

		' When the build region is not a hot-water-module target region, the check is skipped
		' entirely.
		If IsHWMTargetRegion() = False Then Return

		' The controller tubing system is found by its text; without it there is no
		' CentralControl, so nothing is checked.
		Dim MyTubingSystem As TubingSystem = _tubingSystem.Document.TubingSystems.ItemOfText("Central Controls")
		If MyTubingSystem Is Nothing Then Return
		' MyCentralControl supplies both the thumbnail group key for each system and the line
		' objects connected to each controller.
		Dim MyCentralControl As CentralControl = CentralControl.GetInstance(MyTubingSystem)


		' The lists below are rebuilt for each thumbnail group. targetAreaImageList is shared by
		' all controllers in the group, so each later controller also sees indoor units collected
		' for earlier ones.
		For Each thumbnailImageGroup In thumbnailImageGroups

			Dim targetCategoryArray As Integer() = Nothing
			Dim strictTargetCategoryArray As Integer() = Nothing

			Dim controllerImages As New List(Of CentralControllerImage)

			Dim targetAreaImageList As New List(Of KeyValuePair(Of CentralControllerImage, Object))

			'サーモ同数字　で当該セントラルコントローラーイメージを抽出する
			Dim groupData = From thumbnailImage In thumbnailImageGroup.Items
							Where ((IsNumeric(thumbnailImage.SystemKey)))
							Group By thumbnailImage.SystemKey Into Group
							Select SystemKey


			' Each key reaching here passed IsNumeric, so CInt converts it to the index used in
			' the owner tubing-system collection.
			For Each groupSystemKey In groupData
				Dim TubingSystem As TubingSystem = thumbnailImageGroups.TubingSystem.OwnerCollection.Item(CInt(groupSystemKey))
				Dim thumbnailImageGroupKey As Integer = MyCentralControl.GetThumbnailGroupKey(TubingSystem.Key)
				' These three category codes are the ones the per-controller Select Case further
				' down handles.
				Dim controllerTypes As Integer() = {35001, 35002, 35003}

				' Controllers are ordered by pin Y, largest first. Because de-duplication keeps
				' the first occurrence, this order decides which controllers are checked, and
				' reported, first.
				Dim targetControllerImages = (From controllerImage As CentralControllerImage In centralControllerImages.GetControllers(thumbnailImageGroupKey)
											  Where controllerTypes.Contains(controllerImage.Master.Category)
											  Order By controllerImage.ImageShape.Pin.Y Descending)

				If targetControllerImages IsNot Nothing Then

					For Each controllerImage In targetControllerImages
						' Several system keys can resolve to the same thumbnail group key, so the
						' same controller can come back more than once and is added only once.
						If controllerImages.Contains(controllerImage) = False Then
							controllerImages.Add(controllerImage)
						End If
					Next
				End If

			Next

			If controllerImages IsNot Nothing Then

				Dim targetHWM As Boolean = False
				Dim targetBackHWM As Boolean = False

				Dim targetHasBackHWM As Integer = 0

				' The region fixes the category arrays and the code that clears targetHWM. India
				' has no strict array, so targetBackHWM stays False there. Regions not listed
				' leave both arrays Nothing and targetHasBackHWM at 0.
				Select Case GetBuildRegionKey()
					Case GlobalModule.FirstRegionKeys.Europe
						targetCategoryArray = {116, 117, 118, 119}
						strictTargetCategoryArray = {116, 117, 118, 119}
						targetHasBackHWM = 10
					Case GlobalModule.FirstRegionKeys.Africa
						targetCategoryArray = {116, 118}
						strictTargetCategoryArray = {116, 118}
						targetHasBackHWM = 13
					Case GlobalModule.FirstRegionKeys.India
						targetCategoryArray = {116, 117}
						targetHasBackHWM = 9
					Case GlobalModule.FirstRegionKeys.Global
						targetCategoryArray = {116, 117}
						strictTargetCategoryArray = {116, 117}
						targetHasBackHWM = 9
					Case Else
				End Select

				If targetCategoryArray IsNot Nothing Then
					' targetHWM is True when any collected controller's Master.Category is in the
					' region's array. Later steps can clear it, and once cleared it stays False
					' for the rest of this thumbnail group.
					targetHWM = controllerImages.Where(Function(img) targetCategoryArray.Contains(img.Master.Category)).Any
				End If

				If strictTargetCategoryArray IsNot Nothing Then
					targetBackHWM = controllerImages.Where(Function(img) strictTargetCategoryArray.Contains(img.Master.Category)).Any
				End If

				For Each centralControllerImage In controllerImages

					' A Nothing list means the controller has no connected lines, and it is
					' skipped without a check.
					Dim tccLineObjectList As List(Of KeyValuePair(Of Integer, Object)) = MyCentralControl.GetTCCLineObjectList(centralControllerImage)

					If tccLineObjectList IsNot Nothing Then

						For Each tccLineObject In tccLineObjectList
							Dim lineObject As Object = tccLineObject.Value
							' Each (controller, line object) pair is stored once, and only indoor
							' units are kept. Outdoor units, ventilators and ERV kits match a case
							' but are deliberately not added.
							If targetAreaImageList.Where(Function(targetAreaImage) targetAreaImage.Key Is centralControllerImage AndAlso targetAreaImage.Value Is lineObject).Count <= 0 Then
								Select Case True
									Case TypeOf lineObject Is IndoorUnit
										targetAreaImageList.Add(New KeyValuePair(Of CentralControllerImage, Object)(centralControllerImage, lineObject))
									Case TypeOf lineObject Is OutdoorUnit
									Case TypeOf lineObject Is Ventilator
									Case TypeOf lineObject Is ERVKit
								End Select
							End If
						Next

						' This deferred query runs over the whole group list, including pairs from
						' earlier controllers, and it is re-evaluated every time it is enumerated
						' below.
						Dim indoorUnitViewsOnHeader = From targetAreaImage In targetAreaImageList
													  Where (TypeOf targetAreaImage.Value Is IndoorUnit)
													  Select CType(targetAreaImage.Value, IndoorUnit)

						' Grouping by TubingSystem yields each distinct system among the collected
						' indoor units exactly once.
						Dim tubingSystemCollection = From indoorUnit In indoorUnitViewsOnHeader
													 Select indoorUnit.TubingSystem
													 Group By TubingSystem Into Group
													 Select TubingSystem


						For Each TubingSystem In tubingSystemCollection

							' Hot-water-type systems contribute no units. In back-board systems
							' only Mix-blend units count. For example, a back-board system with
							' two Mix units and one Normal unit yields two.
							Dim targetIndoorUnitViews = From indoorUnit In indoorUnitViewsOnHeader
														Where (indoorUnit.TubingSystem Is TubingSystem AndAlso ((TubingSystem.IsBackBoardType = False OrElse indoorUnit.IsBlendMode(AppConst.IndoorUnitBlend.Mix)) AndAlso TubingSystem.IsHotWaterType = False))

							Dim tempIU_count As Integer = CInt(0)
							' Units whose IsRearBlock is False are counted as front units, and the
							' rest as rear units.
							Dim frontIndoorUnitViews = targetIndoorUnitViews.Where(Function(iu) iu.IsRearBlock = False)
							Dim frontCount As Integer = frontIndoorUnitViews.Count
							If frontCount > 0 Then
								' A front unit whose category equals the region code clears
								' targetHWM. For example, in Europe a front unit of category 10
								' clears it. That change then applies to later controllers and
								' systems in this group, including the master-key-110 branch of
								' category 35002.
								If frontIndoorUnitViews.Where(Function(iu) iu.Master.Category = targetHasBackHWM).Any Then
									targetHWM = False
								End If
							End If
							' The front and rear counts feed GetHWMCombination. For example, 3
							' front units and 2 rear units give GetHWMCombination(3, 2, 0).
							Dim HWMCount = TubingSystem.GetHWMCombination(frontCount, targetIndoorUnitViews.Where(Function(iu) iu.IsRearBlock = True).Count, tempIU_count)
							' errorReset starts as True and is replaced only inside the three
							' category branches. Any other category therefore leads to an error
							' report.
							Dim errorReset As Boolean = True
							Dim controllerMasterKey As Integer = centralControllerImage.MasterKey

							' Each branch derives a back flag and a front flag from the region and
							' master key, then passes them with HWMCount to
							' checkHotWaterConnnected_sub.
							Select Case centralControllerImage.Master.Category
								Case 35001
									'35001:マイティルーム・コントローラー
									Dim firstFloorBackHWM As Boolean = False
									Dim firstFloorHWM As Boolean = False

									' In Europe, Global, India and Africa, master keys 1 to 3 set
									' the back flag. China decides by blend mode, and any other
									' region leaves it False.
									Select Case GetBuildRegionKey()
										Case GlobalModule.FirstRegionKeys.Europe
											Select Case controllerMasterKey
												Case 1
													firstFloorBackHWM = True
												Case 2
													firstFloorBackHWM = True
												Case 3
													firstFloorBackHWM = True
												Case Else
													firstFloorBackHWM = False
											End Select
										Case GlobalModule.FirstRegionKeys.Global
											Select Case controllerMasterKey
												Case 1
													firstFloorBackHWM = True
												Case 2
													firstFloorBackHWM = True
												Case 3
													firstFloorBackHWM = True
												Case Else
													firstFloorBackHWM = False
											End Select
										Case GlobalModule.FirstRegionKeys.India
											Select Case controllerMasterKey
												Case 1
													firstFloorBackHWM = True
												Case 2
													firstFloorBackHWM = True
												Case 3
													firstFloorBackHWM = True
												Case Else
													firstFloorBackHWM = False
											End Select
										Case GlobalModule.FirstRegionKeys.Africa
											Select Case controllerMasterKey
												Case 1
													firstFloorBackHWM = True
												Case 2
													firstFloorBackHWM = True
												Case 3
													firstFloorBackHWM = True
												Case Else
													firstFloorBackHWM = False
											End Select
										Case GlobalModule.FirstRegionKeys.China
											' This reads all indoor units of the system, not just
											' the filtered ones. Any Mix unit allows only master
											' keys 1 and 2. Normal units without Mix set the flag
											' for every key. Neither kind, or no IndoorUnits at
											' all, leaves it False.
											Dim IDUMixesOn1processUI As Boolean = False
											If TubingSystem.IndoorUnits IsNot Nothing Then
												Dim IDUisMixBlend As Boolean = (TubingSystem.IndoorUnits.Where(Function(iu) iu.IsBlendMode(AppConst.IndoorUnitBlend.Mix)).Count > 0)
												Dim IDUIsSingle As Boolean = (TubingSystem.IndoorUnits.Where(Function(iu) iu.IsBlendMode(AppConst.IndoorUnitBlend.Normal)).Count > 0)
												IDUMixesOn1processUI = (Not IDUisMixBlend) AndAlso IDUIsSingle

												If IDUisMixBlend = True Then
													Select Case controllerMasterKey
														Case 1
															firstFloorBackHWM = True
														Case 2
															firstFloorBackHWM = True
														Case Else
															firstFloorBackHWM = False
													End Select
												ElseIf IDUMixesOn1processUI Then
													firstFloorBackHWM = True
												End If
											End If
									End Select


									' Only Europe, Global and Africa set the front flag, for keys
									' 1 to 3. For example, India with key 2 passes True for back
									' and False for front.
									Select Case GetBuildRegionKey()
										Case GlobalModule.FirstRegionKeys.Europe
											Select Case controllerMasterKey
												Case 1
													firstFloorHWM = True
												Case 2
													firstFloorHWM = True
												Case 3
													firstFloorHWM = True
												Case Else
													firstFloorHWM = False
											End Select
										Case GlobalModule.FirstRegionKeys.Global
											Select Case controllerMasterKey
												Case 1
													firstFloorHWM = True
												Case 2
													firstFloorHWM = True
												Case 3
													firstFloorHWM = True
												Case Else
													firstFloorHWM = False
											End Select
										Case GlobalModule.FirstRegionKeys.Africa
											Select Case controllerMasterKey
												Case 1
													firstFloorHWM = True
												Case 2
													firstFloorHWM = True
												Case 3
													firstFloorHWM = True
												Case Else
													firstFloorHWM = False
											End Select
									End Select

									' A True result from checkHotWaterConnnected_sub is treated as
									' an error for this controller and system.
									errorReset = checkHotWaterConnnected_sub(HWMCount, firstFloorBackHWM, firstFloorHWM)
								Case 35002
									Dim targetBackHWM_Hv4 As Boolean = False
									Dim targetHWM_Hv4 As Boolean = False

									' Master key 110 copies the group-level targetHWM into the
									' back flag. Other keys are checked against each region's
									' list, for example 115, 116 and 118 in Africa. Unlisted
									' regions leave the flag False.
									Select Case GetBuildRegionKey()
										Case GlobalModule.FirstRegionKeys.Europe
											Select Case controllerMasterKey
												Case Is <> 110  'マイボイス・コントローラー-新
													Select Case controllerMasterKey
														Case 115, 116, 117, 118, 119
															targetBackHWM_Hv4 = True
													End Select
												Case Else
													targetBackHWM_Hv4 = targetHWM
											End Select
										Case GlobalModule.FirstRegionKeys.Africa
											Select Case controllerMasterKey
												Case Is <> 110  'マイボイス・コントローラー-新
													Select Case controllerMasterKey
														Case 115, 116, 118
															targetBackHWM_Hv4 = True
													End Select
												Case Else
													targetBackHWM_Hv4 = targetHWM
											End Select
										Case GlobalModule.FirstRegionKeys.India
											Select Case controllerMasterKey
												Case Is <> 110
													Select Case controllerMasterKey
														Case 115, 116, 117
															targetBackHWM_Hv4 = True
													End Select
												Case Else
													targetBackHWM_Hv4 = targetHWM
											End Select
										Case GlobalModule.FirstRegionKeys.Global
											Select Case controllerMasterKey
												Case Is <> 110  'マイボイス・コントローラー-新
													Select Case controllerMasterKey
														Case 114, 115, 116, 117
															targetBackHWM_Hv4 = True
													End Select
												Case Else
													targetBackHWM_Hv4 = targetHWM
											End Select
									End Select

									' For the front flag, key 110 copies targetBackHWM. India is
									' not listed here, so its front flag stays False even when the
									' back flag is True.
									Select Case GetBuildRegionKey()
										Case GlobalModule.FirstRegionKeys.Europe
											Select Case controllerMasterKey
												Case Is <> 110  'マイボイス・コントローラー-新
													Select Case controllerMasterKey
														Case 116, 117, 118, 119
															targetHWM_Hv4 = True
													End Select
												Case Else
													targetHWM_Hv4 = targetBackHWM
											End Select
										Case GlobalModule.FirstRegionKeys.Africa
											Select Case controllerMasterKey
												Case Is <> 110  'マイボイス・コントローラー-新
													Select Case controllerMasterKey
														Case 116, 118
															targetHWM_Hv4 = True
													End Select
												Case Else
													targetHWM_Hv4 = targetBackHWM
											End Select
										Case GlobalModule.FirstRegionKeys.Global
											Select Case controllerMasterKey
												Case Is <> 110  'マイボイス・コントローラー-新
													Select Case controllerMasterKey
														Case 116, 117
															targetHWM_Hv4 = True
													End Select
												Case Else
													targetHWM_Hv4 = targetBackHWM
											End Select
									End Select

									' The flags derived for category 35002 are checked the same
									' way as those for 35001.
									errorReset = checkHotWaterConnnected_sub(HWMCount, targetBackHWM_Hv4, targetHWM_Hv4)
								Case 35003

									Dim targetBackHWM_Hv5_6 As Boolean = False
									Dim targetHWM_Hv5_6 As Boolean = False

									' In Europe, Global, India and Africa, only master keys 1002
									' and 1003 set the back flag.
									Select Case GetBuildRegionKey()
										Case GlobalModule.FirstRegionKeys.Europe, GlobalModule.FirstRegionKeys.Global, GlobalModule.FirstRegionKeys.India, GlobalModule.FirstRegionKeys.Africa
											Select Case centralControllerImage.MasterKey
												Case 1002, 1003
													targetBackHWM_Hv5_6 = True
												Case Else
													'ターゲットは白（四角）,黒（四角）
													'ターゲットでないのは白（丸）,黒（丸）
													targetBackHWM_Hv5_6 = False
											End Select
										Case GlobalModule.FirstRegionKeys.China
											' China follows the blend rule without looking at the
											' master key: any Mix unit gives False, and Normal
											' units alone give True.
											Dim IDUMixesOn1processUI As Boolean = False
											If TubingSystem.IndoorUnits IsNot Nothing Then
												Dim IDUisMixBlend As Boolean = (TubingSystem.IndoorUnits.Where(Function(iu) iu.IsBlendMode(AppConst.IndoorUnitBlend.Mix)).Count > 0)
												Dim IDUIsSingle As Boolean = (TubingSystem.IndoorUnits.Where(Function(iu) iu.IsBlendMode(AppConst.IndoorUnitBlend.Normal)).Count > 0)
												IDUMixesOn1processUI = (Not IDUisMixBlend) AndAlso IDUIsSingle

												If IDUisMixBlend = True Then
													targetBackHWM_Hv5_6 = False
												ElseIf IDUMixesOn1processUI Then
													targetBackHWM_Hv5_6 = True
												End If

											End If
										Case Else
											targetBackHWM_Hv5_6 = False
									End Select

									' Global, Europe and Africa set the front flag for keys 1002
									' and 1003, and China uses the blend rule. MiddleEast,
									' NorthAmerica, India and any other region leave it False.
									Select Case GetBuildRegionKey()
										Case GlobalModule.FirstRegionKeys.MiddleEast, GlobalModule.FirstRegionKeys.NorthAmerica
											'ターゲットではない（マークなし）
										Case GlobalModule.FirstRegionKeys.Global, GlobalModule.FirstRegionKeys.Europe
											'ターゲットは白（四角）,黒（四角）
											'ターゲットでないのは白（丸）,黒（丸）
											Select Case centralControllerImage.MasterKey
												Case 1002, 1003
													targetHWM_Hv5_6 = True
												Case Else
													targetHWM_Hv5_6 = False
											End Select
										Case GlobalModule.FirstRegionKeys.China
											Dim IDUMixesOn1processUI As Boolean = False
											If TubingSystem.IndoorUnits IsNot Nothing Then
												Dim IDUisMixBlend As Boolean = (TubingSystem.IndoorUnits.Where(Function(iu) iu.IsBlendMode(AppConst.IndoorUnitBlend.Mix)).Count > 0)
												Dim IDUIsSingle As Boolean = (TubingSystem.IndoorUnits.Where(Function(iu) iu.IsBlendMode(AppConst.IndoorUnitBlend.Normal)).Count > 0)
												IDUMixesOn1processUI = (Not IDUisMixBlend) AndAlso IDUIsSingle

												If IDUisMixBlend = True Then
													targetHWM_Hv5_6 = False
												ElseIf IDUMixesOn1processUI Then
													targetHWM_Hv5_6 = True
												End If

											End If
										Case GlobalModule.FirstRegionKeys.Africa
											'ターゲットは白（四角）,黒（四角）
											'ターゲットでないのは白（丸）,黒（丸）
											Select Case centralControllerImage.MasterKey
												Case 1002, 1003
													targetHWM_Hv5_6 = True
												Case Else
													targetHWM_Hv5_6 = False
											End Select
									End Select

									errorReset = checkHotWaterConnnected_sub(HWMCount, targetBackHWM_Hv5_6, targetHWM_Hv5_6)
							End Select

							' The error is logged twice, once against the controller image and
							' once against its shape, and the controller is marked. Exit For
							' leaves only the tubing-system loop, so each controller is reported
							' at most once per call, and checking continues with the next
							' controller.
							If errorReset Then
								outputCentralControlErrorListMessage(CentralControlErrorListMessage.HotWaterModuleConnect, centralControllerImage, TubingSystem.Key)
								outputCentralControlErrorListMessage(CentralControlErrorListMessage.HotWaterModuleConnect, centralControllerImage.ImageShape, TubingSystem.Key)
								centralControllerImage.IsError = True
								Exit For
							End If

						Next

					End If

				Next
			End If
		Next

	End Sub

End Class
