' Helpers that turn user text into file names, strip control characters and build follow-on
' labels. NumberIncrement raises the last digit run of a string by one, and GetAlphabetNumber maps
' a zero-based index to spreadsheet-style letters; the others check or rewrite a string. Every
' method works only on its arguments and keeps no state.
Imports System.IO

Namespace Utilities
  ''' <summary>
  ''' テキスト関連のツールを集めたクラスです。
  ''' </summary>
  Friend Class TextTools

    ''' <summary>
    ''' 指定の文字列に含まれる文字の数を取得します。
    ''' </summary>
    ''' <param name="text">文字列</param>
    ''' <param name="find">文字</param>
    Public Shared Function GetSubstringCount(text As String, find As String) As Integer
      ' Counts non-overlapping matches: after a hit the search resumes just past it, so "aaaa"
      ' with "aa" gives 2, not 3. find is expected to be non-empty.
      Dim count As Integer = 0
      Dim findIndex As Integer = 0
      Do Until findIndex >= text.Length
        Dim index As Integer = text.IndexOf(find, findIndex)
        If index < 0 Then
          Exit Do
        End If
        count += 1
        findIndex = index + find.Length
      Loop

      Return count
    End Function

    ''' <summary>
    ''' ファイル名を利用可能な文字列に変換し返します。
    ''' </summary>
    ''' <param name="text">文字列</param>
    Public Shared Function GetValidateFileName(text As String) As String
      ' Reserved file-name characters are swapped for full-width look-alikes before the removal
      ' loop, so they stay visible in the name instead of vanishing. For example, "a/b:c" becomes
      ' "a／b：c".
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
      ' Removes only the full newline sequence; a lone CR or LF is left to the loop below, which
      ' drops it where the platform lists it as invalid.
      text = text.Replace(Environment.NewLine, "")

      ' The last pass deletes whatever else Path.GetInvalidFileNameChars reports, so the result
      ' can be empty.
      For Each c As Char In Path.GetInvalidFileNameChars()
        text = text.Replace(c.ToString(), "")
      Next

      Return text
    End Function

    ''' <summary>
    ''' 制御文字を置換し返します。
    ''' </summary>
    ''' <param name="text">文字列</param>
    ''' <param name="newStr">置換え文字列</param>
    Public Shared Function ReplaceControlChars(text As String, newStr As String) As String
      Dim value As String = Nothing

      ' Nothing returns Nothing, while "" returns "".
      If text IsNot Nothing Then
        value = ""
        For Each c As Char In text
          ' Code points 0 to 31 include tab, CR and LF, so "a", a tab and "b" with "" as newStr
          ' gives "ab". DEL (127) is kept.
          If AscW(c) >= 0 AndAlso AscW(c) <= 31 Then
            value &= newStr
          Else
            value &= c
          End If
        Next
      End If

      Return value
    End Function

    ''' <summary>
    ''' 指定の文字列が数値表現であるか返します。
    ''' </summary>
    ''' <param name="text">文字列</param>
    Public Shared Function IsNumberText(text As String) As Boolean
      Dim result As Boolean = True
      Dim contained As Boolean = False

      ' Only the set of characters is checked, not where they stand. After trimming, "1,000",
      ' "-2.5" and even "1-2" pass, while "" and "+" fail because no digit was seen.
      For Each c As Char In text.Trim()
        If c >= "0"c AndAlso c <= "9"c Then
          contained = True
        Else
          Select Case c
            Case "+"c, "-"c, "."c, ","c
            Case Else
              result = False
              Exit For
          End Select
        End If
      Next

      If result = True AndAlso contained = False Then
        result = False
      End If

      Return result
    End Function

    ''' <summary>
    ''' 指定の文字列の数値部分をインクリメントし返します。
    ''' </summary>
    ''' <param name="text">文字列</param>
    Public Shared Function NumberIncrement(text As String) As String
      Dim result As String = ""

      Dim startNumberIndex As Integer = -1
      Dim endNumberIndex As Integer = -1

      If text.Length <> 0 Then
        ' Scans from the end for the last run of digits, ASCII or full-width, and stops at the
        ' first non-digit after the run has begun. For "v12b3" the run is "3".
        For index = text.Length - 1 To 0 Step -1
          Dim c As String = text.Substring(index, 1)
          If ("0" <= c AndAlso c <= "9") OrElse ("０" <= c AndAlso c <= "９") Then
            startNumberIndex = index
            If endNumberIndex < 0 Then
              endNumberIndex = index
            End If
          Else
            If 0 <= startNumberIndex Then
              Exit For
            End If
          End If
        Next
      End If

      If startNumberIndex < 0 Then
        ' With no digits a 2 is appended, so "Layer" becomes "Layer2" and "" becomes "2".
        result = text & "2"
      Else
        Dim subNumber As String = text.Substring(startNumberIndex, endNumberIndex - startNumberIndex + 1)
        Dim digitIndex As Integer
        ' Adds one with carry from the rightmost digit. Each 9 becomes 0, and the first other
        ' digit is replaced by the next character, which ends the loop. For example, "Item09"
        ' gives "Item10".
        For digitIndex = subNumber.Length - 1 To 0 Step -1
          Dim digit As String = subNumber.Substring(digitIndex, 1)
          If digit = "9" Then
            subNumber = subNumber.Remove(digitIndex, 1)
            subNumber = subNumber.Insert(digitIndex, "0"c)
          ElseIf digit = "９" Then
            subNumber = subNumber.Remove(digitIndex, 1)
            subNumber = subNumber.Insert(digitIndex, "０"c)
          Else
            Dim newDigit() As Char = subNumber.ToCharArray(digitIndex, 1)
            newDigit(0) = Chr(Asc(newDigit(0)) + 1)
            subNumber = subNumber.Remove(digitIndex, 1)
            subNumber = subNumber.Insert(digitIndex, newDigit(0).ToString())
            Exit For
          End If
        Next

        ' digitIndex reaches -1 only when every digit carried, as when "A99" becomes "A00". A
        ' leading 1 is then added in the width of the run's first digit, giving "A100".
        If digitIndex < 0 Then
          Dim digit As String = subNumber.Substring(0, 1)
          If "0" <= digit AndAlso digit <= "9" Then
            subNumber = "1" & subNumber
          Else
            subNumber = "１" & subNumber
          End If
        End If

        ' The text before and after the run is kept as it was.
        result = text.Substring(0, startNumberIndex) & subNumber & text.Substring(endNumberIndex + 1)
      End If

      Return result
    End Function

    ''' <summary>
    ''' 指定の番号に対応する英字を返します。 (0:A, 1:B, 2:C ... 26:AA, ...)
    ''' </summary>
    ''' <param name="index">番号 (0::A ...)</param>
    Public Shared Function GetAlphabetNumber(index As Integer) As String
      Dim result As String = ""
      Const asciiNumberA As Integer = 65
      Dim max As Integer = 26

      ' Shifting to 1-based makes this bijective base 26, with no zero digit: index 25 gives "Z",
      ' 26 gives "AA" and 27 gives "AB". A negative index gives "".
      index += 1

      Do Until index <= 0
        ' Traced for index 27: 28 gives (27 Mod 26) = 1, which is "B". Then 27 \ 26 = 1 gives "A",
        ' so the result is "AB".
        result = Chr(asciiNumberA + ((index - 1) Mod max)) & result
        index = (index - 1) \ max
      Loop

      Return result
    End Function

  End Class

End Namespace
