''' <summary>
''' Duplicates either an indoor unit into a caller-owned list or a tubing system inside its owning
''' collection, as many times as the count entered. The constructor used decides the mode: the
''' indoor-unit one fills _iu, _iuList and Document, and the tubing-system one fills only _ts. When
''' OK is pressed, the indoor-unit mode is tried first, then the tubing-system mode. Copies are
''' written straight into the shared list or collection, so the caller sees them once the dialog
''' closes.
''' </summary>
Public Class DeviceCopyDialog

#Region "変数定義"

    ''' <summary>
    ''' The caller's list, kept by reference; copies are appended to it in place.
    ''' </summary>
    Private _iuList As List(Of IndoorUnit)
    Private _iu As IndoorUnit = Nothing
    Private _ts As TubingSystem = Nothing
    ''' <summary>
    ''' Set only by the indoor-unit constructor; while Nothing, automatic naming is skipped.
    ''' </summary>
    Private Document As Document = Nothing

#End Region

#Region "コンストラクタ"

    ''' <summary>
    ''' コンストラクタ(Indoor Unit)
    ''' </summary>
    ''' <param name="iu">indoor unitオブジェクト</param>
    ''' <param name="iuList">indoor unit list</param>
    Public Sub New(ByVal iu As IndoorUnit, ByRef iuList As List(Of IndoorUnit), document As Document)

        Me.Document = document
        ' この呼び出しは、Windows フォーム デザイナで必要です。
        InitializeComponent()

        MyBase.initializeWindow(Me)

        Dim s As String = getString("D0042F0000")
        Me.Text = s

        AddHandler _copyCountNumUD.Leave, AddressOf NumericUD_Leave

        _iu = iu
        ' Keep the caller's list instance itself, because OK adds new units to it.
        _iuList = iuList

        Me.StartPosition = FormStartPosition.CenterParent

    End Sub

    ''' <summary>
    ''' コンストラクタ(Hot Water)
    ''' </summary>
    Public Sub New(ts As TubingSystem)

        ' この呼び出しは、Windows フォーム デザイナで必要です。
        InitializeComponent()

        MyBase.initializeWindow(Me)

        Dim s As String = getString("D0042F0000")
        Me.Text = s

        AddHandler _copyCountNumUD.Leave, AddressOf NumericUD_Leave

        _ts = ts

        Me.StartPosition = FormStartPosition.CenterParent
    End Sub


#End Region

