' Text and input helpers for a Windows Forms UI. They check and clean file and sheet names,
' validate numeric text and increment the last run of digits in a string, and shorten text with
' "..." by character count or by Shift_JIS byte count. The design-condition check methods compare
' a NumericUpDown value against bounds taken from the caller or from FixedDatas.DefaultValues.
' When a value is out of range, they turn the control red on yellow and put an exclamation icon
' named control name + "Pic" in its parent. All of these methods share the module-level _toolTip,
' which they create on first use; FinalizeToolTip releases it. For shortening, SetEllipsis picks
' either character counting or the byte path, which runs through SetEllipsisJP, SubstringText and
' GetByteLength.
Imports System.IO
Imports System.Text
Imports System.Windows.Forms

''' <summary>
''' Text処理Module
''' </summary>
Public Module TextTools
    ''' <summary>省略記号</summary>
    Private Const EllipsisChr As String = "..."
#Region "ファイル名・拡張名文字チェック"
    ''' <summary>拡張名に使用できない文字(半角)</summary>
    Public InvalidExSheetChars As New List(Of String) From {":", "\", "?", "[", "]", "/", "*"}
    ''' <summary>ファイル名に使用できない文字</summary>
    Public InvalidFileChars As New List(Of String) From {":", "\", "?", "[", "]", "/", "*", "<", ">", """", "|", "."}

    ''' <summary>拡張名文字チェック</summary>
    Public Function CheckExSheetName(name As String) As Boolean
        ' The forbidden set is the half-width list plus the full-width form of each of its
        ' characters, made by StrConv. A name therefore fails on either width: "A／B" is rejected
        ' as well as "A/B".
        Dim checkNameHalf As New List(Of String)
        checkNameHalf.AddRange(InvalidExSheetChars)
        ' If StrConv throws, the error is swallowed and the check runs with the entries added so
        ' far, which always include the whole half-width list.
        Try
            For Each ch As String In InvalidExSheetChars
                checkNameHalf.Add(StrConv(ch, VbStrConv.Wide))
            Next
        Catch ex As Exception
        End Try
        ' Returns False on the first forbidden character found. An empty name passes, and Nothing
        ' throws at Contains.
        If checkNameHalf.Any(Function(c) name.Contains(c)) Then
            Return False
        End If
        Return True
    End Function

    ''' <summary>ファイル名チェック</summary>
    Public Function CheckFileName(name As String) As Boolean
        ' Only the half-width characters in InvalidFileChars are tested. Because "." is in that
        ' list, a name such as "a.txt" returns False, so callers pass the name without its
        ' extension.
        If InvalidFileChars.Any(Function(c) name.Contains(c)) Then
            Return False
        End If
        Return True
    End Function

    Public Function GetValidateFileName(text As String) As String
        ' Each reserved half-width character is replaced with a full-width look-alike instead of
        ' being dropped, so "a/b:c" becomes "a／b：c". Tabs become spaces and CR LF pairs are
        ' removed.
        text = text.Replace("\"c, "￥"c)
        text = text.Replace(ControlChars.Tab, " "c)
        text = text.Replace("/"c, "／"c)
        text = text.Replace(":"c, "："c)
        text = text.Replace("*"c, "＊"c)
        text = text.Replace("?"c, "？"c)
        text = text.Replace(""""c, "″"c)
        text = text.Replace("<"c, "＜"c)
        text = text.Replace(">"c, "＞"c)
        text = text.Replace("|"c, "｜"c)
        text = text.Replace(Environment.NewLine, "")

        ' This last pass strips anything Path.GetInvalidFileNameChars still reports, such as a
        ' lone CR or LF. The result then holds no character from that list, and empty input
        ' returns empty.
        For Each c As Char In Path.GetInvalidFileNameChars
            text = text.Replace(c.ToString, "")
        Next

        Return text
    End Function
#End Region
#Region "数値・文字チェック"
    ''' <summary>
    ''' 数値のみのテキストが入力されているか
    ''' </summary>
    ''' <param name="text">チェック対象の文字列</param>
    Public Function IsNumberText(text As String) As Boolean
        ' After trimming outer whitespace, only ASCII digits and '+', '-', '.', ',' are accepted,
        ' in any order or count, and at least one digit is required. "1,2-3" gives True, "+-" and
        ' "" give False, and "1 2" fails on its inner space. The text is never actually parsed as
        ' a number.
        Dim isOK As Boolean = True
        Dim hasNumber As Boolean = False
        For Each c As Char In text.Trim
            If "0123456789".IndexOf(c) >= 0 Then
                hasNumber = True
            Else
                Select Case c
                    Case "+"c, "-"c, "."c, ","c
                        'OK
                    Case Else
                        isOK = False
                        Exit For
                End Select
            End If
        Next
        If isOK AndAlso Not hasNumber Then
            isOK = False
        End If
        Return isOK
    End Function

#End Region

#Region "数値・文字加算"

    ''' <summary>
    ''' [※ASCII]数字+1した文字を返す
    ''' 例:2 => 3, 9 => 10
    ''' </summary>
    ''' <param name="text">チェック対象の文字列</param>
    Public Function NumberIncrement(text As String) As String
        Dim newText As String = ""
        Dim numFrom As Integer = -1
        Dim numTo As Integer = -1
        ' The scan runs from the end. numTo marks the rightmost digit and numFrom moves left while
        ' digits continue; the first non-digit after a digit stops the scan, so only the last run
        ' counts. Half-width and full-width digits both count and may mix in one run. For
        ' "Room09a" the run is "09" at indexes 4 to 5.
        If text.Length <> 0 Then
            '後ろから数値を検索する
            For idx As Integer = text.Length - 1 To 0 Step -1
                Dim c As String = text.Substring(idx, 1)
                If (String.CompareOrdinal(c, "0") >= 0 AndAlso String.CompareOrdinal(c, "9") <= 0) OrElse
                   (String.CompareOrdinal(c, "０") >= 0 AndAlso String.CompareOrdinal(c, "９") <= 0) Then
                    numFrom = idx
                    If numTo < 0 Then
                        numTo = idx
                    End If
                Else
                    If numFrom >= 0 Then
                        Exit For
                    End If
                End If
            Next
        End If
        '数字がない場合
        If numFrom < 0 Then
            ' With no digit anywhere, "2" is appended: "Room" becomes "Room2" and "" becomes "2".
            newText = text & "2"
            Return newText
        End If
        'みつかった数値の範囲を取得する
        Dim num As String = text.Substring(numFrom, numTo - numFrom + 1)
        '数値の下位桁から処理
        Dim i As Integer = num.Length - 1
        ' Adds one starting at the lowest digit. Each 9 of either width becomes 0 of the same
        ' width and the carry moves left. The first other digit is raised by one code point, which
        ' works because both digit ranges are contiguous, so "09" becomes "10".
        Do While i >= 0
            Dim c As String = num.Substring(i, 1)
            '桁が９の場合は桁上がり
            If String.CompareOrdinal(c, "9") = 0 Then
                num = num.Remove(i, 1)
                num = num.Insert(i, "0")
            ElseIf String.CompareOrdinal(c, "９") = 0 Then
                num = num.Remove(i, 1)
                num = num.Insert(i, "０")
            Else
                '９でない場合は１加算して処理終了
                Dim countArray() As Char = num.ToCharArray(i, 1)
                countArray(0) = ChrW(AscW(countArray(0)) + 1)
                num = num.Remove(i, 1)
                num = num.Insert(i, countArray(0).ToString())
                Exit Do
            End If
            i = i - 1
        Loop
        '最上位桁が桁上がりした場合
        If i < 0 Then
            ' i below zero means every digit was a 9. A leading 1 is added in the width of the
            ' first digit: "A99" becomes "A100" and "Ｂ９" becomes "Ｂ１０".
            Dim c As String = num.Substring(0, 1)
            If (String.CompareOrdinal(c, "0") >= 0 AndAlso String.CompareOrdinal(c, "9") <= 0) Then
                num = "1" & num
            Else
                num = "１" & num
            End If
        End If

        ' Rebuilds the text around the new run and keeps the prefix and suffix, so "Room09a"
        ' becomes "Room10a".
        newText = text.Substring(0, numFrom) & num & text.Substring(numTo + 1)
        Return newText
    End Function
#End Region
    ''' <summary>
    ''' 数値にてチェック範囲外の時ピクチャーボックス表示
    ''' </summary>
    ''' <param name="num">コントロール</param>
    ''' <param name="type">チェック種類</param>
    ''' <param name="unit">単位</param>
    ''' <param name="isCheck">チェックする(表示中のみ)</param>
    ''' <param name="min">下限(Defautは指定値取得)</param>
    ''' <param name="max">上限(Defautは指定値取得)</param>
    Public Sub CheckDesignConditions_OLD(num As NumericUpDown, type As GlobalModule.DesignConditionTypes, unit As String, isCheck As Boolean, Optional min As Double = Double.MaxValue, Optional max As Double = Double.MaxValue, Optional isText As Boolean = False)
        ' Every call first restores normal colours and deletes any existing icon. Only when
        ' isCheck is True does it recreate the icon for an out-of-range value. Find searches
        ' nested controls, but RemoveWarningPic removes only a direct child of the parent, which
        ' is where the icon is added.
        num.BackColor = SystemColors.Window
        num.ForeColor = SystemColors.WindowText
        Dim picName As String = num.Name & "Pic"
        If num.Parent.Controls.Find(picName, True).Length > 0 Then
            RemoveWarningPic(num.Parent, picName)
        End If
        If isCheck Then
            Dim toolTipString As String = "{0} : {1} {2} - {3} {2}"
            Dim warningText = ""
            Select Case type
                Case GlobalModule.DesignConditionTypes.IndoorDBCooling
                    ' Double.MaxValue marks an omitted bound. Defaults from
                    ' FixedDatas.DefaultValues are used only when both min and max are omitted, so
                    ' a caller giving one bound must give both.
                    If min = Double.MaxValue AndAlso max = Double.MaxValue Then
                        min = FixedDatas.DefaultValues(29).Value
                        max = FixedDatas.DefaultValues(30).Value
                    End If
                    warningText = "Indoor DB (Colling)"
                Case GlobalModule.DesignConditionTypes.IndoorWBCooling
                    If min = Double.MaxValue AndAlso max = Double.MaxValue Then
                        min = FixedDatas.DefaultValues(31).Value
                        max = FixedDatas.DefaultValues(32).Value
                    End If
                    warningText = "Indoor WB (Colling)"
                Case GlobalModule.DesignConditionTypes.IndoorRHCooling
                    If min = Double.MaxValue AndAlso max = Double.MaxValue Then
                        min = FixedDatas.DefaultValues(33).Value
                        max = FixedDatas.DefaultValues(34).Value
                    End If
                    warningText = "Indoor RH (Colling)"
                    unit = "%"
                Case GlobalModule.DesignConditionTypes.IndoorDBHeating
                    If min = Double.MaxValue AndAlso max = Double.MaxValue Then
                        min = FixedDatas.DefaultValues(35).Value
                        max = FixedDatas.DefaultValues(36).Value
                    End If
                    warningText = "Indoor DB (Heating)"
                Case GlobalModule.DesignConditionTypes.OutDoorDBCooling
                    If min = Double.MaxValue AndAlso max = Double.MaxValue Then
                        min = FixedDatas.DefaultValues(41).Value
                        max = FixedDatas.DefaultValues(42).Value
                    End If
                    warningText = "OutDoor DB (Colling)"
                Case GlobalModule.DesignConditionTypes.OutDoorWBHeating
                    If min = Double.MaxValue AndAlso max = Double.MaxValue Then
                        min = FixedDatas.DefaultValues(49).Value
                        max = FixedDatas.DefaultValues(50).Value
                    End If
                    warningText = "OutDoor WB (Heating)"
                Case GlobalModule.DesignConditionTypes.OutDoorWBCooling
                    If min = Double.MaxValue AndAlso max = Double.MaxValue Then
                        min = FixedDatas.DefaultValues(43).Value
                        max = FixedDatas.DefaultValues(44).Value
                    End If
                    warningText = "OutDoor WB (Colling)"
                Case GlobalModule.DesignConditionTypes.OutDoorDBHeating
                    If min = Double.MaxValue AndAlso max = Double.MaxValue Then
                        min = FixedDatas.DefaultValues(47).Value
                        max = FixedDatas.DefaultValues(48).Value
                    End If
                    warningText = "OutDoor DB (Heating)"
                Case GlobalModule.DesignConditionTypes.IntakeAirWBCooling
                    ' The intake types take no defaults and use min and max exactly as passed.
                    warningText = "Intake WB (Cooling)"
                Case GlobalModule.DesignConditionTypes.IntakeAirDBHeating
                    warningText = "Intake DB (Heating)"
                Case Else
                    ' Any type not listed leaves the control with normal colours and no icon.
                    Exit Sub
            End Select
            Dim isOutside As Boolean = False
            ' GetNumValue rounds to the control's DecimalPlaces and, when isText is True, parses
            ' Text. The check therefore sees what the user typed even before Value updates.
            Dim checkVal As Decimal = GetNumValue(num, isText)
            If System.Convert.ToDouble(checkVal) < min OrElse System.Convert.ToDouble(checkVal) > max Then
                num.BackColor = System.Drawing.Color.Red
                num.ForeColor = System.Drawing.Color.Yellow
                isOutside = True
            End If
            If isOutside Then
                Dim pic As New PictureBox
                pic.Name = picName
                ' The icon is a square the height of the control, placed 5 pixels to its left in
                ' the same parent.
                pic.Size = New System.Drawing.Size(num.Height, num.Height)
                pic.SizeMode = PictureBoxSizeMode.Zoom
                pic.Image = My.Resources.exclamation
                num.Parent.Controls.Add(pic)
                pic.Location = New Point(num.Location.X - pic.Width - 5, num.Location.Y)
                If _toolTip Is Nothing Then
                    _toolTip = New ToolTip
                    _toolTip.ShowAlways = True
                End If
                ' The pattern repeats the unit after both bounds. With min 30, max 80 and unit
                ' "%", the RH case shows "Indoor RH (Colling) : 30 % - 80 %".
                _toolTip.SetToolTip(pic, String.Format(toolTipString, warningText, min, unit, max))
            End If
        End If
    End Sub
    ''' <summary>
    ''' 数値にてチェック範囲外の時ピクチャーボックス表示
    ''' </summary>
    ''' <param name="num">コントロール</param>
    ''' <param name="type">チェック種類</param>
    ''' <param name="unit">単位</param>
    ''' <param name="isCheck">チェックする(表示中のみ)</param>
    ''' <param name="min">下限(Defautは指定値取得)</param>
    ''' <param name="max">上限(Defautは指定値取得)</param>
    Public Sub CheckDesignConditions(num As NumericUpDown, type As GlobalModule.DesignConditionTypes, unit As String, isCheck As Boolean, Optional min As Double = Double.MaxValue, Optional max As Double = Double.MaxValue, Optional isText As Boolean = False, Optional noConvVal As Decimal = 0)
        ' Keeps one icon per control: it is created on first need and afterwards only shown or
        ' hidden and given a new tooltip, never deleted. Refresh repaints the normal colours at
        ' once.
        num.BackColor = SystemColors.Window
        num.ForeColor = SystemColors.WindowText
        num.Refresh()
        Dim picName As String = num.Name & "Pic"
        Dim IsFahrenheit As Boolean = False
        Dim toCCFM As Boolean = False
        Dim isInchAndUnitCFM As Boolean = False
        Dim toKPA As Boolean = False
        ' Here isCheck does not skip the check. When it is False and the type is not
        ' IndoorRHCooling, the bounds are later converted from Celsius to Fahrenheit.
        ' IntakeAirRHCooling clears that flag again, so neither humidity type is converted.
        If Not isCheck AndAlso Not (type = GlobalModule.DesignConditionTypes.IndoorRHCooling) Then
            toCCFM = True
        End If
        Dim toolTipString As String = "{0} : {1} {2} - {3} {2}"
        Dim warningText = ""
        Select Case type
            Case GlobalModule.DesignConditionTypes.IndoorDBCooling
                ' Each bound is defaulted on its own when left at Double.MaxValue, so a caller may
                ' pass only min.
                If min = Double.MaxValue Then min = FixedDatas.DefaultValues(29).Value
                If max = Double.MaxValue Then max = FixedDatas.DefaultValues(30).Value
                warningText = "Indoor DB (Colling)"
            Case GlobalModule.DesignConditionTypes.IndoorWBCooling
                If min = Double.MaxValue Then min = FixedDatas.DefaultValues(31).Value
                If max = Double.MaxValue Then max = FixedDatas.DefaultValues(32).Value
                warningText = "Indoor WB (Colling)"
            Case GlobalModule.DesignConditionTypes.IndoorRHCooling
                If min = Double.MaxValue Then min = FixedDatas.DefaultValues(33).Value
                If max = Double.MaxValue Then max = FixedDatas.DefaultValues(34).Value
                warningText = "Indoor RH (Colling)"
                unit = "%"
            Case GlobalModule.DesignConditionTypes.IndoorDBHeating
                If min = Double.MaxValue Then min = FixedDatas.DefaultValues(35).Value
                If max = Double.MaxValue Then max = FixedDatas.DefaultValues(36).Value
                warningText = "Indoor DB (Heating)"
            Case GlobalModule.DesignConditionTypes.OutDoorDBCooling
                If min = Double.MaxValue Then min = FixedDatas.DefaultValues(41).Value
                If max = Double.MaxValue Then max = FixedDatas.DefaultValues(42).Value
                warningText = "OutDoor DB (Colling)"
            Case GlobalModule.DesignConditionTypes.OutDoorWBHeating
                If min = Double.MaxValue Then min = FixedDatas.DefaultValues(49).Value
                If max = Double.MaxValue Then max = FixedDatas.DefaultValues(50).Value
                warningText = "OutDoor WB (Heating)"
            Case GlobalModule.DesignConditionTypes.OutDoorWBCooling
                If min = Double.MaxValue Then min = FixedDatas.DefaultValues(43).Value
                If max = Double.MaxValue Then max = FixedDatas.DefaultValues(44).Value
                warningText = "OutDoor WB (Colling)"
            Case GlobalModule.DesignConditionTypes.OutDoorDBHeating
                If min = Double.MaxValue Then min = FixedDatas.DefaultValues(47).Value
                If max = Double.MaxValue Then max = FixedDatas.DefaultValues(48).Value
                warningText = "OutDoor DB (Heating)"
            Case GlobalModule.DesignConditionTypes.IntakeAirWBCooling
                If min = Double.MaxValue Then min = FixedDatas.DefaultValues(88).Value
                If max = Double.MaxValue Then max = FixedDatas.DefaultValues(89).Value
                warningText = "Intake WB (Cooling)"
            Case GlobalModule.DesignConditionTypes.IntakeAirDBHeating
                If min = Double.MaxValue Then min = FixedDatas.DefaultValues(92).Value
                If max = Double.MaxValue Then max = FixedDatas.DefaultValues(93).Value
                warningText = "Intake DB (Heating)"
            Case GlobalModule.DesignConditionTypes.IntakeAirDBCooling
                If min = Double.MaxValue Then min = FixedDatas.DefaultValues(86).Value
                If max = Double.MaxValue Then max = FixedDatas.DefaultValues(87).Value
                warningText = "Intake DB (Cooling)"
            Case GlobalModule.DesignConditionTypes.IntakeAirRHCooling
                If min = Double.MaxValue Then min = FixedDatas.DefaultValues(90).Value
                If max = Double.MaxValue Then max = FixedDatas.DefaultValues(91).Value
                warningText = "Intake RH (Cooling)"
                toCCFM = False
                unit = "%"
            ' AirVolume and StaticPressure take no defaults; their bounds come only from the
            ' caller.
            Case GlobalModule.DesignConditionTypes.AirVolume
                warningText = "Air Volume"
                isInchAndUnitCFM = True
            Case GlobalModule.DesignConditionTypes.StaticPressure
                warningText = "Static Pressure"
                toKPA = True
            Case GlobalModule.DesignConditionTypes.TeveCooling
                ' The Teva bounds are read only when both keys exist. Otherwise the method ends
                ' right after resetting the colours and leaves any existing icon as it was, just
                ' as Case Else does for unlisted types.
                If Not FixedDatas.DefaultValues.ContainsKey(94) OrElse Not FixedDatas.DefaultValues.ContainsKey(95) Then Exit Sub
                If min = Double.MaxValue Then min = FixedDatas.DefaultValues(94).Value
                If max = Double.MaxValue Then max = FixedDatas.DefaultValues(95).Value
                warningText = "Teva (Cooling)"
            Case Else
                Exit Sub
        End Select

        ' Select Case True runs only the first True branch. AirVolume and StaticPressure bounds
        ' are therefore never converted, even when toCCFM is also set. When conversion does run,
        ' bounds of 15 and 35 become 59 and 95.
        Select Case True
            Case isInchAndUnitCFM
                '入力単位:INCHかつ表示単位:CFMの場合
            Case toKPA
                '入力単位:INCHかつ表示単位:KPAの場合
            Case toCCFM
                'SIの場合Fahrenheitに変換
                min = ConvertTempCtoF(min)
                max = ConvertTempCtoF(max)
            Case IsFahrenheit
                'SIの場合Celsiusに変換
                min = ConvertTempFtoC(min)
                max = ConvertTempFtoC(max)
            Case Else
                '上記以外
        End Select

        Dim isOutside As Boolean = False
        Dim checkVal = GetNumValue(num, isText)
        ' For AirVolume and StaticPressure, the caller's noConvVal replaces the control's own
        ' value in the comparison.
        If isInchAndUnitCFM OrElse toKPA Then
            checkVal = noConvVal
        End If
        If System.Convert.ToDouble(checkVal) < min OrElse System.Convert.ToDouble(checkVal) > max Then
            num.BackColor = System.Drawing.Color.Red
            num.ForeColor = System.Drawing.Color.Yellow
            isOutside = True
        End If

        Dim exclamationPic As PictureBox = Nothing
        ' Find searches all descendants of the parent, so an icon from an earlier call is reused
        ' rather than stacked.
        Dim pics() As Control = num.Parent.Controls.Find(picName, True)
        If pics.Length > 0 Then
            exclamationPic = pics(0)
        Else
            '無い場合はエクスクラメーションボタンを追加
            exclamationPic = New PictureBox
            exclamationPic.Name = picName
            exclamationPic.Size = New System.Drawing.Size(num.Height, num.Height)
            exclamationPic.SizeMode = PictureBoxSizeMode.Zoom
            exclamationPic.Image = My.Resources.exclamation
            num.Parent.Controls.Add(exclamationPic)
            exclamationPic.Location = New Point(num.Location.X - exclamationPic.Width - 5, num.Location.Y)
        End If

        If _toolTip Is Nothing Then
            _toolTip = New ToolTip
            _toolTip.ShowAlways = True
        End If
        ' The tooltip is set on every call, even when the icon will be hidden, so it always shows
        ' the latest bounds after any conversion.
        _toolTip.SetToolTip(exclamationPic, String.Format(toolTipString, warningText, min, unit, max))
        '範囲外なら表示
        If isOutside Then
            ' BringToFront keeps the shown icon above sibling controls that overlap it.
            exclamationPic.Visible = True
            exclamationPic.BringToFront()
        Else
            exclamationPic.Visible = False
        End If
    End Sub

    ''' <summary>
    ''' Releases the ToolTip that all the check methods share. They create a new one on their next
    ''' call, and a second call here does nothing.
    ''' </summary>
    Public Sub FinalizeToolTip()
        If _toolTip IsNot Nothing Then
            _toolTip.RemoveAll()
            _toolTip.Dispose()
            _toolTip = Nothing
        End If
    End Sub

    ''' <summary>直下の警告アイコンを外して破棄する</summary>
    Private Sub RemoveWarningPic(parent As Control, picName As String)
        ' The icon is looked up by key among the parent's direct children only. A control with
        ' that key is removed even if it is not a PictureBox, in which case the method returns
        ' without disposing anything.
        Dim oldPic As PictureBox = TryCast(parent.Controls(picName), PictureBox)
        parent.Controls.RemoveByKey(picName)
        If oldPic Is Nothing Then Return
        ' Clears the icon's tooltip entry, then disposes the image and the box.
        If _toolTip IsNot Nothing Then _toolTip.SetToolTip(oldPic, Nothing)
        If oldPic.Image IsNot Nothing Then oldPic.Image.Dispose()
        oldPic.Dispose()
    End Sub

    ''' <summary> 摂氏 → 華氏 温度変換 </summary>
    Private Function ConvertTempCtoF(ByVal value As Double) As Double
        ' The result is rounded to one decimal with halves away from zero: 36.6 gives 97.88,
        ' returned as 97.9.
        Return Math.Round(value * 9 / 5 + 32, 1, MidpointRounding.AwayFromZero)
    End Function

    ''' <summary> 華氏 → 摂氏 温度変換 </summary>
    Private Function ConvertTempFtoC(ByVal value As Double) As Double
        ' 100 gives 37.777…, returned as 37.8, with the same rounding as ConvertTempCtoF.
        Return Math.Round((value - 32) * 5 / 9, 1, MidpointRounding.AwayFromZero)
    End Function
    ''' <summary>
    ''' 数値にてチェック範囲外の時ピクチャーボックス表示(斜め配管)
    ''' </summary>
    ''' <param name="num">コントロール</param>
    ''' <param name="type">チェック種類</param>
    ''' <param name="unit">単位</param>
    ''' <param name="isCheck">チェックする(表示中のみ)</param>
    Public Sub CheckDesignConditionsWithDiaonal(num As NumericUpDown, type As GlobalModule.DesignConditionTypes, unit As String, isCheck As Boolean, Optional sdvId As Integer = -1, Optional fouID As Integer = -1, Optional min As Double = Double.MaxValue, Optional max As Double = Double.MaxValue)
        ' Like CheckDesignConditions_OLD, this deletes and recreates the icon on each call. For
        ' the first six listed types the defaults always overwrite min and max and ignore the
        ' caller's values. Only OutDoorWBCooling and OutDoorDBHeating use passed bounds, and take
        ' defaults only when both are omitted.
        num.BackColor = SystemColors.Window
        num.ForeColor = SystemColors.WindowText
        Dim picName As String = num.Name & "Pic"
        If num.Parent.Controls.Find(picName, True).Length > 0 Then
            RemoveWarningPic(num.Parent, picName)
        End If
        If isCheck Then
            Dim toolTipString As String = "{0} : {1} {2} - {3} {2}"
            Dim warningText = ""
            Select Case type
                Case GlobalModule.DesignConditionTypes.IndoorDBCooling
                    min = FixedDatas.DefaultValues(29).Value
                    max = FixedDatas.DefaultValues(30).Value
                    warningText = "Indoor DB (Colling)"
                Case GlobalModule.DesignConditionTypes.IndoorWBCooling
                    min = FixedDatas.DefaultValues(31).Value
                    max = FixedDatas.DefaultValues(32).Value
                    warningText = "Indoor WB (Colling)"
                Case GlobalModule.DesignConditionTypes.IndoorRHCooling
                    min = FixedDatas.DefaultValues(33).Value
                    max = FixedDatas.DefaultValues(34).Value
                    warningText = "Indoor RH (Colling)"
                    unit = "%"
                Case GlobalModule.DesignConditionTypes.IndoorDBHeating
                    min = FixedDatas.DefaultValues(35).Value
                    max = FixedDatas.DefaultValues(36).Value
                    warningText = "Indoor DB (Heating)"
                Case GlobalModule.DesignConditionTypes.OutDoorDBCooling
                    min = FixedDatas.DefaultValues(41).Value
                    max = FixedDatas.DefaultValues(42).Value
                    warningText = "OutDoor DB (Colling)"
                Case GlobalModule.DesignConditionTypes.OutDoorWBHeating
                    min = FixedDatas.DefaultValues(49).Value
                    max = FixedDatas.DefaultValues(50).Value
                    warningText = "OutDoor WB (Heating)"
                Case GlobalModule.DesignConditionTypes.OutDoorWBCooling
                    If min = Double.MaxValue AndAlso max = Double.MaxValue Then
                        min = FixedDatas.DefaultValues(43).Value
                        max = FixedDatas.DefaultValues(44).Value
                    End If
                    warningText = "OutDoor WB (Colling)"
                Case GlobalModule.DesignConditionTypes.OutDoorDBHeating
                    If min = Double.MaxValue AndAlso max = Double.MaxValue Then
                        min = FixedDatas.DefaultValues(47).Value
                        max = FixedDatas.DefaultValues(48).Value
                    End If
                    warningText = "OutDoor DB (Heating)"
                Case Else
                    Exit Sub
            End Select
            Dim isOutside As Boolean = False
            ' Compares num.Value directly, without the rounding or Text parsing that GetNumValue
            ' applies.
            If num.Value < min OrElse num.Value > max Then
                num.BackColor = System.Drawing.Color.Red
                num.ForeColor = System.Drawing.Color.Yellow
                isOutside = True
            End If
            If isOutside Then
                Dim pic As New PictureBox
                pic.Name = picName
                pic.Size = New System.Drawing.Size(num.Height, num.Height)
                pic.SizeMode = PictureBoxSizeMode.Zoom
                pic.Image = My.Resources.exclamation
                num.Parent.Controls.Add(pic)
                pic.Location = New Point(num.Location.X - pic.Width - 5, num.Location.Y)
                If _toolTip Is Nothing Then
                    _toolTip = New ToolTip
                    _toolTip.ShowAlways = True
                End If
                _toolTip.SetToolTip(pic, String.Format(toolTipString, warningText, min, unit, max))
            End If
        End If
    End Sub

    ''' <summary>
    ''' ツールチップ
    ''' </summary>
    Private _toolTip As ToolTip = Nothing

    ''' <summary>
    ''' 入力可能桁数を設定
    ''' </summary>
    ''' <param name="numericUpDown">設定対象のコントロール</param>
    ''' <param name="maxLength">入力可能桁数</param>
    Public Sub SetNumericUpDownMaxLength(ByRef numericUpDown As NumericUpDown, Optional maxLength As Integer = 0)
        ' The length is computed only when maxLength is not positive. It is the longer integer part,
        ' with any sign, of Maximum or Minimum, plus one for the point and DecimalPlaces for the decimals. Example: Maximum
        ' 999.9 with DecimalPlaces 1 gives 3 + 1 + 1 = 5.
        If maxLength <= 0 Then
            maxLength = 0
            '整数部の桁数を計算
            maxLength += Math.Max(Math.Floor(numericUpDown.Maximum).ToString.Length, Math.Floor(numericUpDown.Minimum).ToString.Length)
            '小数点桁数が設定されている場合は桁数を計算
            If numericUpDown.DecimalPlaces > 0 Then
                '小数点分
                maxLength += 1
                '小数点桁数
                maxLength += numericUpDown.DecimalPlaces
            End If
        End If
        '内部のテキストボックスを探す
        For Each ctrl As Object In numericUpDown.Controls
            ' NumericUpDown's edit box is a child control derived from TextBox. The limit goes to
            ' the first one found, and nothing changes if none is found. MaxLength limits typing
            ' only, not Value.
            If TypeOf ctrl Is Windows.Forms.TextBox Then
                CType(ctrl, Windows.Forms.TextBox).MaxLength = maxLength
                Exit For
            End If
        Next
    End Sub

    ''' <summary>
    ''' NumericUpDownの値をVal(小数点設定されていれば設定値)で取得する
    ''' </summary>
    ''' <param name="num">小数点をチェックするNumericUpDownコントロール</param>
    ''' <param name="isText">Trueの場合、Textを参照</param>
    Public Function GetNumValue(ByVal num As NumericUpDown, Optional ByVal isText As Boolean = False) As System.Decimal
        ' In Text mode, num.Text is parsed under the current culture, and unparsable text gives 0
        ' before clamping, so with Minimum 5 the result is 5. The value is then clamped to
        ' Minimum..Maximum and rounded to DecimalPlaces with halves away from zero: "12.345" with
        ' two decimals gives 12.35.
        Dim value As Decimal = 0
        If isText Then
            Decimal.TryParse(num.Text, value)
            If value > num.Maximum Then
                value = num.Maximum
            ElseIf value < num.Minimum Then
                value = num.Minimum
            End If
            value = Math.Round(value, num.DecimalPlaces, MidpointRounding.AwayFromZero)
        Else
            ' Value mode only rounds, since Value already lies within the control's range.
            value = Math.Round(num.Value, num.DecimalPlaces, MidpointRounding.AwayFromZero)
        End If
        Return value
    End Function

    ''' <summary> 可変タイプ以外数値設定 </summary>
    ''' <param name="num">コントロール</param>
    ''' <param name="value">値</param>
    Public Sub SetNumValue(num As NumericUpDown, value As Decimal)
        ' Clamps before assigning because setting Value outside Minimum..Maximum throws
        ' ArgumentOutOfRangeException. For example, 150 with Maximum 100 stores 100.
        If value < num.Minimum Then
            value = num.Minimum
        ElseIf value > num.Maximum Then
            value = num.Maximum
        End If
        num.Value = value
    End Sub

    ''' <summary>数字と小数点部分のみを切り出す</summary>
    Public Function GetDecimalText(text As String) As Decimal
        ' Keeps only ASCII digits, '.' and ','. Signs and all other characters are dropped, so the
        ' result is never negative. "W 1,200.5 mm" filters to "1,200.5" and parses to 1200.5 where
        ' ',' is the group separator. Filtered text that fails to parse, such as "1.2.3", returns
        ' 0.
        Dim ret As Decimal = 0
        Dim sb As New StringBuilder
        For Each c As Char In text
            If "1234567890.,".IndexOf(c) >= 0 Then
                sb.Append(c)
            End If
        Next
        Decimal.TryParse(sb.ToString, ret)
        Return ret
    End Function

    ''' <summary>
    ''' A NumericUpDown whose edit box marks Enter key presses as handled, so the base key handling
    ''' never receives them. All other keys pass through unchanged.
    ''' </summary>
    Public Class NumericUpDownNoBeep
        Inherits NumericUpDown

        Protected Overrides Sub OnTextBoxKeyPress(source As Object, e As KeyPressEventArgs)
            If e.KeyChar = ControlChars.Cr Then
                e.Handled = True
            Else
                MyBase.OnTextBoxKeyPress(source, e)
            End If
        End Sub
    End Class
    ''' <summary>省略したテキスト列を返す</summary>
    ''' <param name="baseStr">省略対象のテキスト</param>
    Public Function SetEllipsis(baseStr As String, Optional ByVal chrCount As Integer = 24, Optional ByVal isBranch As Boolean = False) As String
        ' If the Shift_JIS byte count differs from the character count, some character takes two
        ' bytes. When IsJapanLanguage() also returns True, the byte-based SetEllipsisJP is used;
        ' otherwise the code below counts characters.
        If Len(baseStr) <> Text.Encoding.GetEncoding("Shift_JIS").GetByteCount(baseStr) AndAlso IsJapanLanguage() Then
            Return SetEllipsisJP(baseStr, chrCount, isBranch)
        Else
            Dim result As String = baseStr
            '省略対象の文字数を超える場合のみ、省略する
            If baseStr.Length > chrCount Then
                ' The length test covers the whole string, CR LF included. In branch mode, text
                ' with exactly two CR LF lines has each line cut on its own to chrCount characters
                ' including "...". Other branch text keeps chrCount characters and adds "...",
                ' giving chrCount + 3 characters.
                If isBranch Then
                    If baseStr.Contains(vbCrLf) Then
                        Dim lines() As String = Split(baseStr, vbCrLf)
                        If lines.Length = 2 Then
                            If lines(0).Length > chrCount Then lines(0) = lines(0).Substring(0, chrCount - EllipsisChr.Length) & EllipsisChr
                            If lines(1).Length > chrCount Then lines(1) = lines(1).Substring(0, chrCount - EllipsisChr.Length) & EllipsisChr
                            result = lines(0) & vbCrLf & lines(1)
                        Else
                            result = baseStr.Substring(0, chrCount) & EllipsisChr
                        End If
                    Else
                        result = baseStr.Substring(0, chrCount) & EllipsisChr
                    End If
                Else
                    ' Keeps chrCount − 3 characters so the result is exactly chrCount long:
                    ' "ABCDEFGHIJ" with chrCount 8 gives "ABCDE...". A chrCount below 3 makes the
                    ' length negative, and Substring throws.
                    result = baseStr.Substring(0, chrCount - EllipsisChr.Length) & EllipsisChr
                End If
            End If
            Return result
        End If

    End Function
    ''' <summary>省略したテキスト列を返す</summary>
    ''' <param name="baseStr">省略対象のテキスト</param>
    Public Function SetEllipsisJP(baseStr As String, Optional ByVal chrCount As Integer = 24, Optional ByVal isBranch As Boolean = False) As String
        Dim result As String = baseStr
        ' Follows the same layout rules as SetEllipsis, but chrCount is a Shift_JIS byte budget.
        ' Full-width characters count 2, ASCII counts 1, and "..." costs 3.
        Dim byteLength As Decimal = GetByteLength(baseStr)

        '省略対象のバイト数を超える場合のみ、省略する
        If byteLength > chrCount Then
            If isBranch Then
                If baseStr.Contains(vbCrLf) Then
                    Dim lines() As String = Split(baseStr, vbCrLf)
                    If lines.Length = 2 Then
                        Dim cutText1 As String = SubstringText(lines(0), chrCount)
                        Dim cutText2 As String = SubstringText(lines(1), chrCount)
                        ' "..." is appended to a line only when SubstringText actually shortened
                        ' it; a line already within the budget stays as it is.
                        If lines(0) = cutText1 Then
                            lines(0) = cutText1
                        Else
                            lines(0) = cutText1 & EllipsisChr
                        End If

                        If lines(1) = cutText2 Then
                            lines(1) = cutText2
                        Else
                            lines(1) = cutText2 & EllipsisChr
                        End If

                        result = lines(0) & vbCrLf & lines(1)
                    Else
                        result = SubstringText(baseStr, chrCount) & EllipsisChr
                    End If
                Else
                    result = SubstringText(baseStr, chrCount) & EllipsisChr
                End If
            Else
                ' Cuts to chrCount − 3 bytes and then adds "...", so the result stays within
                ' chrCount bytes.
                result = SubstringText(baseStr, chrCount - EllipsisChr.Length) & EllipsisChr
            End If
        End If

        Return result
    End Function

    ''' <summary>
    ''' 指定された文字数（バイト数）の部分文字列を返す
    ''' </summary>
    ''' <param name="srcTxt">文字列</param>
    ''' <param name="leng">長さ</param>
    ''' <remarks>IBM社拡張文字で異常発生時、文字列を返す様修正</remarks>
    Private Function SubstringText(srcTxt As String, leng As Decimal) As String
        ' The text is encoded as Shift_JIS and returned unchanged if it already fits in leng
        ' bytes. Otherwise only the first leng bytes are kept, since ReDim Preserve sets the upper
        ' index to leng − 1.
        Dim dstTxt As String = String.Empty
        Try
            Dim encod As Encoding = Encoding.GetEncoding("Shift_JIS")
            Dim b() As Byte = encod.GetBytes(srcTxt)
            '全長＜必要長なら、そのまま返す
            If (b.Length <= leng) Then Return srcTxt
            '作業エリア（切り捨て確認用）
            Dim tmpTxt As String = String.Empty
            '省略後文字列の範囲をコピー、ぶった切り判定
            ReDim Preserve b(CInt(leng - 1))
            tmpTxt = encod.GetString(b)
            '末尾１バイトの文字と、末尾文字が一致しなければ１文字分カット
            If (Not String.Equals(Right(tmpTxt, 1), CStr(Chr(b(b.Length - 1))))) Then
                If (GetByteLength(encod.GetString(b, b.Length - 2, 2)) <> 2) Then
                    ReDim Preserve b(b.Length - 2)
                End If
                tmpTxt = encod.GetString(b)
            End If
            dstTxt = tmpTxt     '処理後文字列
        Catch ex As Exception
            ' Any exception returns the original text uncut, including the one raised when leng is
            ' 0 and b becomes empty.
            Return srcTxt
        End Try

        Return dstTxt
    End Function

    ''' <summary>
    ''' バイト数を返す
    ''' </summary>
    ''' <param name="srcTxt">テキスト</param>
    ''' <returns>バイト数</returns>
    Private Function GetByteLength(srcTxt As String) As Decimal
        ' Counts bytes in Shift_JIS, so "AB" gives 2 and "あ" gives 2. The count is returned as
        ' Decimal for the byte-budget comparisons.
        Dim encod As Encoding = Encoding.GetEncoding("Shift_JIS")
        Return encod.GetByteCount(srcTxt)
    End Function

    ''' <summary>
    ''' Doubling each '&amp;' makes WinForms labels and menus show it literally instead of treating
    ''' it as a mnemonic prefix: "R&amp;D" becomes "R&amp;&amp;D". The Contains test only skips the
    ''' Replace call; the result is the same either way.
    ''' </summary>
    Public Function ReplaceAmpersand(text As String) As String
        Dim ret As String
        If text.Contains("&") Then
            ret = text.Replace("&", "&&")
        Else
            ret = text
        End If
        Return ret
    End Function

End Module
