' Holds a response spectrum as period/acceleration points and runs a response spectrum analysis on
' a finite element model. Validate checks the points, Generate_Output reports them, and RespSpect
' combines the modal results over the beam nodes. RespSpect reads accelerations from this
' collection through FindResponse, rebuilds the two seismic load collections, and returns report
' tables. The point list, the load collections and VerticalAccel are state shared by these
' methods, so the spectrum should be valid before RespSpect runs.
Imports MathNet.Numerics.LinearAlgebra

<Serializable>
Public Class ClsEQ_Response_Collection
    Inherits WPFNotificationsCollectionBase(Of ClsEQ_Response)
    Implements IUserInputs

    ''' <summary>
    ''' Cleared and refilled by each RespSpect call with one uniform load per element, from the
    ''' factored SRSS shear.
    ''' </summary>
    Property SeismicLoads As New ClsMembJointLoad_Collection
    ''' <summary>
    ''' Cleared and refilled by each RespSpect call with one joint load per node, equal to
    ''' VerticalAccel times the node weight.
    ''' </summary>
    Property SeismicLoadsVertical As New ClsMembJointLoad_Collection

    Public Property Fac_Live As Double 'If Live Loads are Included with Damping Response Spectrum, this factor should be >0.0
    Public Property Fac_Oper As Double 'Does Not Apply to Seismic Loads
    Public Property VerticalAccel As Double 'as fraction of gravity


    ''' <summary>
    ''' When True, the constructor seeds the two end points and Validate requires the last period to
    ''' be 9.0E+99.
    ''' </summary>
    Private Property UseFullSpectrum As Boolean
    Private Property EnablePeriod As Boolean

    ''' <summary>
    ''' Leaves the collection empty and UseFullSpectrum False. A call with no arguments binds here
    ''' rather than to the optional-parameter overload, so no default points are added.
    ''' </summary>
    Sub New()

    End Sub
    ''' <summary>
    ''' Clears the horizontal loads and, with the full spectrum, seeds the end points so the first
    ''' validation passes.
    ''' </summary>
    Sub New(Optional _UseFullSpectrum As Boolean = True, Optional _EnablePeriod As Boolean = True)

        SeismicLoads.Clear()
        UseFullSpectrum = _UseFullSpectrum
        EnablePeriod = _EnablePeriod
        If UseFullSpectrum Then InitialSetup()

    End Sub
    ''' <summary>
    ''' The end points (0, 0) and (9.0E+99, 0) satisfy both endpoint rules in Validate and give
    ''' FindResponse a bracket for any period above zero.
    ''' </summary>
    Private Sub InitialSetup()
        Add(0.0, 0.0) 'so not blank first time
        Add(9.0E+99, 0.0) 'Don't have to set fixed base if acceleration =0

    End Sub
    Overloads Sub Add(_Period As Double, _Acceleration As Double)
        MyBase.Add(New ClsEQ_Response(_Period, _Acceleration, True))
    End Sub
    ''' <summary>
    ''' Clears old errors first, so every run reports only the current state of the points.
    ''' </summary>
    Overrides Sub Validate()
        ClearErrorsAll()
        ClearSubCollectionErrorsAll()

        ' With ValidationGlobal set, this only re-enables validation and skips all checks and
        ' notifications.
        If ValidationGlobal Then DisableValidation = False : Exit Sub

        ' Validate2Items flags a period that does not rise above the one before it, so the points
        ' must be strictly ascending.
        ZalsaDex.ElevationHelper.ValidateListNext(Me, "Period", AddressOf Validate2Items)

        ' At least two points are needed, or FindResponse has no interval to search.
        If Me.Count < 2 Then AddError("Count", "A Minimum of 2 Periods are Required", "")
        If Me.Count >= 1 Then If (Items.First().Period.IsNotZero) Then Items.First().AddCollectionError("Period", "The First period must equal 0", Severity.Error)
        ' The last-period rule allows a tolerance of 0.01 and applies only with UseFullSpectrum.
        If Me.Count >= 2 Then If Items.Last().Period.IsNotEqual(9.0E+99, 0.01) Then If UseFullSpectrum Then Items.Last().AddCollectionError("Period", "The Last period must equal 9.0E+99", Severity.Error)

        RaisePropertyChanged("SaveEnabled")
        RaisePropertyChanged("SaveToolTips")

    End Sub
    ''' <summary>
    ''' Attaches the error to the later item, and its message quotes the earlier period as the lower
    ''' limit.
    ''' </summary>
    Private Overloads Sub Validate2Items(Current As ClsEQ_Response, Other As ClsEQ_Response, propertyName As String)
        If Current.Period >= Other.Period Then Other.AddCollectionError(propertyName, $"The Periods must be entered in ascending order, so this period must be > {Unit.None.Places2.SendStrToForm(Current.Period, True, True)}", Severity.Error)
    End Sub

    ''' <summary>
    ''' A null prefix is read as an empty string. If the collection is empty afterward, it is
    ''' reseeded with the two default points.
    ''' </summary>
    Public Overloads Sub FileIO(prefix As String)
        FileIOCollection(Me, If(prefix, ""), "Count", ".", 0)
        If Me.Count = 0 Then InitialSetup() 'in case we switched to the bf
    End Sub

    ''' <summary>
    ''' Builds a one-table report of the spectrum points in their stored order.
    ''' </summary>
    Function Generate_Output() As ClsOutput_Collection
        Dim _Period As New List(Of Object)
        Dim _Accel As New List(Of Object)
        Dim i As Integer

        For i = 0 To Count - 1
            With Item(i)
                _Period.Add(.Period)
                _Accel.Add(.Acceleration)
            End With
        Next

        ' A period above 9999, such as the 9.0E+99 end point, switches the period column to
        ' scientific format so it stays readable.
        Dim period_units = If(_Period.Max > 9999, Unit.Scientific.Places3, Unit.Time.Seconds)


        Dim table As New Reports.Add.ClsTableData(Me, 1, "Spectrum", Nothing, "", False, False, True)
        table.Cols.AddCol("Period", "(s)", period_units, 2, 1, _Period, "ENGLISH", "ENGLISH")
        table.Cols.AddCol("Acceleration", "", Unit.Acceleration.Gs, 2, 1, _Accel, "ENGLISH", "ENGLISH")
        Return table.Output(Nothing, True)

    End Function

    ''' <summary>
    ''' Works in pounds and inches. A first pass finds modal properties from the node weights and
    ''' mode shapes. A second pass finds modal node forces from the spectrum, and a third combines
    ''' their cumulative sums by SRSS. Factor scales the resulting shears and loads.
    ''' </summary>
    Function RespSpect(FEA As ClsRisFEA, Optional Factor As Double = 1.0) As ClsOutput_Collection

        'A response spectrum analysis
        Dim Output As New ClsOutput_Collection

        SeismicLoads.Clear()
        SeismicLoadsVertical.Clear()

        ' Returns Nothing rather than an empty report when there are no elements or modes. The
        ' load collections stay cleared in that case.
        If FEA.RisElems.Count = 0 Or FEA.DynModes.Count = 0 Then Return Nothing


        ' One row per node (elements + 1) and one column per mode, holding the modal lateral force
        ' at each node.
        Dim VertLoadGQL As Matrix(Of Double) = Matrix(Of Double).Build.Dense(FEA.RisElems.Count + 1, FEA.DynModes.Count)

        Dim ElevCount As Integer = FEA.RisElems.Count
        Dim ModeCount As Integer = FEA.DynModes.Count

        Dim TotalWeight_lbs As Double = 0.0

        Dim spec_accel_gs As Double
        Dim Spec_Accel_inpsec As Double

        Dim Masses_Lb As New List(Of Object) 'this is just used for the output table
        Dim Participation_Factors As New List(Of Object)
        Dim numerator As New List(Of Object)
        Dim denominator As New List(Of Object)
        Dim GQMoment As New List(Of Object)
        Dim Heights As New List(Of Object)
        Dim NormMasses_Lb As New List(Of Double)
        Dim Heights_In As New List(Of Double)

        ' First pass: for each mode, sums W·φ, W·φ² and W·φ·h over all nodes.
        For i = 0 To FEA.DynModes.Count - 1
            Dim mode As ClsDynMode = FEA.DynModes(i)

            TotalWeight_lbs = 0.0
            Dim Sum As Double = 0.0
            Dim Sum2 As Double = 0.0
            Dim Sum3 As Double = 0.0

            ' Runs to RisElems.Count inclusive, so there is one more node than elements.
            ' NormalizedModeShapeList must hold at least that many entries.
            For j As Integer = 0 To FEA.RisElems.Count
                Dim Elev As Double
                Dim ModeValue As Double
                Dim Weight As Double

                ' The extra last node has no element, so its elevation is taken as 0.0.
                Elev = If(j <= FEA.RisElems.Count - 1, FEA.RisElems(j).Elevation, 0.0)
                ModeValue = mode.NormalizedModeShapeList(j)

                'Weight for the first mode
                If i = 0 Then

                    Heights_In.Add(Elev)

                    'if the joint elevation coincides with node#2 of a member, this joint mass is already included for the member length.
                    'Therefore, we need to just use member mass.  But if the joint mass is not at the end of member, then we need to use the effective joint mass
                    If j <= FEA.RisElems.Count - 1 Then 'This node is only at an intermediate joint
                        ' Element j maps to joint j+1 in the mass lookup, and the last node maps
                        ' to joint ElevCount+1.
                        Weight = FEA.Masses.EffJointMass_lb(j + 1, FEA.Members, FEA.Joints)
                    Else 'This node is the last node of the elem beam model.  There is no such thing as a joint mass here.  We simply have the effect of the half of the area that tributes to the last joint.
                        Weight = FEA.Masses.EffJointMass_lb(ElevCount + 1, FEA.Members, FEA.Joints)

                    End If

                    NormMasses_Lb.Add(Weight)
                Else
                    ' Weights are found only during mode 0 and reused from NormMasses_Lb for later
                    ' modes, so every mode uses the same node weights.
                    Weight = NormMasses_Lb(j)
                End If
                Sum += Weight * ModeValue
                Sum2 += Weight * ModeValue ^ 2
                Sum3 += Weight * ModeValue * Elev * 12.0 'Elev must be convered to inches
                ' Reset for each mode over the same weights, so after the loop it is the total
                ' weight, which later divides the modal masses.
                TotalWeight_lbs += Weight

            Next

            numerator.Add(Sum)
            denominator.Add(Sum2)
            GQMoment.Add(Sum3)

            ' Participation factor Γ = ΣWφ / ΣWφ². Example: weights 100 and 100 with φ = 1 and 0.5
            ' give 150/125 = 1.2.
            Dim Calc_Participation_Factor As Double = Sum / Sum2
            Participation_Factors.Add(Calc_Participation_Factor)

            ' Effective modal weight Γ·ΣWφ. In the example this is 1.2 × 150 = 180 of the 200
            ' total, a mass participation of 0.9.
            Masses_Lb.Add(Calc_Participation_Factor * Sum)

            ' Modal height in inches, the W·φ-weighted mean elevation. It is divided by 12 when
            ' reported.
            Heights.Add(Sum3 / Sum)

        Next


        'Now we must calculate the force on each node for all modes

        Dim ModeDisplacementSRSS As New List(Of Object)
        Dim ModeDisplacement As New List(Of Object)
        Dim ModeAccelGs As New List(Of Object)
        Dim ModeAccelInSec As New List(Of Object)
        Dim ModeFreqRadsec As New List(Of Object)

        ' Second pass: looks up each mode's spectral acceleration and converts it to node forces
        ' and displacements.
        For i = 0 To FEA.DynModes.Count - 1
            Dim mode As ClsDynMode = FEA.DynModes(i) 'Uses Units in Inches for Force for Calc, sets to default later for reporting
            If i = 0 Then
                For n = 0 To ElevCount
                    ModeDisplacementSRSS.Add(0)
                Next

            End If

            ' The mode period is 1/frequency. FindResponse returns 0 for a period outside the
            ' spectrum's intervals.
            spec_accel_gs = FindResponse(1 / mode.Frequency)
            Spec_Accel_inpsec = (spec_accel_gs * 386.4) '   convert Accel to inches/sec^2

            Dim ModeCircularFrequencyRadPerSec = 2 * Math.PI * mode.Frequency

            'Output
            ModeAccelGs.Add(FindResponse(1.0 / mode.Frequency)) 'FindResponse takes the period as a Single
            ModeAccelInSec.Add(Spec_Accel_inpsec)
            ModeFreqRadsec.Add(ModeCircularFrequencyRadPerSec)

            Dim M_G As Single = 0.0 'damped modal force
            'Calculate elastic modal force using other data from this modal analysis

            For k = 0 To ElevCount
                ' Converts back to gs, so this equals spec_accel_gs.
                Dim Accel_Factor = Spec_Accel_inpsec / 386.4
                Dim ModeValue = mode.NormalizedModeShapeList(k)

                Dim Modal_Part_factor = CDbl(Participation_Factors(i))
                ' Modal displacement in inches, Γ·φ·Sa/ω².
                Dim K_Displacement As Double = (Modal_Part_factor / ModeCircularFrequencyRadPerSec ^ 2) * ModeValue * Spec_Accel_inpsec

                ModeDisplacement.Add(K_Displacement)

                ModeDisplacementSRSS(k) += K_Displacement ^ 2 'Mass is Included in Participation Factor for SRSS

                Dim Nodal_Mass As Double = NormMasses_Lb(k)

                ' Modal node force in pounds, Γ·φ·(Sa in g)·W.
                VertLoadGQL(k, i) = Modal_Part_factor * ModeValue * Accel_Factor * Nodal_Mass

            Next

        Next


        Dim Ordinate(ElevCount + 1) As Double
        Dim T_Sum(ElevCount + 1, ModeCount) As Double

        'Sum the column vectors
        For Q = 0 To ModeCount - 1 'outer-loop is to gather the load

            ' T_Sum(p, Q) is the sum of mode Q's node forces from node 0 up to node p. Ordinate(p)
            ' adds the squares of these sums over all modes.
            For p = 0 To ElevCount

                For n = 0 To p
                    T_Sum(p, Q) += VertLoadGQL(n, Q)

                Next
                ' Example: cumulative sums of 30 and 40 at a node from two modes give 900 + 1600 =
                ' 2500, which becomes 50 after the square root.
                Ordinate(p) += T_Sum(p, Q) ^ 2
            Next

        Next
        'Now take the square root of each value

        Dim EQ_ShearForce As New List(Of Double)
        Dim EQ_ShearForce_Factor As New List(Of Double)
        Dim EQ_ShearForce_Factored As New List(Of Double)
        Dim EQ_VerticalLoad As New List(Of Double)

        For i = 0 To ElevCount

            Dim mem As ClsMemb = If(i < ElevCount, FEA.Members(i), Nothing)

            ' Takes the root in place. The next iteration's difference then reads the
            ' already-rooted Ordinate(i-1), so this step must come first.
            Ordinate(i) ^= 0.5

            ' Declared Single, so the shear loses precision compared with the Double ordinates.
            Dim Shear As Single

            If i = 0 Then

                Shear = Ordinate(i)

            Else

                ' Element shear is the rise in SRSS cumulative force from the previous node.
                ' Example: ordinates 50 and 80 give 30.
                Shear = Ordinate(i) - Ordinate(i - 1)

            End If

            If i < ElevCount Then

                'Output
                EQ_ShearForce.Add(Shear)
                EQ_ShearForce_Factor.Add(Factor)
                EQ_ShearForce_Factored.Add(Shear * Factor)

                'Vertical acceleration applies to each and every part of the structure
                Dim SeismicLoad As Double = Shear * Factor
                ' Spreads the factored shear evenly over the member length in inches. FEA.Members
                ' must be indexed in the same order as the elements.
                Dim LoadMembJimt = SeismicLoad / mem.L.Inches
                SeismicLoads.AddMembUni_lb_per_in("Seismic Load Memb # " & mem.Num.ToString, mem.Num, LoadMembJimt, "Seismic")


                ' The vertical load goes on the member's start joint and is not multiplied by
                ' Factor.
                Dim SeismicVerticalLoad = VerticalAccel * NormMasses_Lb(i) '(units)
                EQ_VerticalLoad.Add(SeismicVerticalLoad)
                Dim SeismicVertNodeNum As Integer = mem.JointStart.Num
                SeismicLoadsVertical.AddJointLd("Seismic Vertical Load Memb # " & SeismicVertNodeNum.ToString, SeismicVertNodeNum, SeismicVerticalLoad, "Seismic Vertical")

            Else
                EQ_ShearForce.Add(0.0)
                EQ_ShearForce_Factor.Add(Factor)
                EQ_ShearForce_Factored.Add(0.0)
                ' The last node has no member of its own, so its vertical load goes on the end
                ' joint of the last member.
                Dim mem2 As ClsMemb = FEA.Members(i - 1)
                Dim SeismicVerticalLoad2 = VerticalAccel * NormMasses_Lb(i) 'vertical seismic acceleration magnitude * the last mode mass
                EQ_VerticalLoad.Add(SeismicVerticalLoad2)
                Dim SeismicVertNodeNum2 As Integer = mem2.JointEnd.Num
                SeismicLoadsVertical.AddJointLd("Seismic Vertical Load Memb # " & SeismicVertNodeNum2.ToString, SeismicVertNodeNum2, SeismicVerticalLoad2, "Seismic Vertical")
            End If

        Next 'i

        'Take the square root of the summed squared displacements
        For i As Integer = 0 To ElevCount
            ModeDisplacementSRSS(i) ^= 0.5
        Next

        Dim ModeFreq As New List(Of Object)
        Dim ModePeriod As New List(Of Object)
        Dim ModalHeights As New List(Of Object)
        Dim MassParticipation As New List(Of Double)
        Dim ModeNum As New List(Of Integer)

        For i = 0 To FEA.DynModes.Count - 1
            Dim mode As ClsDynMode = FEA.DynModes(i)
            ModeNum.Add(i + 1)
            ModeFreq.Add(mode.Frequency)
            ModalHeights.Add(Heights(i) / 12) 'inches to feet
            ' Divides each modal mass by the total weight from the first pass.
            MassParticipation.Add(Masses_Lb(i) / TotalWeight_lbs)
            ModePeriod.Add(mode.Period())
        Next
        ' Summed over the modes considered only. The note shows it as a percentage.
        Dim TotalMassParicipationSingle As Single = MassParticipation.Sum 'For Total Row, this will be a float and not stored in list

        Dim Table = New ZalsaDex.Reports.Add.ClsTableData(Me, 0, "Response Spectrum Analysis", Nothing, "", False, True, True)
        Table.Cols.AddInteger(ModeNum, "Mode", "Num")
        Table.Cols.AddCol("Freq", "", Unit.Dynamic.Hz, ModeFreq)
        Table.Cols.AddCol("Circ", "Freq", Unit.Velocity.RadPerSec, ModeFreqRadsec)
        Table.Cols.AddCol("Period", "", Unit.Dynamic.Period, ModePeriod)
        Table.Cols.AddCol("Participation", "Factor", Unit.None.Places3, Participation_Factors)
        Table.Cols.AddCol("Acceleration", "", Unit.Acceleration.Gs, ModeAccelGs)
        Table.Cols.AddCol("Modal", "Mass", Unit.Weight.Lb_Kg.Places0, Masses_Lb)
        Table.Cols.AddCol("Modal", "Ht", Unit.Length.Ft_m_3places, ModalHeights)
        Table.Cols.AddDouble("Mass", "Participation", Unit.None.Places3, MassParticipation)
        Table.Notes.AddLine($"Total Mass Participation for All Modes Considered is {ValretroRTB.FmtStr((TotalMassParicipationSingle * 100.0F), 3, 1)}% {Environment.NewLine}")

        Output.Add(Table.Output(Nothing, True))

        Table = Nothing


        '*********************************************
        'Report On Mode Shapes

        Dim ModeShapesTable = New ZalsaDex.Reports.Add.ClsTableData(Me, 1, "Mode Shapes", "Response Spectrum - Normalized Mode Shapes", "", False, True, True)
        ' The last node's elevation is 0.0 here, as set during the first pass.
        ModeShapesTable.Cols.AddDouble("Elev", "", Unit.Elevation.Places3, Heights_In)
        ModeShapesTable.Cols.AddDouble("Mass", "", Unit.Weight.Lb_Kg.Places0, NormMasses_Lb)

        For i = 0 To ModeCount - 1
            Dim mode = FEA.DynModes(i)
            Dim ModeList = mode.NormalizedModeShapeList 'add so not a function

            ModeShapesTable.Cols.AddDouble("Mode", Str(i + 1), Unit.None.Places3, ModeList)

        Next


        Output.Add(ModeShapesTable.Output(Nothing, True))

        ModeShapesTable = Nothing

        '****************************

        NormMasses_Lb.Add(NormMasses_Lb.Sum)
        Dim elevs_objects = Extensions.ToListOfObject(Heights_In)

        ' This is the same list object as NormMasses_Lb, so removing the last entry undoes the
        ' total added just before it. The Static Shear table then gets one weight per node.
        Dim load_Lbs_double As List(Of Double) = NormMasses_Lb
        load_Lbs_double.RemoveAt(NormMasses_Lb.Count - 1)

        Dim StaticShearTable = New ZalsaDex.Reports.Add.ClsTableData(Me, 1, "Static Shear Loads", "Response Spectrum - Static Shear Loads", "", False, True, True)
        StaticShearTable.Cols.AddCol("Elev", "", Unit.Elevation.Places3, elevs_objects)
        StaticShearTable.Cols.AddDouble("Mass", "", Unit.Weight.Lb_Kg.Places0, NormMasses_Lb)
        For i = 0 To ModeCount - 1

            Dim TempCol As New List(Of Object)

            For m = 0 To ElevCount
                TempCol.Add(T_Sum(m, i))
            Next

            StaticShearTable.Cols.AddCol("Mode", "# " & Str(i + 1), Unit.Weight.Lb_Kg.Places0, TempCol)

        Next

        StaticShearTable.Cols.AddDouble("SRSS", "Shear", Unit.Force.Lb_N, EQ_ShearForce)
        StaticShearTable.Cols.AddDouble("Factor", "", Unit.None.Places3, EQ_ShearForce_Factor)
        StaticShearTable.Cols.AddDouble("SRSS Factored", "Shear", Unit.Force.Lb_N, EQ_ShearForce_Factored)


        ' The SRSS cumulative column is scaled by Factor, to match the factored shear column.
        Dim OrdinateAlt As List(Of Double) = ValretroFunctions.ArrayToList(Ordinate, ElevCount + 1, 0)
        OrdinateAlt = List_Factor(OrdinateAlt, Factor)
        StaticShearTable.Cols.AddDouble("SRSS", "Cumulative", Unit.Force.Lb_N, OrdinateAlt)


        Output.Add(StaticShearTable.Output(Nothing, True))

        StaticShearTable = Nothing
        ' Adds a Total row to the elevations, vertical loads and weights for the vertical load
        ' table only.
        elevs_objects.Add("Total")
        EQ_VerticalLoad.Add(EQ_VerticalLoad.Sum)
        NormMasses_Lb.Add(NormMasses_Lb.Sum)

        Dim VerticalLoadDueVertAccel = New ZalsaDex.Reports.Add.ClsTableData(Me, 1, "Static Vertical Loads", "Response Spectrum - Vertical Load due to Vertical Acceleration", "", True, True, True)
        VerticalLoadDueVertAccel.Cols.AddCol("Elev", "", Unit.Elevation.Places3, elevs_objects)
        VerticalLoadDueVertAccel.Cols.AddDouble("Mass", "", Unit.Weight.Lb_Kg.Places0, NormMasses_Lb)
        VerticalLoadDueVertAccel.Cols.AddDouble("Weight", "", Unit.Force.Lb_N, NormMasses_Lb)
        VerticalLoadDueVertAccel.Cols.AddDouble("Vertical", "Load", Unit.Force.Lb_N, EQ_VerticalLoad)
        Output.Add(VerticalLoadDueVertAccel.Output(Nothing, True))

        VerticalLoadDueVertAccel = Nothing


        Return Output

    End Function

    ''' <summary>
    ''' Searches the intervals in order for the one with previous period &lt; Period ≤ next period,
    ''' then interpolates the accelerations of those two points. A period of exactly 0, or one past
    ''' the last point, matches nothing, and the function returns 0.
    ''' </summary>
    Function FindResponse(ByRef Period As Single) As Single
        For i As Integer = 0 To Count - 2
            Dim ThisPeriod = Item(i)
            Dim NextPeriod = Item(i + 1)
            ' The lower bound is excluded, so a period equal to an interior point matches the
            ' interval that ends at that point.
            If Period <= NextPeriod.Period And Period > ThisPeriod.Period Then
                Return Interpolate_LinLin(ThisPeriod.Period, Period, NextPeriod.Period, ThisPeriod.Acceleration, NextPeriod.Acceleration, True)
            End If
        Next
    End Function

End Class