#Region "非公開メソッド"

    ''' <summary>
    ''' 引数の順番と同じオブジェクトを返します
    ''' </summary>
    ''' <param name="order">indoor unitオブジェクトの順番号</param>
    ''' <returns>indoor unitオブジェクト</returns>
    Private Function GetIu(ByVal order As Integer) As IndoorUnit

        Dim iu As IndoorUnit = Nothing

        For Each item As IndoorUnit In _iuList
            If item.Order = order Then
                iu = item
                Exit For
            End If
        Next

        Return iu

    End Function

    ''' <summary>
    ''' 最大順番号を返します
    ''' </summary>
    ''' <returns>最大順番号</returns>
    Private Function GetMaxOrder() As Integer
        ' Starting at 0 means an empty list yields 0 and negative orders are ignored; for orders
        ' 1, 3 and 2 the result is 3.
        Dim order As Integer = 0
        For Each iu As IndoorUnit In _iuList
            order = Math.Max(order, iu.Order)
        Next
        Return order
    End Function

#End Region

#Region "イベントハンドラ"

    Private Sub _okButton_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles _okButton.Click

        ' A count of 0 copies nothing, but the dialog still closes with OK.
        Dim additionCount As Integer = CInt(_copyCountNumUD.Value)

        If additionCount > 0 Then

            If _iu IsNot Nothing AndAlso _iuList IsNot Nothing Then

                For j As Integer = 1 To additionCount

                    ' Default name, for example "Fan(copy 2)" on the second pass; it is replaced
                    ' below when auto-numbering is on.
                    Dim str As String = _iu.UnitName & "(copy " & j.ToString & ")"

                    ' Recomputed on each pass because the previous copy is already in the list, so
                    ' orders rise by one: 4, 5, 6.
                    Dim order As Integer = GetMaxOrder() + 1

                    Dim newIu As IndoorUnit = New IndoorUnit(Nothing, 0)
                    newIu.Import(_iu, False, False)

                    ' ★加入部分で必要な情報を追加するための処理を追加：ここから
                    ' 分割系統用に追加（20230117）
                    Dim ct As Tube = _iu.GetConnectTube()
                    ' Design pipe data is taken from the source's connecting tube only if one
                    ' exists; otherwise the values from Import stay as they are.
                    If ct IsNot Nothing Then
                        newIu.ForDesignPipeLength = ct.Length
                        newIu.ForDesignEquivalentLength = ct.EquivalentLength
                        newIu.ForDesignEquivalentRatio = ct.EquivalentCoef
                        newIu.ForDesignBendCount = ct.BendCountNormal
                        newIu.ForDesignLongBendCount = ct.BendCountLong
                    End If
                    ' ★加入部分で必要な情報を追加するための処理を追加：ここまで
                    newIu.GroupControl = GlobalModule.GroupControlStats.Individual
                    newIu.GroupName = ""
                    newIu.Room = Nothing ' コピーした子機はroomプロパティ不要
                    newIu.UnitName = str
                    ' Auto-numbering overrides the copy name, using the source name and the
                    ' current list.
                    If Document IsNot Nothing AndAlso Document.AppConfig.AutoNumberIU Then
                        newIu.UnitName = newIu.AutoNaming(False, _iu.UnitName, Document.AppConfig, _iuList)
                    End If
                    newIu.Order = order
                    _iuList.Add(newIu)

                Next

            ElseIf _ts IsNot Nothing Then

                ' 加算演算してオーバチェック
                If (_ts.OwnerCollection.WithoutFixedCount() + additionCount) > 30 Then
                    MessageBox.Show(getString("D0001M0130").Replace("30", 30.ToString), _
                                    Application.ProductName, MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                    Return
                End If

                For i As Integer = 1 To additionCount

                    ' Insert with an empty name; the name is set from the copied text further
                    ' down.
                    Dim newTs As TubingSystem = _ts.OwnerCollection.Insert(_ts.OwnerCollection.GetNextIndex, "")
                    newTs.Import(_ts, False, False, False)

                    ' 室外機系の複数のアイテムもコピーする。
                    For Each ou As OutdoorUnit In _ts.OutdoorUnits
                        newTs.OutdoorUnits.Add(ou.Key).Import(ou, False)
                    Next
                    For Each pipe As Tube In _ts.OuConnectTubes
                        newTs.OuConnectTubes.Add(pipe.Key).Import(pipe, False)
                    Next
                    For Each branch As Branch In _ts.OuConnectBranches
                        newTs.OuConnectBranches.Add(branch.Key).Import(branch, False)
                    Next

                    ' Turn the imported source name into a copy name that the owning collection
                    ' derives.
                    newTs.Text = newTs.OwnerCollection.GetSystemCopyName(newTs.Text)
                    Dim drawingNumber As String = _ts.OutdoorUnits.First.DrawingNumber & "(copy " & i.ToString & ")"
                    newTs.OutdoorUnits.Typical.DrawingNumber = drawingNumber

                    ' 見積モードへ変更
                    newTs.OperationMode = GlobalModule.OperationModeKeys.Quotation

                Next

            End If

        End If

        Me.DialogResult = Windows.Forms.DialogResult.OK
        Me.Close()

    End Sub

    ''' <summary>
    ''' Leaves the list and the collection unchanged.
    ''' </summary>
    Private Sub _cancelButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles _cancelButton.Click

        Me.Close()

    End Sub

#End Region

End Class
