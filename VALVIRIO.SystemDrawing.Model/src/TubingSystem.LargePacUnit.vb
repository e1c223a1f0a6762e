' Nested in the tubing system, LargePACunit holds the outdoor-unit data: a balance pipe size, the
' selected unit, and collections of units, tubes and branches that are all bound to the owning
' system.
Imports VALVIRIO.SystemDrawing.Model.GlobalModule

Partial Public Class TubingSystem
    Inherits DocumentDataCountKeyObjectItemBase(Of TubingSystems, TubingSystem)

    Partial Public Class LargePACunit
        Private _BalancePipeSize As Decimal

        Public Property BalancePipeSize As Decimal
            Get
                Return _BalancePipeSize
            End Get
            Set(value As Decimal)
                _BalancePipeSize = value
            End Set
        End Property

        ''' <summary>選択された室外機</summary>
        Public Property SetUnit As FixedOutdoorUnit
        Public Property Units As OutdoorUnits
        Public Property OuTubes As Tubes
        Public Property OuBranches As Branches

        ''' <summary>
        ''' ts must not be Nothing, because its Document is read. SetUnit stays Nothing and
        ''' BalancePipeSize stays 0 until a caller assigns them.
        ''' </summary>
        Public Sub New(ts As TubingSystem)
            Me.SetUnit = Nothing
            Me.Units = Nothing
            Me.OuTubes = Nothing
            Me.OuBranches = Nothing
            Me.BalancePipeSize = 0
            ' These replace the Nothing values set just above. Each collection receives both ts
            ' and its document.
            Me.Units = New OutdoorUnits(ts.Document, ts)
            Me.OuTubes = New Tubes(ts.Document, ts)
            Me.OuBranches = New Branches(ts.Document, ts)
        End Sub
    End Class

    ''' <summary>
    ''' A private pair of Double values, X and Y, for use inside TubingSystem.
    ''' </summary>
    Private Structure PointDouble
        Public X As Double
        Public Y As Double

        Public Sub New(x As Double, y As Double)
            Me.X = x
            Me.Y = y
        End Sub
    End Structure

End Class
