' Shared helpers that turn strings into numbers, booleans, dates and colors, falling back to a
' zero-like default instead of throwing when the text is null, blank or unparsable. They also
' round doubles at a decimal place, convert between byte arrays and hex text, join and split
' delimited values, and pack a color's HSL into one integer. Several helpers reuse the parsers:
' ToColor, Format and ToIntArray go through ToInt or ToDecimal, so those fall back to 0 as well.
' No state is kept, so the methods can be called in any order.
Namespace Utilities
  ''' <summary>
  ''' 各種の値を変換するクラスです。
  ''' </summary>
  Public Class ConvertValue

    ' ===================================================================================================
    ' 値の変換
    ' ===================================================================================================

    ''' <summary>
    ''' 指定の桁で切り上げます。
    ''' </summary>
    Public Shared Function RoundUp(ByVal d As Double, ByVal digits As Integer) As Double
      ' Scales so the target digit sits just left of the decimal point, e.g. RoundUp(1.231, 2):
      ' 123.1 ceils to 124, /100 gives 1.24; a negative digits value rounds to tens, hundreds and
      ' so on.
      Dim Base As Double = Math.Pow(10, digits)
      Return Math.Ceiling(d * Base) / Base
    End Function

    ''' <summary>
    ''' 指定の桁で切り捨てます。
    ''' </summary>
    Public Shared Function RoundDown(ByVal d As Double, ByVal digits As Integer) As Double
      ' Floor moves toward negative infinity rather than toward zero, so RoundDown(-1.234, 2)
      ' gives -124 / 100 = -1.24.
      Dim Base As Double = Math.Pow(10, digits)
      Return Math.Floor(d * Base) / Base
    End Function

    ''' <summary>
    ''' 指定の値を変換します。　変換出来ない場合 0 を返します。
    ''' </summary>
    ''' <param name="s">変換する値</param>
    Public Shared Function ToByte(ByVal s As String) As Byte
      Dim value As Byte = 0
      ' Trim().Length is an Integer used as a Boolean, so any non-zero length counts as True;
      ' whitespace-only text skips parsing and yields 0. Out-of-range text such as "300" also
      ' fails TryParse and leaves 0.
      If s IsNot Nothing AndAlso s.Trim().Length Then
        Byte.TryParse(s, value)
      End If

      Return value
    End Function

    ''' <summary>
    ''' 指定の値を変換します。　変換出来ない場合 0 を返します。
    ''' </summary>
    ''' <param name="s">変換する値</param>
    Public Shared Function ToShort(ByVal s As String) As Short
      Dim value As Short = 0
      If s IsNot Nothing AndAlso s.Trim().Length Then
        Short.TryParse(s, value)
      End If

      Return value
    End Function

    ''' <summary>
    ''' 指定の値を変換します。　変換出来ない場合 0 を返します。
    ''' </summary>
    ''' <param name="s">変換する値</param>
    Public Shared Function ToInt(ByVal s As String) As Integer
      Dim value As Integer = 0
      If s IsNot Nothing AndAlso s.Trim().Length Then
        Integer.TryParse(s, value)
      End If

      Return value
    End Function

    ''' <summary>
    ''' 指定の値を変換します。　変換出来ない場合 0 を返します。
    ''' </summary>
    ''' <param name="s">変換する値</param>
    Public Shared Function ToUInt(ByVal s As String) As UInteger
      Dim value As UInteger = 0
      If s IsNot Nothing AndAlso s.Trim().Length Then
        ' A negative string such as "-5" cannot parse as an unsigned value and returns 0.
        UInteger.TryParse(s, value)
      End If

      Return value
    End Function

    ''' <summary>
    ''' 指定の値を変換します。　変換出来ない場合 0 を返します。
    ''' </summary>
    ''' <param name="s">変換する値</param>
    Public Shared Function ToDecimal(ByVal s As String) As Decimal
      Dim value As Decimal = 0D
      If s IsNot Nothing AndAlso s.Trim().Length Then
        ' Decimal.TryParse reads with the current culture, so its decimal and grouping separators
        ' decide what parses.
        Decimal.TryParse(s, value)
      End If

      Return value
    End Function

    ''' <summary>
    ''' 指定の値を変換します。　変換出来ない場合 0 を返します。
    ''' </summary>
    ''' <param name="s">変換する値</param>
    Public Shared Function ToSingle(ByVal s As String) As Single
      Dim value As Single = 0.0!
      If s IsNot Nothing AndAlso s.Trim().Length Then
        Single.TryParse(s, value)
      End If
      Return value
    End Function

    ''' <summary>
    ''' 指定の値を変換します。　変換出来ない場合 0 を返します。
    ''' </summary>
    ''' <param name="s">変換する値</param>
    Public Shared Function ToDouble(ByVal s As String) As Double
      Dim value As Double = 0.0#
      If s IsNot Nothing AndAlso s.Trim().Length Then
        Double.TryParse(s, value)
      End If

      Return value
    End Function

    ''' <summary>
    ''' 指定の値を変換します。　変換出来ない場合 False を返します。
    ''' </summary>
    ''' <param name="s">変換する値</param>
    Public Shared Function ToBool(ByVal s As String) As Boolean
      Dim value As Boolean = False
      If s IsNot Nothing AndAlso s.Trim().Length Then
        ' Boolean.TryParse accepts only "True" or "False" in any letter case, so text such as "1"
        ' or "yes" returns False.
        Boolean.TryParse(s, value)
      End If

      Return value
    End Function

    ''' <summary>
    ''' 指定の値を変換します。　変換出来ない場合　DateTime.MinValue　を返します。
    ''' </summary>
    ''' <param name="s">変換する値</param>
    Public Shared Function ToDate(ByVal s As String) As Date
      ' Nothing for a Date is its default, equal to DateTime.MinValue, which is what failed or
      ' blank input returns.
      Dim value As Date = Nothing
      If s IsNot Nothing AndAlso s.Trim().Length Then
        Date.TryParse(s, value)
      End If

      Return value
    End Function

    ' ===================================================================================================
    ' Byte配列 ⇔ 16進数文字列
    ' ===================================================================================================

    ''' <summary>
    ''' 指定のバイト配列を16進数表記の文字列に変換します。
    ''' </summary>
    ''' <param name="values">バイト配列</param>
    ''' <returns>16進数表記の文字列</returns>
    Public Shared Function ToHexText(ByVal values As Byte()) As String
      ' Two uppercase hex digits per byte, e.g. {10, 255} becomes "0AFF"; the builder is sized for
      ' exactly that length.
      Dim s As New System.Text.StringBuilder(values.Length * 2)
      For index = 0 To values.Length - 1
        s.Append(values(index).ToString("X02"))
      Next

      Return s.ToString()
    End Function

    ''' <summary>
    ''' 16進数表記の文字列をバイト配列に変換します。
    ''' </summary>
    ''' <param name="hexText">16進数表記の文字列</param>
    ''' <returns>変換したバイト配列</returns>
    Public Shared Function ToBytes(ByVal hexText As String) As Byte()
      Dim values As Byte() = New Byte() {}
      ' Text shorter than two characters gives an empty array. Callers must pass an even count of
      ' hex digits, because an odd trailing character makes Substring throw; non-hex pairs make
      ' Convert.ToByte throw.
      If hexText.Length >= 2 Then
        ReDim values(CType((hexText.Length \ 2) - 1, Integer))
        Dim index As Integer = 0
        For position As Integer = 0 To hexText.Length - 1 Step 2
          values(index) = Convert.ToByte(hexText.Substring(position, 2), 16)
          index += 1
        Next
      End If

      Return values
    End Function

    ''' <summary>
    ''' 指定の値を変換します。　変換出来ない場合　Color.Empty　を返します。
    ''' </summary>
    ''' <param name="s">変換する値</param>
    Public Shared Function ToColor(ByVal s As String) As Color
      Dim value As Color = Color.Empty
      If s IsNot Nothing AndAlso s.Trim().Length Then
        ' Nonblank text that does not parse becomes 0, which FromArgb turns into transparent black
        ' rather than Color.Empty.
        value = ToColor(ToInt(s))
      End If

      Return value
    End Function

    ''' <summary>
    ''' 指定の値を変換します。
    ''' </summary>
    ''' <param name="colorInt">Color の Int 値</param>
    Public Shared Function ToColor(colorInt As Integer) As Color
      ' The Integer is read as AARRGGBB, e.g. -16777216 (&HFF000000) is opaque black.
      Return Color.FromArgb(colorInt)
    End Function

    ''' <summary>
    ''' 指定の値を変換します。　変換出来ない場合　Color.Empty　を返します。
    ''' </summary>
    ''' <param name="s">変換する値</param>
    Public Shared Function VB6ToColor(ByVal s As String) As Color
      Dim resultColor As Color = Color.Empty
      If s IsNot Nothing AndAlso s.Trim().Length > 0 Then
        Dim value As Integer = ToInt(s)
        ' Negative values are skipped and leave Color.Empty.
        If value >= 0 Then
          Dim code As String = value.ToString("X06")
          ' Pure white input is returned as black.
          If code = "FFFFFF" Then
            code = "000000"
          End If
          ' The value stores red in its low byte, so the first text pair is blue and the last is
          ' red; for 255, "0000FF" gives r=0, g=0, b=255, and FromArgb(b, g, r) yields opaque red.
          Dim r As Integer = Convert.ToInt32(code.Substring(0, 2), 16)
          Dim g As Integer = Convert.ToInt32(code.Substring(2, 2), 16)
          Dim b As Integer = Convert.ToInt32(code.Substring(4, 2), 16)
          resultColor = Color.FromArgb(b, g, r)
        End If
      End If

      Return resultColor
    End Function

    ''' <summary>
    ''' 指定の数値を指定の書式で変換します。
    ''' </summary>
    ''' <param name="s">変換する値</param>
    ''' <param name="formatStr">書式</param>
    Public Shared Function Format(ByVal s As String, ByVal formatStr As String) As String
      Dim value As String = ""
      If s IsNot Nothing AndAlso s.Trim().Length Then
        ' Unparsable nonblank text is formatted as 0, while blank text returns an empty string.
        value = ToDecimal(s).ToString(formatStr)
      End If

      Return value
    End Function

    ''' <summary>
    ''' 配列の要素を指定の文字列で繋げます。
    ''' </summary>
    ''' <param name="values">配列</param>
    ''' <param name="separator">区切り文字列</param>
    Public Shared Function ToString(ByVal values As Array, ByVal separator As String) As String
      Dim value As String = ""
      For index As Integer = 0 To values.Length - 1
        ' Each element is preceded by the separator; the leading one is cut off afterwards, e.g.
        ' {1,2,3} with "," gives ",1,2,3", then "1,2,3". An empty array returns "".
        value &= separator & CType(values.GetValue(index), Object).ToString()
      Next
      If value.Length <> 0 Then
        value = value.Substring(separator.Length)
      End If

      Return value
    End Function

    ''' <summary>
    ''' 英数値列を Integer の配列に変換します。
    ''' </summary>
    ''' <param name="text">英数値列</param>
    ''' <param name="separator">区切り文字列</param>
    Public Shared Function ToIntArray(ByVal text As String, ByVal separator As String) As Integer()
      Dim values As Integer() = New Integer() {}
      ' Empty pieces are dropped, so "1,,2" gives {1,2}. Pieces that do not parse, including
      ' whitespace-only ones, become 0, e.g. "1,x,3" gives {1,0,3}.
      Dim items() = text.Split(New String() {separator}, StringSplitOptions.RemoveEmptyEntries)
      If items.Length <> 0 Then
        ReDim values(items.Length - 1)
        Dim index As Integer = 0
        For Each item In items
          values(index) = ConvertValue.ToInt(item)
          index += 1
        Next
      End If
      Return values
    End Function

    ''' <summary>
    ''' 指定の色の HSL 値を取得する
    ''' </summary>
    ''' <param name="color">色</param>
    Public Shared Function ToHSL(ByVal color As Color) As Integer
      Dim H As Integer = 0
      Dim S As Integer = 0
      Dim L As Integer = 0
      Dim R As Integer = color.R
      Dim G As Integer = color.G
      Dim B As Integer = color.B

      Dim max As Integer = 0
      Dim min As Integer = 0
      Dim diff As Integer = 0
      Dim hue As Double = 0

      '最大値・最小値・その差を得る
      max = System.Math.Max(R, G)
      max = System.Math.Max(max, B)
      min = System.Math.Min(R, G)
      min = System.Math.Min(min, B)
      ' Lightness is the midpoint of the largest and smallest channel, range 0–255.
      L = (max + min) \ 2
      diff = max - min

      ' Grays (all channels equal) keep hue and saturation at 0.
      If (diff = 0) Then
      Else
        '彩度の算出
        If ((max + min) <= 255) Then
          ' The denominator depends on whether lightness is in the lower or upper half, keeping S
          ' within 0–255.
          S = (diff * 255) \ (max + min)
        Else
          S = (diff * 255) \ (510 - (max + min))
        End If

        '色相の算出
        If (R = max) Then
          ' The dominant channel picks a 120-degree sector; the other two channels place the hue
          ' inside it, in units of 60 degrees.
          hue = (G - B) / diff
        ElseIf (G = max) Then
          hue = 2 + (B - R) / diff
        ElseIf (B = max) Then
          hue = 4 + (R - G) / diff
        End If

        ' Hue*60 lies between -60 and 300; negatives wrap, e.g. (255,0,128) gives -30, then 330.
        H = CInt(hue * 60)

        If (H < 0) Then
          H += 360
        End If

        '8ビットに圧縮
        H = (H * 256) \ 360
      End If

      ' After the 256/360 scaling, hue and saturation each fit in one byte; the masks keep each to
      ' eight bits.
      H = H And &HFF
      S = S And &HFF

      ' Packs lightness into bits 16–23, saturation into 8–15 and hue into 0–7; pure red gives
      ' L=127, S=255, H=0, so 127*65536 + 255*256 = 8388352.
      Return ((L And &HFF) * &H10000) + (S * &H100) + H
    End Function

  End Class

End Namespace
