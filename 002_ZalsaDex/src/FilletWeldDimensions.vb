''' <summary>
''' Validates a fillet weld size against limits set by the thicknesses of the two joined parts. The
''' lower limit steps with the thinner part. The upper limit depends on whichever part is flagged as
''' the lap, and it is checked only for lap joints. Thicknesses and flags are set once in the
''' constructor. The parameterless constructor leaves both thicknesses at zero, which gives a 0.125
''' minimum and a zero maximum for the default lap joint.
''' </summary>
<Serializable>
Public Class FilletWeldDimensions

#Region "Fields"
    Private ReadOnly part1Thk As Double
    Private ReadOnly part2Thk As Double
    ''' <summary>
    ''' These defaults remain in force when the parameterless constructor is used.
    ''' </summary>
    Private ReadOnly IsLapJoint As Boolean = True 'Some Joints don't have a Lap. Default to preserve behavior
    Private ReadOnly part1IsLap As Boolean = True

#End Region

#Region "Properties"
    Private ReadOnly Property MinimumThk As Double
        Get
            Return Math.Min(part1Thk, part2Thk)
        End Get
    End Property
    Public ReadOnly Property MinimumSize As Double
        Get
            ' Boundaries are inclusive. Parts of 0.375 and 0.625 give a thinner part of 0.375, so
            ' the minimum is 0.1875; exactly 0.25 gives 0.125.
            Select Case MinimumThk

                Case Is <= 0.25
                    Return 0.125
                Case Is <= 0.5
                    Return 0.1875
                Case Is <= 0.75
                    Return 0.25
                Case Else
                    Return 0.3125

            End Select
        End Get
    End Property

    Public ReadOnly Property MaximumSize As Double
        Get
            ' A lap under 0.25 allows its full thickness, for example 0.1875 allows 0.1875.
            ' Thicker laps lose 0.0625, so 0.5 allows 0.4375.
            Dim lapThk As Double = If(part1IsLap, part1Thk, part2Thk)
            If lapThk < 0.25 Then
                Return lapThk
            Else
                Return lapThk - 0.0625
            End If
        End Get
    End Property
#End Region

#Region "Methods"
    Public Sub New()
    End Sub

    Public Sub New(_part1Thk As Double, _part2Thk As Double, _IsLapJoint As Boolean, Optional _Part1IsLap As Boolean = True)
        part1Thk = _part1Thk
        part2Thk = _part2Thk
        IsLapJoint = _IsLapJoint
        part1IsLap = _Part1IsLap
    End Sub

    Public Function FilletWeldAcceptable(FilletWeldSize As Double, Optional ByRef ValidationError As String = Nothing) As Boolean
        ' The minimum is tested first, so an undersized weld reports only that message.
        ' ValidationError is left untouched when the size passes.
        If FilletWeldSize < MinimumSize Then
            ValidationError = $"Thinner of two parts joined is {PublicUnits.Unit.Length.In_mm.SendStrToForm(MinimumThk, True, False)}, the current Fillet Weld Size of {PublicUnits.Unit.Length.In_mm.SendStrToForm(FilletWeldSize, True, False)} is below the Minimum Fillet Weld Size of {PublicUnits.Unit.Length.In_mm.SendStrToForm(MinimumSize, True, False)}, per AISC J2(2b)."
            Return False
        ElseIf IsLapJoint AndAlso FilletWeldSize > MaximumSize Then
            ValidationError = $"The Lap Joint Thickness is {PublicUnits.Unit.Length.In_mm.SendStrToForm(If(part1IsLap, part1Thk, part2Thk), True, False)}, the current Fillet Weld Size of {PublicUnits.Unit.Length.In_mm.SendStrToForm(FilletWeldSize, True, False)} is above the Maximum Fillet Weld Size of {PublicUnits.Unit.Length.In_mm.SendStrToForm(MaximumSize, True, False)}, per AISC J2(2b)."
            Return False
        Else
            Return True
        End If
    End Function

#End Region

End Class
