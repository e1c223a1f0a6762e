' Converts values to and from byte arrays, so that a caller can write several values into one
' buffer and read them back one field at a time. Each ToBytes overload produces a self-contained
' chunk. The matching To* reader takes the whole buffer and a ByRef cursor, reads one chunk at
' that cursor and moves the cursor past it. Values must therefore be read in exactly the order
' they were written, because one mismatch shifts every later read. Arbitrary objects go through
' BinaryFormatter in Serialize and Deserialize, and ToBytes(Object) and ToObject wrap these with a
' length prefix.
Imports System.IO
Imports System.Runtime.InteropServices
Imports System.Runtime.Serialization.Formatters.Binary

Namespace Utilities
  ''' <summary>
  ''' オブジェクトやデータのシリアライズとデシリアライズを行うクラスです。
  ''' </summary>
  Friend Class SerializeTools

    ''' <summary>
    ''' オブジェクトをシリアライズします。
    ''' </summary>
    ''' <param name="obj">オブジェクト</param>
    Public Shared Function Serialize(ByVal obj As Object) As Byte()
      Dim bytes As Byte() = New Byte() {}
      Using stream = New MemoryStream
        Dim binaryFormatter = New BinaryFormatter
        binaryFormatter.Serialize(stream, obj)
        ' ToArray copies only the bytes written, not the stream's spare capacity, so the length of
        ' the result equals what Deserialize will consume. No length is stored here;
        ' ToBytes(Object) adds one.
        bytes = stream.ToArray
        stream.Close()
      End Using

      Return bytes
    End Function

    ''' <summary>
    ''' バイト列をデシリアライズします。
    ''' </summary>
    ''' <param name="bytes">バイト列</param>
    Public Shared Function Deserialize(ByVal bytes As Byte()) As Object
      ' Reads the whole array as one object; bytes must not be Nothing, since its Length is taken.
      Return Deserialize(bytes, 0, bytes.Length)
    End Function

    ''' <summary>
    ''' バイト列をデシリアライズします。
    ''' </summary>
    ''' <param name="bytes">バイト列</param>
    ''' <param name="startIndex">開始位置</param>
    ''' <param name="count">長さ</param>
    Public Shared Function Deserialize(ByVal bytes As Byte(), ByVal startIndex As Integer, ByVal count As Integer) As Object
      Dim obj As Object = Nothing

      ' The stream sees only the count bytes starting at startIndex, so the formatter cannot read
      ' past the chunk that the length prefix in ToObject describes.
      Using stream = New MemoryStream(bytes, startIndex, count)
        Dim binaryFormatter = New BinaryFormatter
        ' Any formatter failure, such as bytes that do not form a valid stream, reaches the caller
        ' unchanged, so obj is returned only on success.
        Try
          obj = binaryFormatter.Deserialize(stream)
        Catch ex As Exception
          Throw
        End Try
        stream.Close()
      End Using

      Return obj
    End Function

    ''' <summary>
    ''' 指定の値をバイト配列に変換します。
    ''' </summary>
    ''' <param name="value">値</param>
    Public Shared Function ToBytes(value As Boolean) As Byte()
      ' Writes one byte: Convert.ToByte gives 1 for True and 0 for False, and ToBoolean reads any
      ' nonzero byte back as True.
      Return {Convert.ToByte(value)}
    End Function

    ''' <summary>
    ''' 指定の値をバイト配列に変換します。
    ''' </summary>
    ''' <param name="value">値</param>
    Public Shared Function ToBytes(value As Byte) As Byte()
      Return {value}
    End Function

    ''' <summary>
    ''' 指定の値をバイト配列に変換します。
    ''' </summary>
    ''' <param name="value">値</param>
    Public Shared Function ToBytes(ByVal value As Date) As Byte()
      ' ToBinary packs the ticks together with the Kind into one 8-byte Int64, which ToDate turns
      ' back with FromBinary.
      Return (New List(Of Byte)(BitConverter.GetBytes(value.ToBinary()))).ToArray()
    End Function

    ''' <summary>
    ''' 指定の値をバイト配列に変換します。
    ''' </summary>
    ''' <param name="value">値</param>
    Public Shared Function ToBytes(value As Int16) As Byte()
      ' BitConverter uses the machine's byte order, so the writer and the reader must share that
      ' order; the same holds for the other numeric overloads.
      Return (New List(Of Byte)(BitConverter.GetBytes(value))).ToArray()
    End Function

    ''' <summary>
    ''' 指定の値をバイト配列に変換します。
    ''' </summary>
    ''' <param name="value">値</param>
    Public Shared Function ToBytes(value As Integer) As Byte()
      Return (New List(Of Byte)(BitConverter.GetBytes(value))).ToArray()
    End Function

    ''' <summary>
    ''' 指定の値をバイト配列に変換します。
    ''' </summary>
    ''' <param name="value">値</param>
    Public Shared Function ToBytes(value As Single) As Byte()
      Return (New List(Of Byte)(BitConverter.GetBytes(value))).ToArray()
    End Function

    ''' <summary>
    ''' 指定の値をバイト配列に変換します。
    ''' </summary>
    ''' <param name="value">値</param>
    Public Shared Function ToBytes(value As Double) As Byte()
      Return (New List(Of Byte)(BitConverter.GetBytes(value))).ToArray()
    End Function

    ''' <summary>
    ''' 指定の値をバイト配列に変換します。
    ''' </summary>
    ''' <param name="value">値</param>
    Public Shared Function ToBytes(value As Decimal) As Byte()
      Dim list As New List(Of Byte)
      ' ToString uses the current culture, and ToDecimal parses with it too, so the decimal
      ' separator must be the same when writing and when reading.
      Dim s As String = value.ToString()
      Dim sBytes() As Byte = System.Text.Encoding.UTF8.GetBytes(s)
      ' Stores the value as UTF-8 text behind a single length byte, which keeps full Decimal
      ' precision. For example, 12.5 becomes 04 followed by the four characters "12.5". CType to
      ' Byte would overflow above 255, far beyond the length of Decimal text.
      list.Add(CType(sBytes.Length, Byte))
      list.AddRange(sBytes)
      Return (list).ToArray()
    End Function

    ''' <summary>
    ''' 指定の値をバイト配列に変換します。
    ''' </summary>
    ''' <param name="value">値</param>
    Public Shared Function ToBytes(value As Color) As Byte()
      Dim list As New List(Of Byte)
      ' Layout is one flag byte: 0 when SdoTools.IsColorEmpty holds, otherwise 1 followed by the
      ' 4-byte ARGB value. A color therefore takes either 1 byte or 5.
      If SdoTools.IsColorEmpty(value) Then
        list.Add(0)
      Else
        list.Add(1)
        list.AddRange(BitConverter.GetBytes(value.ToArgb))
      End If
      Return list.ToArray()
    End Function

    ''' <summary>
    ''' 指定の値をバイト配列に変換します。
    ''' </summary>
    ''' <param name="value">値</param>
    Public Shared Function ToBytes(value As String) As Byte()
      Dim list As New List(Of Byte)
      If value Is Nothing Then
        ' A length prefix of -1 marks Nothing and 0 marks an empty string, so ToString can tell
        ' the two apart. For example, "ab" becomes the 4-byte length 2 followed by 61 62, six
        ' bytes in all.
        list.AddRange(BitConverter.GetBytes(-1))
      ElseIf value.Length = 0 Then
        list.AddRange(BitConverter.GetBytes(0))
      Else
        Dim sBytes() As Byte = System.Text.Encoding.UTF8.GetBytes(value)
        ' The prefix is the UTF-8 byte count, not value.Length, because a non-ASCII character
        ' takes several bytes.
        list.AddRange(BitConverter.GetBytes(sBytes.Length))
        list.AddRange(sBytes)
      End If
      Return list.ToArray()
    End Function

    ''' <summary>
    ''' 指定の値をバイト配列に変換します。
    ''' </summary>
    ''' <param name="value">値</param>
    Public Shared Function ToBytes(value As Object) As Byte()
      Dim list As New List(Of Byte)
      If value Is Nothing Then
        ' Uses the same -1 marker as strings, so ToObject returns Nothing without calling
        ' Deserialize.
        list.AddRange(BitConverter.GetBytes(-1))
      Else
        Dim sBytes() As Byte = SerializeTools.Serialize(value)
        list.AddRange(BitConverter.GetBytes(sBytes.Length))
        list.AddRange(sBytes)
      End If
      Return list.ToArray()
    End Function

    ''' <summary>
    ''' バイト配列から指定の値に変換します。
    ''' </summary>
    ''' <param name="bytes">バイト配列</param>
    ''' <param name="startIndex">開始位置</param>
    Public Shared Function ToBoolean(bytes As Byte(), ByRef startIndex As Integer) As Boolean
      Dim value As Boolean = False
      ' A Nothing buffer yields the default value and leaves the cursor where it was, and every
      ' reader below does the same. Reading past the end of the array raises the exception of the
      ' array or of BitConverter.
      If bytes IsNot Nothing Then
        ' Any nonzero byte reads as True.
        value = Convert.ToBoolean(bytes(startIndex))
        startIndex += 1
      End If
      Return value
    End Function

    ''' <summary>
    ''' バイト配列から指定の値に変換します。
    ''' </summary>
    ''' <param name="bytes">バイト配列</param>
    ''' <param name="startIndex">開始位置</param>
    Public Shared Function ToByte(bytes As Byte(), ByRef startIndex As Integer) As Byte
      Dim value As Byte = 0
      If bytes IsNot Nothing Then
        value = bytes(startIndex)
        startIndex += 1
      End If
      Return value
    End Function

    ''' <summary>
    ''' バイト配列から指定の値に変換します。
    ''' </summary>
    ''' <param name="bytes">バイト配列</param>
    ''' <param name="startIndex">開始位置</param>
    Public Shared Function ToDate(ByVal bytes As Byte(), ByRef startIndex As Integer) As Date
      Dim value As Date = Nothing
      If bytes IsNot Nothing Then
        value = DateTime.FromBinary(BitConverter.ToInt64(bytes, startIndex))
        ' Advances by 8, the size of the Int64 that ToBinary produced.
        startIndex += Marshal.SizeOf(GetType(Long))
      End If
      Return value
    End Function

    ''' <summary>
    ''' バイト配列から指定の値に変換します。
    ''' </summary>
    ''' <param name="bytes">バイト配列</param>
    ''' <param name="startIndex">開始位置</param>
    Public Shared Function ToShort(bytes As Byte(), ByRef startIndex As Integer) As Short
      Dim value As Short = 0
      If bytes IsNot Nothing Then
        value = BitConverter.ToInt16(bytes, startIndex)
        startIndex += Marshal.SizeOf(GetType(Short))
      End If
      Return value
    End Function

    ''' <summary>
    ''' バイト配列から指定の値に変換します。
    ''' </summary>
    ''' <param name="bytes">バイト配列</param>
    ''' <param name="startIndex">開始位置</param>
    Public Shared Function ToInteger(bytes As Byte(), ByRef startIndex As Integer) As Integer
      Dim value As Integer = 0
      If bytes IsNot Nothing Then
        value = BitConverter.ToInt32(bytes, startIndex)
        ' Advances by 4; ToString, ToColor and ToObject rely on this to step past their length
        ' field or ARGB field.
        startIndex += Marshal.SizeOf(GetType(Integer))
      End If
      Return value
    End Function

    ''' <summary>
    ''' バイト配列から指定の値に変換します。
    ''' </summary>
    ''' <param name="bytes">バイト配列</param>
    ''' <param name="startIndex">開始位置</param>
    Public Shared Function ToSingle(ByVal bytes As Byte(), ByRef startIndex As Integer) As Single
      Dim value As Single = 0
      If bytes IsNot Nothing Then
        value = BitConverter.ToSingle(bytes, startIndex)
        startIndex += Marshal.SizeOf(GetType(Single))
      End If
      Return value
    End Function

    ''' <summary>
    ''' バイト配列から指定の値に変換します。
    ''' </summary>
    ''' <param name="bytes">バイト配列</param>
    ''' <param name="startIndex">開始位置</param>
    Public Shared Function ToDouble(ByVal bytes As Byte(), ByRef startIndex As Integer) As Double
      Dim value As Double = 0
      If bytes IsNot Nothing Then
        value = BitConverter.ToDouble(bytes, startIndex)
        startIndex += Marshal.SizeOf(GetType(Double))
      End If
      Return value
    End Function

    ''' <summary>
    ''' バイト配列から指定の値に変換します。
    ''' </summary>
    ''' <param name="bytes">バイト配列</param>
    ''' <param name="startIndex">開始位置</param>
    Public Shared Function ToDecimal(ByVal bytes As Byte(), ByRef startIndex As Integer) As Decimal
      Dim value As Decimal = 0
      If bytes IsNot Nothing Then
        ' Mirrors ToBytes(Decimal): one length byte, then that many UTF-8 bytes.
        Dim length As Byte = bytes(startIndex)
        startIndex += 1
        ' The TryParse result is ignored. Text that fails to parse leaves value at 0, yet the
        ' cursor still moves past it.
        Decimal.TryParse(System.Text.Encoding.UTF8.GetString(bytes, startIndex, CType(length, Integer)), value)
        startIndex += length
      End If
      Return value
    End Function

    ''' <summary>
    ''' バイト配列から指定の値に変換します。
    ''' </summary>
    ''' <param name="bytes">バイト配列</param>
    ''' <param name="startIndex">開始位置</param>
    Public Shared Function ToString(bytes As Byte(), ByRef startIndex As Integer) As String
      Dim value As String = Nothing
      If bytes IsNot Nothing Then
        ' ToInteger has already moved the cursor past the 4-byte prefix, so the text starts at
        ' startIndex.
        Dim sLength As Integer = SerializeTools.ToInteger(bytes, startIndex)
        ' A prefix of -1 gives Nothing and 0 gives "", matching the two markers of
        ' ToBytes(String). In both cases only the prefix is consumed.
        If 0 <= sLength Then
          If sLength = 0 Then
            value = ""
          Else
            value = System.Text.Encoding.UTF8.GetString(bytes, startIndex, sLength)
            startIndex += sLength
          End If
        End If
      End If
      Return value
    End Function

    ''' <summary>
    ''' バイト配列から指定の値に変換します。
    ''' </summary>
    ''' <param name="bytes">バイト配列</param>
    ''' <param name="startIndex">開始位置</param>
    Public Shared Function ToColor(ByVal bytes As Byte(), ByRef startIndex As Integer) As Color
      Dim value As Color = Color.Empty
      If bytes IsNot Nothing Then
        Dim isNotEmpty As Byte = bytes(startIndex)
        startIndex += 1
        ' The flag is a Byte used as a condition, so any nonzero value counts as present, and only
        ' then are 4 more bytes read.
        If isNotEmpty Then
          ' FromArgb returns an unnamed color. A named color such as Color.Red therefore comes
          ' back with the same ARGB value but does not compare equal to the original.
          value = Color.FromArgb(SerializeTools.ToInteger(bytes, startIndex))
        End If
      End If
      Return value
    End Function

    ''' <summary>
    ''' バイト配列から指定の値に変換します。
    ''' </summary>
    ''' <param name="bytes">バイト配列</param>
    ''' <param name="startIndex">開始位置</param>
    Public Shared Function ToObject(bytes As Byte(), ByRef startIndex As Integer) As Object
      Dim value As Object = Nothing
      If bytes IsNot Nothing Then
        ' Reads the prefix written by ToBytes(Object); a negative length means Nothing and
        ' consumes just those 4 bytes.
        Dim sLength As Integer = SerializeTools.ToInteger(bytes, startIndex)
        If sLength < 0 Then
          value = Nothing
        Else
          ' The cursor then moves by the stored length, so the next field starts right after the
          ' serialized object.
          value = SerializeTools.Deserialize(bytes, startIndex, sLength)
          startIndex += sLength
        End If
      End If
      Return value
    End Function

  End Class

End Namespace
