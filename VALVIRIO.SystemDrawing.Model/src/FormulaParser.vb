' Evaluates an arithmetic formula string after replacing each parameter marker with its numeric
' value. Evaluate rewrites the text and removes spaces, then starts a recursive descent through
' ParseExpression, ParseTerm, ParseFactor and ParseUnary. These share the text and a single
' cursor, _pos, which each level advances past what it consumes. Any parse exception, unread
' trailing text, NaN or infinity makes Evaluate return 0 with Success False.
Imports System.Globalization

''' <summary>
''' 実能力計算の式 (FormulaText) を計算する。
''' </summary>
Public Class FormulaParser

    ''' <summary>
    ''' 式の文字列を計算する。ParamChar の文字に続く番号 ($1, $2, ...) を Parameter の順に値で置き換え、
    ''' 四則演算・べき乗 (^)・括弧・単項の符号を計算する。失敗したときは Success が False で 0 を返す。
    ''' </summary>
    Public Class EVal

        Public Enum ParamTypes
            ''' <summary>パラメータを番号 (1 から) で指す</summary>
            SequenceType
        End Enum

        Public Property ParamType As ParamTypes = ParamTypes.SequenceType
        Public ReadOnly Property ParamChar As New List(Of String)
        Public ReadOnly Property Parameter As New List(Of Object)
        Public ReadOnly Property Success As Boolean
            Get
                Return _success
            End Get
        End Property

        Private _success As Boolean = False
        Private _text As String = ""
        Private _pos As Integer = 0

        Public Function Evaluate(ByVal formula As String) As Double
            _success = False
            If String.IsNullOrEmpty(formula) Then Return 0
            Dim text As String = formula
            For Each pc As String In ParamChar
                ' 大きい番号から置き換えるので $1 が $10 の一部を置き換えることはない
                For i As Integer = Parameter.Count To 1 Step -1
                    ' The value goes in parentheses so its sign survives the operators around it.
                    ' For example, "2^$1" with -1 becomes "2^(-1)" = 0.5. The "R" format lets the
                    ' number parse back unchanged. This conversion runs before the Try, so a
                    ' parameter that cannot be converted throws out of Evaluate.
                    text = text.Replace(pc & i.ToString(CultureInfo.InvariantCulture),
                                        "(" & Convert.ToDouble(Parameter(i - 1), CultureInfo.InvariantCulture).ToString("R", CultureInfo.InvariantCulture) & ")")
                Next
            Next
            ' Only spaces are removed, so the parsers never skip whitespace.
            _text = text.Replace(" ", "")
            _pos = 0
            Try
                Dim result As Double = ParseExpression()
                ' Trailing text is rejected: "2)" parses 2, stops with _pos 1 short of length 2,
                ' and gives 0.
                If _pos <> _text.Length OrElse Double.IsNaN(result) OrElse Double.IsInfinity(result) Then Return 0
                _success = True
                Return result
            Catch ex As Exception
                Return 0
            End Try
        End Function

        ' 式 = 項 { (+|-) 項 }
        Private Function ParseExpression() As Double
            Dim value As Double = ParseTerm()
            While _pos < _text.Length AndAlso (_text(_pos) = "+"c OrElse _text(_pos) = "-"c)
                Dim op As Char = _text(_pos)
                _pos += 1
                ' Operators are applied left to right: "8-3-2" gives 3, not 7.
                If op = "+"c Then value += ParseTerm() Else value -= ParseTerm()
            End While
            Return value
        End Function

        ' 項 = 因子 { (*|/) 因子 }
        Private Function ParseTerm() As Double
            Dim value As Double = ParseFactor()
            While _pos < _text.Length AndAlso (_text(_pos) = "*"c OrElse _text(_pos) = "/"c)
                Dim op As Char = _text(_pos)
                _pos += 1
                ' Dividing by zero yields infinity, which the check after parsing turns into 0.
                If op = "*"c Then value *= ParseFactor() Else value /= ParseFactor()
            End While
            Return value
        End Function

        ' 因子 = 単項 [ ^ 因子 ]  (べき乗は右結合)
        Private Function ParseFactor() As Double
            Dim value As Double = ParseUnary()
            If _pos < _text.Length AndAlso _text(_pos) = "^"c Then
                _pos += 1
                ' The recursion makes powers right-associative: "2^3^2" is 2^9 = 512. The sign
                ' binds tighter than ^, so "-2^2" gives 4.
                value = Math.Pow(value, ParseFactor())
            End If
            Return value
        End Function

        ' 単項 = (+|-) 単項 | ( 式 ) | 数値
        Private Function ParseUnary() As Double
            ' An operand expected at the end of the text, as in "3+", throws and yields 0.
            If _pos >= _text.Length Then Throw New FormatException()
            Select Case _text(_pos)
                Case "+"c
                    _pos += 1
                    Return ParseUnary()
                Case "-"c
                    _pos += 1
                    Return -ParseUnary()
                Case "("c
                    _pos += 1
                    Dim value As Double = ParseExpression()
                    If _pos >= _text.Length OrElse _text(_pos) <> ")"c Then Throw New FormatException()
                    _pos += 1
                    Return value
            End Select
            Dim start As Integer = _pos
            ' E is taken only after a digit has started, and a sign only right after E, so "1e-3"
            ' stays one number. An empty span, as in "*2", makes Double.Parse throw.
            While _pos < _text.Length AndAlso (Char.IsDigit(_text(_pos)) OrElse _text(_pos) = "."c OrElse
                    ((_text(_pos) = "E"c OrElse _text(_pos) = "e"c) AndAlso _pos > start) OrElse
                    ((_text(_pos) = "+"c OrElse _text(_pos) = "-"c) AndAlso _pos > start AndAlso (_text(_pos - 1) = "E"c OrElse _text(_pos - 1) = "e"c)))
                _pos += 1
            End While
            Return Double.Parse(_text.Substring(start, _pos - start), NumberStyles.Float, CultureInfo.InvariantCulture)
        End Function

    End Class

End Class
