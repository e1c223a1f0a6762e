' Redraws outdoor and indoor unit symbols when the unit dialogs raise their RefreshInfo events,
' and checks whether an indoor unit carries a TCC link accessory. Each handler picks an image view
' name from the unit's master data, falling back to a division when no master gives one. It then
' passes that name with the system's zoom to the shape refresh helpers. Afterwards both handlers
' refresh the control wiring decoration, run AfterEditProcedure(False) and draw the active page,
' in that order.
Option Strict Off
Option Explicit On

Imports Belnedex.DrawingObjects
Imports VALVIRIO.PSTNCommon
Imports VALVIRIO.SystemDrawing.Model
Imports VALVIRIO.SystemDrawing.Model.GlobalModule

Partial Public Class SPGDSSdoWrapper
    Inherits SdoWrapperBase

#Region " Member "

#End Region

#Region "TCCリンク"
    ''' <summary>
    ''' Gives False for a null unit or a null accessory list, otherwise True when at least one
    ''' accessory has IsTCCLink set.
    ''' </summary>
    Private Function IsExistTCCLink(iu As IndoorUnit) As Boolean
        Dim res As Boolean = False

        If IsNothing(iu) Then
            res = False
        ElseIf IsNothing(iu.Accessories) Then
            res = False
        Else
            res = iu.Accessories.Where(Function(x) x.IsTCCLink).Count > 0
        End If

        Return res
    End Function
#End Region

#Region "再編成"
    ''' <summary>
    '''  Refresh OutdoorUnit image and label
    ''' </summary>
    ''' <remarks></remarks>
    Public Sub OutdoorUnitRefreshInfo(lpPos As GlobalModule.LargePACSysPos) Handles _aOutdoorUnitDialog.RefreshInfo

        ' For large PAC systems the shape comes from the first unit of the group chosen by lpPos.
        ' Otherwise the first outdoor unit's shape is used and lpPos is ignored.
        If _activeSystem.isLargePAC Then
            If _activeSystem.LargePACUnits(lpPos).Units.First.Shape IsNot Nothing Then

                Dim ou As FixedOutdoorUnit = _activeSystem.GetSystemOuMaster()
                Dim viewname As String = ""
                If ou IsNot Nothing Then
                    ' ShowTopView decides which view name the master returns, so the symbol
                    ' follows the document's top-view setting.
                    viewname = ou.ImageViewName(_activeSystem.Document.Properties.ShowTopView)
                Else
                    ' When GetSystemOuMaster finds no master, the system division supplies the
                    ' view name instead.
                    viewname = _activeSystem.SystemDivision.ImageViewName(_activeSystem.Document.Properties.ShowTopView)
                End If
                RefreshImageShapeImageOutdoorUnit(_activeSystem.LargePACUnits(lpPos).Units.First.Shape, viewname, _activeSystem.OutdoorUnitZoom)
            End If
        ElseIf _activeSystem.OutdoorUnits.Any AndAlso _activeSystem.OutdoorUnits.First IsNot Nothing AndAlso _activeSystem.OutdoorUnits.First.Shape IsNot Nothing Then

            Dim ou As FixedOutdoorUnit = _activeSystem.GetSystemOuMaster()
            Dim viewname As String = ""
            If ou IsNot Nothing Then
                viewname = ou.ImageViewName(_activeSystem.Document.Properties.ShowTopView)
            Else
                viewname = _activeSystem.SystemDivision.ImageViewName(_activeSystem.Document.Properties.ShowTopView)
            End If
            RefreshImageShapeImageOutdoorUnit(_activeSystem.OutdoorUnits.First.Shape, viewname, _activeSystem.OutdoorUnitZoom)
        End If

        ' The symbol is updated before the decoration refresh, AfterEditProcedure and Draw run, so
        ' the repaint shows the new image.
        _activeSystem.Drawing.RefreshControlWiringDecoration()
        AfterEditProcedure(False)
        _sdoActivePage.Draw()
    End Sub

    ''' <summary>
    ''' Refresh IndoorUnit image and label
    ''' </summary>
    ''' <remarks></remarks>
    Public Sub IndoorUnitRefreshInfo() Handles _aIndoorUnitDialog.RefreshInfo
        If _activeSystem.OutdoorUnits.Any AndAlso _activeSystem.OutdoorUnits.First IsNot Nothing AndAlso _activeSystem.OutdoorUnits.First.Shape IsNot Nothing Then
            ' Unlike the outdoor handler, this starts from the typical outdoor master and replaces
            ' it with SetOutdoorUnit when that is set.
            Dim ou As FixedOutdoorUnit = _activeSystem.OutdoorUnits.Typical.Master
            If _activeSystem.SetOutdoorUnit IsNot Nothing Then ou = _activeSystem.SetOutdoorUnit
            Dim viewname As String = ""
            If ou IsNot Nothing Then
                viewname = ou.ImageViewName(_activeSystem.Document.Properties.ShowTopView)
            Else
                viewname = _activeSystem.SystemDivision.ImageViewName(_activeSystem.Document.Properties.ShowTopView)
            End If
            RefreshImageShapeImageOutdoorUnit(_activeSystem.OutdoorUnits.First.Shape, viewname, _activeSystem.OutdoorUnitZoom)
        End If

        ' The loop walks a list built by ToList, so changes SortByOrder makes to IndoorUnits do
        ' not disturb the enumeration.
        For Each IndoorUnit As IndoorUnit In _activeSystem.IndoorUnits.ToList

            Dim iduSymbol As SdoImageShape = Nothing
            If IndoorUnit.Shape IsNot Nothing Then
                iduSymbol = IndoorUnit.Shape
            Else
                ' A unit without its own shape is looked up in its tubing system's shape group. If
                ' nothing is found, its image is not refreshed.
                iduSymbol = IndoorUnit.TubingSystem.GetShapeForShapeGroup(IndoorUnit)
            End If

            If Not iduSymbol Is Nothing Then
                Dim viewname As String = ""
                If IndoorUnit.Master(False) IsNot Nothing Then
                    viewname = IndoorUnit.Master(False).ImageViewName(_activeSystem.Document.Properties.ShowTopView)
                End If
                ' An empty name, from a missing master or a master returning "", falls back to the
                ' master division. If that is missing too, the empty name is still passed on.
                If viewname.Length <= 0 AndAlso IndoorUnit.MasterDivision IsNot Nothing Then
                    viewname = IndoorUnit.MasterDivision.ImageViewName(_activeSystem.Document.Properties.ShowTopView)
                End If
                RefreshImageShapeImage(iduSymbol, viewname, _activeSystem.IndoorUnitZoom)
            End If

            ' Reordering happens only when exactly one shape is selected. With none or several
            ' selected, the order is left as is.
            If _sdoActivePage.Selection.Count = 1 Then
                _activeSystem.IndoorUnits.SortByOrder(IndoorUnit)
            End If

        Next

        _activeSystem.Drawing.RefreshControlWiringDecoration()
        ' Only this handler raises the result and error-list refresh flags, and it does so before
        ' AfterEditProcedure runs.
        _refreshResult = True
        _refreshErrorList = True
        AfterEditProcedure(False)
        _sdoActivePage.Draw()
    End Sub
#End Region

End Class
