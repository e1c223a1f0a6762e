' Adds a warning to each tubing system that has equipment but no reachable controller, checked per
' system kind. Ventilators, ERV kits and indoor units count as connected if a controller is
' registered for them, they hold a remote controller, or their group's header unit does. Each
' check first deletes the system's old warning with the same message, so rerunning it never stacks
' duplicates.
Imports Belnedex.DrawingObjects
Imports System.Data.SqlClient
Imports System.Text
Imports Belnedex.CadDrawing
Imports Belnedex.ExBook.EC
Imports VALVIRIO.SystemDrawing.Forms
Imports C1.Win.C1FlexGrid
Imports C1.Win.C1Command
Imports Belnedex.Win.Drawing
Imports System.Runtime.InteropServices

Partial Public Class TubingSystemErrorCheck

	''' <summary>
	''' セントラルコントローラが未接続の場合のエラーを検出する
	''' </summary>
	Private Sub ErrorCheck_NoController()
		' The same localized text is used both to find the stale warnings to remove and as the
		' description of new ones.
		_descStr = _langUty.GetString("D0063M0021")
		' Only the first system with a given name is handled; later systems sharing that name are
		' skipped entirely, including the removal of their old warnings.
		Dim dicChecked As New List(Of String)
		For Each ts As TubingSystem In _tubingSystem.OwnerCollection
			If dicChecked.Contains(ts.SystemName) = False Then
				dicChecked.Add(ts.SystemName)
				'設定のエラーのごとを削除する
				For i As Integer = ts.ErrorLists.Count - 1 To 0 Step -1
					If ts.ErrorLists.ItemAt(i).ErrorMessage = _descStr Then ts.ErrorLists.RemoveAt(i)
				Next
				'中央操作パネルの配下は不要
				Select Case ts.SystemName
					' These systems get no check, but their stale warnings have already been
					' removed above.
					Case "3D View", "Central Controls"
					'続行
					Case "Ventilators"
						'換気設備
						If ts.Ventilators.Count = 0 Then Continue For
						Dim isConnected As Boolean = False
						For Each vn As Ventilator In ts.Ventilators
							' Each ventilator overwrites the flag, and any Exit For below leaves
							' the ventilator loop. One connected ventilator is enough for the
							' whole system.
							isConnected = CentralControl.ExistsController(vn.Key, True, False, Nothing)
							If isConnected = True Then Exit For
							If vn.RemoteControllers.Count > 0 Then
								isConnected = True
								Exit For
							Else
								If vn.GroupName <> "" Then
									' The group's header unit decides connectivity. If it is
									' neither an indoor unit nor a ventilator, nothing is found
									' for this ventilator and the next one is tried.
									Dim obj As Object = ts.Document.IndoorUnitGroups.GetHeaderUnit(vn.GroupName, -1)
									Dim tp = GetObjectType(obj)
									Select Case tp
										Case ObjectTypeKeys.室内機
											With CType(obj, IndoorUnit)
												If .RemoteControllers.Count = 0 Then
													If .TubingSystem IsNot Nothing Then
														' An indoor header with no remote controllers still
														' counts if a controller is registered on its own
														' tubing system key.
														If CentralControl.ExistsController(.TubingSystem.Key, False, False, Nothing) = True Then
															isConnected = True
															Exit For
														End If
													End If
												Else
													isConnected = True
													Exit For
												End If
											End With
										Case ObjectTypeKeys.全熱交換ユニット
											With CType(obj, Ventilator)
												If .RemoteControllers.Count = 0 Then
													If CentralControl.ExistsController(.Key, True, False, Nothing) = True Then
														isConnected = True
														Exit For
													End If
												Else
													isConnected = True
													Exit For
												End If
											End With
									End Select
								End If
							End If
						Next
						' The sub-message gives the advice text shown alongside the warning
						' description.
						If isConnected = False Then
							_advStr = _langUty.GetString("D0063M0022")
							ts.ErrorLists.Add(ErrorListTypeKeys.SystemError, _descStr, ErrorLevelKeys.Warning, Nothing).SubMessage = _advStr
						End If
					Case "ERV"
						'ERV
						If ts.ERVKits.Count = 0 Then Continue For
						Dim isConnected As Boolean = False
						For Each vnk As ERVKit In ts.ERVKits
							' Same pattern as the ventilator case, but the ExistsController flags
							' are passed as False, True instead of True, False.
							isConnected = CentralControl.ExistsController(vnk.Key, False, True, Nothing)
							If isConnected = True Then Exit For
							If vnk.RemoteControllers.Count > 0 Then
								isConnected = True
								Exit For
							Else
								If vnk.GroupName <> "" Then
									Dim obj As Object = ts.Document.IndoorUnitGroups.GetHeaderUnit(vnk.GroupName, -1)
									Dim tp = GetObjectType(obj)
									Select Case tp
										Case ObjectTypeKeys.室内機
											With CType(obj, IndoorUnit)
												If .RemoteControllers.Count = 0 Then
													If .TubingSystem IsNot Nothing Then
														If CentralControl.ExistsController(.TubingSystem.Key, False, False, Nothing) = True Then
															isConnected = True
															Exit For
														End If
													End If
												Else
													isConnected = True
													Exit For
												End If
											End With
										Case ObjectTypeKeys.ERVKit
											With CType(obj, ERVKit)
												If .RemoteControllers.Count = 0 Then
													' An ERV-kit header is checked with the same flags
													' as the kit itself.
													If CentralControl.ExistsController(.Key, False, True, Nothing) = True Then
														isConnected = True
														Exit For
													End If
												Else
													isConnected = True
													Exit For
												End If
											End With
									End Select
								End If
							End If
						Next
						If isConnected = False Then
							_descStr = _langUty.GetString("D0063M0021")
							_advStr = _langUty.GetString("D0063M0022")
							ts.ErrorLists.Add(ErrorListTypeKeys.SystemError, _descStr, ErrorLevelKeys.Warning, Nothing).SubMessage = _advStr
						End If
					Case Else
						'空調設備
						If ts.IndoorUnits.Count > 0 Then
							' A controller registered on the system key covers every indoor unit,
							' so the per-unit search runs only when this returns False.
							Dim isExistsController As Boolean = CentralControl.ExistsController(ts.Key, False, False, Nothing)
							If isExistsController = False Then
								'配下に室内ユニットがあり、自身にも自系統の操作スイッチシンボルが接続されていない場合
								For Each indoor In ts.IndoorUnits
									' For a FlexAir stand, each internal FlexAir unit is examined,
									' and Exit For inside this block leaves only the FlexAir unit
									' loop.
									If CType(indoor, IndoorUnit).IsFlexAirStand Then
										For Each flexAir In CType(indoor, IndoorUnit).FlexAirUnits.Values
											If flexAir.Remocon1st IsNot Nothing Then
												isExistsController = True
												Exit For
											End If
											If String.IsNullOrEmpty(flexAir.GroupName) = False Then
												Dim obj As Object = ts.Document.IndoorUnitGroups.GetHeaderUnit(flexAir.GroupName, -1)
												Dim tp = GetObjectType(obj)
												Select Case tp
													Case ObjectTypeKeys.室内機
														With CType(obj, IndoorUnit)
															If .RemoteControllers.Count = 0 Then
																If .TubingSystem IsNot Nothing Then
																	isExistsController = VALVIRIO.SystemDrawing.Model.CentralControl.ExistsController(.TubingSystem.Key, False, False, Nothing)
																	If isExistsController = True Then Exit For
																End If
															Else
																isExistsController = True
																Exit For
															End If
														End With
													Case ObjectTypeKeys.FLEXAIR内部室内機 'リモコンを保持している場合
														' When the header is an internal FlexAir unit, only
														' its first remote controller is considered.
														With CType(obj, IndoorUnit.FlexAirUnit)
															If .Remocon1st IsNot Nothing Then
																isExistsController = True
																Exit For
															End If
														End With
												End Select
											End If
										Next

										' This carries a match found among the FlexAir units up to
										' the indoor unit loop.
										If isExistsController Then
											Exit For
										End If
									Else
										' For ordinary indoor units, Exit For leaves the indoor
										' unit loop directly.
										If indoor.RemoteControllers.Count > 0 Then
											isExistsController = True
											Exit For
										Else
											If indoor.GroupName <> "" Then
												Dim obj As Object = ts.Document.IndoorUnitGroups.GetHeaderUnit(indoor.GroupName, -1)
												Dim tp = GetObjectType(obj)
												Select Case tp
													Case ObjectTypeKeys.室内機
														With CType(obj, IndoorUnit)
															If .RemoteControllers.Count = 0 Then
																If .TubingSystem IsNot Nothing Then
																	isExistsController = VALVIRIO.SystemDrawing.Model.CentralControl.ExistsController(.TubingSystem.Key, False, False, Nothing)
																	If isExistsController = True Then Exit For
																End If
															Else
																isExistsController = True
																Exit For
															End If
														End With
													Case ObjectTypeKeys.FLEXAIR内部室内機 'リモコンを保持している場合
														With CType(obj, IndoorUnit.FlexAirUnit)
															If .Remocon1st IsNot Nothing Then
																isExistsController = True
																Exit For
															End If
														End With
												End Select
											End If
										End If
									End If

								Next

								' The warning is added only if no indoor unit, FlexAir unit or
								' group header produced a controller.
								If isExistsController = False Then
									_descStr = _langUty.GetString("D0063M0021")
									_advStr = _langUty.GetString("D0063M0022")
									ts.ErrorLists.Add(ErrorListTypeKeys.SystemError, _descStr, ErrorLevelKeys.Warning, Nothing).SubMessage = _advStr
								End If
							End If
						End If
				End Select
			End If
		Next
	End Sub

End Class
