''' <summary>
''' 角度や定数に関する静的関数を集めたユーティリティ関数群
''' </summary>
Public Class SdoMath

    ''' <summary>45度と360度をラジアンで表した値</summary>
    Public Const Degrees45 As Double = Math.PI / 4.0
    ''' <summary>
    ''' Equal to 2π, the upper bound that RepairRadians reduces into.
    ''' </summary>
    Public Const Degrees360 As Double = Math.PI * 2.0

    ''' <summary>
    ''' ラジアン角度を度数法に変換する。
    ''' </summary>
    ''' <param name="radians">変換するラジアン角度</param>
    ''' <returns>変換されたAngle度数</returns>
    Public Shared Function Degrees(ByVal radians As Double) As Double
        ' π/2 gives 90. π gives 180.
        Return radians * 180.0 / Math.PI
    End Function

    ''' <summary>
    ''' 度数法をラジアン角度に変換する。
    ''' </summary>
    ''' <param name="degrees">変換する度数角度</param>
    ''' <returns>変換されたラジアン角度</returns>
    Public Shared Function Radians(ByVal degrees As Double) As Double
        ' 90 gives π/2.
        Return degrees * Math.PI / 180.0
    End Function

    ''' <summary>
    ''' 度数法の数値を適正な範囲に整える
    ''' </summary>
    ''' <param name="degrees">変換する度数角度</param>
    ''' <returns>適正に変換された度数角度</returns>
    ''' <remarks>度数法の範囲は 0 から 359.999... の範囲になります。</remarks>
    Public Shared Function RepairDegrees(ByVal degrees As Double) As Double
        ' VB's Int rounds toward negative infinity, which brings negative values up as well as
        ' large values down. -90 gives Int(-0.25) = -1, so the result is 270. 725 gives 5, and 360
        ' gives 0.
        If (degrees < 0.0 OrElse degrees >= 360.0) Then
            degrees -= Int(degrees / 360.0) * 360.0
        End If
        Return degrees
    End Function

    ''' <summary>
    ''' ラジアン単位の角度を適正な範囲に整える
    ''' </summary>
    ''' <param name="radians">変換するラジアン単位の角度</param>
    ''' <returns>適正に変換されたラジアン単位の角度</returns>
    ''' <remarks>ラジアン単位の範囲は 0 から (2PI - 0.000...) の範囲になります。</remarks>
    Public Shared Function RepairRadians(ByVal radians As Double) As Double
        If (radians < 0.0 OrElse radians >= 2.0 * Math.PI) Then
            ' The same floor-based reduction into 0 to 2π. -π/2 becomes 3π/2.
            radians -= Int(radians / (2.0 * Math.PI)) * (2.0 * Math.PI)
        End If
        Return radians
    End Function

    ''' <summary>
    ''' アークタンジェント関数 (戻り値ラジアン)
    ''' </summary>
    ''' <param name="Y_f">Y座標</param>
    ''' <param name="X_f">X座標</param>
    ''' <returns>アークタンジェント値</returns>
    Public Shared Function Atan2(ByVal Y_f As Double, ByVal X_f As Double) As Double
        ' Takes Y first and returns a value in (-π, π]. The origin returns 0, and points on the Y
        ' axis return ±π/2.
        If (X_f = 0.0) Then
            If (Y_f = 0.0) Then
                Return 0.0
            Else
                Return Math.Sign(Y_f) * Math.PI / 2.0
            End If
        Else
            If (X_f < 0.0) Then
                If (Y_f = 0.0) Then
                    Return (Math.PI)
                Else
                    ' For negative X, adding or subtracting π moves the result into the left
                    ' half-plane. Y = 1, X = -1 gives π + atan(-1) = 3π/4. Y = -1, X = -1 gives
                    ' -3π/4.
                    Return (Math.Sign(Y_f) * Math.PI + Math.Atan(Y_f / X_f))
                End If
            Else
                Return (Math.Atan(Y_f / X_f))
            End If
        End If
    End Function

End Class
