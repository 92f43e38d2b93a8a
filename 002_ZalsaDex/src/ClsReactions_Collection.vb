' Stores reaction records keyed by support joint, load number and solver iteration, and turns them
' into report tables and summation check values. Lookups filter records by joint and load, then
' either return one record or merge several into a fresh ClsReactions through Add_To; the maximum,
' summary and table methods are built on those lookups. Iteration numbers run through the whole
' class: Add gives a record the next iteration for its joint/load pair when none is passed,
' Max_Iterations finds the highest stored, and Force_Sum, Summation_Forces and Add_All_Iterations
' select or merge by it. Report methods take load descriptions and support lists from a ClsRisFEA,
' convert pounds to kips and pound-inches to kip-feet, and pass value lists to ClsTableData to
' build ClsOutput_Collection output.
Imports ZalsaDex.Reports.Add

''' <summary>
''' This is a collecton of reaction information at each support point (JointNum), this includes
''' any vertical, lateral, and overturning loading (moment) due to wind, snow, seismic, etc... 
''' </summary>
''' <remarks></remarks>

<Serializable()>
Public Class ClsReactions_Collection
    Inherits ParentCollection(Of ClsReactions)


    ''' <summary>
    ''' Returns the first record, in collection order, whose joint and load match and whose
    ''' iteration matches; an Iteration of 0 accepts any iteration. When nothing matches, it returns
    ''' a new empty ClsReactions rather than Nothing, so callers can read Fx, Fy and the rest
    ''' without a null check.
    ''' </summary>
    Public Function Find_Reactions(JointNum As Integer, LoadNum As Integer, Optional ByVal Iteration As Integer = 0) As ClsReactions

        For Each Item As ClsReactions In (From Reactions1 In Me Where Reactions1.JointNum = JointNum And
                                                    Reactions1.LoadNum = LoadNum)
            ' With Iteration 0 the first matching record is returned, whatever its iteration
            ' number. For example, if iterations 1, 2 and 3 are stored for joint 5 and load 2, the
            ' one added first comes back.
            If Iteration = 0 Or Iteration = Item.Iteration Then Return Item
        Next

        Return New ClsReactions

    End Function


    ''' <summary>
    ''' Merges every record whose joint is in JointNumList and whose load matches into one new
    ''' ClsReactions through Add_To. This gives a single result for a support that restrains several
    ''' joints.
    ''' </summary>
    Public Function Find_Reactions(JointNumList As List(Of Integer), LoadNum As Integer, Optional ByVal Iteration As Integer = 0) As ClsReactions

        Dim Rtn As New ClsReactions
        For Each Item As ClsReactions In (From Reactions1 In Me Where Reactions1.JointNum.In(JointNumList) And
                                                    Reactions1.LoadNum = LoadNum)
            ' With Iteration 0 no record is filtered out, so every stored iteration for those
            ' joints is merged into Rtn, not just one. An empty list or no matches returns the
            ' empty ClsReactions created above.
            If Iteration = 0 Or Iteration = Item.Iteration Then
                Rtn.Add_To(Item)
            End If
        Next

        Return Rtn

    End Function

    ''' <summary>
    ''' Produces one merged ClsReactions per load whose PrimaryLoad is False, covering every joint
    ''' in Support.RestraintJointNumbers. The output has the same order and count as those LoadInfo
    ''' entries.
    ''' </summary>
    Public Function ReactionsBySupportForAllCombos(Support As ClsSupport, FEA As ClsRisFEA) As List(Of ClsReactions)

        Dim Rtn As New List(Of ClsReactions)

        For Each Item As FEA_LoadInfo.ClsLoadInfo In FEA.LoadInfo.Where(Function(x) x.PrimaryLoad = False)
            Dim RctInfo As New ClsReactions
            ' No iteration filter is applied here, so every stored iteration for the support's
            ' joints and this load is merged into RctInfo.
            For Each Reaction In Me.Where(Function(Reactions1) Reactions1.JointNum.In(Support.RestraintJointNumbers) AndAlso Reactions1.LoadNum = Item.LoadNum)
                RctInfo.Add_To(Reaction)
            Next
            ' Added even when no reaction matched. A combination with no records therefore adds an
            ' empty ClsReactions, which still takes part in the maximum searches that follow.
            Rtn.Add(RctInfo)
        Next

        ReactionsBySupportForAllCombos = Rtn

    End Function

    Private Function List_Unique_JointNums() As List(Of Integer)
        ' Sorted ascending and distinct, so Add_All_Iterations visits each joint once and in a
        ' fixed order.
        Return (From Reactions1 In Me Select Reactions1.JointNum).Distinct.OrderBy(Function(x) x).ToList
    End Function

    ''' <summary>
    ''' Uplift is upward Fy, which is positive under the sign rule stated in Notes, taken across all
    ''' combinations for this support.
    ''' </summary>
    Private Function Find_Max_Uplift1(Support As ClsSupport, FEA As ClsRisFEA) As Double

        Dim ReactionsList As List(Of ClsReactions) = ReactionsBySupportForAllCombos(Support, FEA)
        ' Value is in pounds; Summary_Max divides by 1000 to report kips.
        Return ReactionsList.MaxAtLeast(Function(reactions) reactions.Fy.Pounds.Value, 0.0)

    End Function

    ''' <summary>
    ''' Vertical is downward load, which is negative Fy. MinAtMost therefore searches for the most
    ''' negative value, matching the "Largest negative" note that Summary_Max prints.
    ''' </summary>
    Private Function Find_Max_Vertical1(Support As ClsSupport, FEA As ClsRisFEA) As Double

        Dim ReactionsList As List(Of ClsReactions) = ReactionsBySupportForAllCombos(Support, FEA)
        Return ReactionsList.MinAtMost(Function(reactions) reactions.Fy.Pounds.Value, 0.0)

    End Function

    ''' <summary>
    ''' Shear is the horizontal resultant of Fx and Fz, so it does not depend on direction. For
    ''' example, Fx = 3000 lb and Fz = 4000 lb give 5000 lb.
    ''' </summary>
    Private Function Find_Max_Shear1(Support As ClsSupport, FEA As ClsRisFEA) As Double

        Dim ReactionsList As List(Of ClsReactions) = ReactionsBySupportForAllCombos(Support, FEA)
        Return ReactionsList.MaxAtLeast(Function(Reactions) (Reactions.Fx.Pounds.Value ^ 2 + Reactions.Fz.Pounds.Value ^ 2) ^ 0.5, 0.0)

    End Function

    ''' <summary>
    ''' Overturning moment is the resultant of Mx and Mz in pound-inches. For example, 36000 and
    ''' 48000 give 60000 lb-in, which Summary_Max reports as 5 kft.
    ''' </summary>
    Public Function Find_Max_Moment1(Support As ClsSupport, FEA As ClsRisFEA) As Double

        Dim ReactionsList As List(Of ClsReactions) = ReactionsBySupportForAllCombos(Support, FEA)
        Return ReactionsList.MaxAtLeast(Function(Reactions) (Reactions.Mx.PoundInch.Value ^ 2 + Reactions.Mz.PoundInch.Value ^ 2) ^ 0.5, 0.0)

    End Function

    ''' <summary>
    ''' Torsion is about the vertical Y axis, so its sign is dropped and only the magnitude of My is
    ''' compared.
    ''' </summary>
    Private Function Find_Max_Torsion1(Support As ClsSupport, FEA As ClsRisFEA) As Double

        Dim ReactionsList As List(Of ClsReactions) = ReactionsBySupportForAllCombos(Support, FEA)
        Return ReactionsList.MaxAtLeast(Function(Reactions) Math.Abs(Reactions.My.PoundInch.Value), 0.0)

    End Function

    ''' <summary>
    ''' Builds the legend text that goes before the support loading tables. The guy-wire notes 5 and
    ''' 6 are added only when Numguys is greater than zero.
    ''' </summary>
    Public Function Notes(Numguys As Integer) As ClsOutput_Collection

        Dim Rtn As New ClsOutput_Collection
        With Rtn
            .AddBlank()
            .AddHdr(0, "Support Loading Notes", "Support Loading Notes", "These notes apply to the support loading data which follows", "Neutral")
            .AddBlank()

            .AddLine(" 1) Joint  = Joint Number, Load = Load Number, Type = P(Primary) Or C(Combination)")
            .AddLine(" 2) Dir= Direction Of Lateral Loads (Wind/Seismic/Vortex), 0 Deg=+X axis, 90 Deg=+Z Axis")
            .AddLine(" 3) Fx/Fy/Fz = Forces In X/Y/Z directions, Mx/My/Mz = Moments about X/Y/Z Axis")
            .AddLine(" 4) Y Is the vertical direction, And + loads are acting up, And - Is acting down.")

            If Numguys > 0 Then
                .AddLine(" 5) All Primary Loads (P) have guy wire pretension removed from reactions, except For the ")
                .AddLine("    Pretension Guy Wire' case. Without pretension the system would be unstable, but this  ")
                .AddLine("    done only for the purpose of provide reactions due to each individual loads case. ")
                .AddLine(" 6) Due to the non-linear behavior of the guy wires, adding the individual primary load cases ")
                .AddLine("    that make up a load combination, may not match the load combination values.  As the load in")
                .AddLine("    the cables change, the stiffness changes, and so the resulting load distribution within the")
                .AddLine("    system changes; however, the total summation of reactions on all supports should balance ")
                .AddLine("    when comparing combinations to the primary loads that comprise the combination. ")
            End If

            .AddBlank()

        End With

        Notes = Rtn.With()

    End Function

    ''' <summary>
    ''' Builds one row per support with the largest vertical, uplift, shear, moment and torsion over
    ''' every combination. The five maxima for a support can come from different combinations.
    ''' </summary>
    Public Function Summary_Max(FEA As ClsRisFEA) As ClsOutput_Collection

        Dim Description As New List(Of String)
        Dim Vertical, Uplift, Shear, Moment, Torsion As New List(Of Double)

        'Build Total List Of Supports To Analye
        '########################################################################################################################
        Dim Supports As ClsSupport_Collection = FEA.Riser.Supports.Clone()   'Rigid Supports
        ' Guyed risers also carry load at their deadmen, so those support points are added to the
        ' rigid supports and reported in the same table.
        If FEA.Riser.IsGuyed Then

            'Add Deadman Support Points To Total List Of Supports
            '########################################################################################################################
            Dim DeadmanSupports As ClsSupport_Collection = FEA.SupportsDeadmen.Clone()
            For Each Item As ClsSupport In DeadmanSupports
                ' Deadman entries take their Description as SupportType, so the first column shows
                ' the deadman's own label. This change is made on the Clone() result, not on the
                ' FEA collection itself.
                Item.SupportType = Item.Description
                Supports.Add(Item)
            Next

        End If

        'Loop through all of the supports
        '########################################################################################################################
        For Each Support In Supports
            ' The five lists are filled in step, one entry per support, so each index is one table
            ' row.
            Description.Add(Support.SupportType)
            Vertical.Add(Find_Max_Vertical1(Support, FEA) / 1000.0)   'Convert To kips
            Uplift.Add(Find_Max_Uplift1(Support, FEA) / 1000.0)   'Convert To kips
            Shear.Add(Find_Max_Shear1(Support, FEA) / 1000.0)     'Convert To kips
            ' Pound-inches become kip-feet through division by 12 in/ft times 1000 lb/kip. For
            ' example, 24000 lb-in gives 2 kft.
            Moment.Add(Find_Max_Moment1(Support, FEA) / 12000.0)  'Convert To kft
            Torsion.Add(Find_Max_Torsion1(Support, FEA) / 12000.0)  'Convert To kft
        Next

        Dim Fy As String = Html.Subscript("F", "y")
        Dim Fx As String = Html.Subscript("F", "x")
        Dim Fz As String = Html.Subscript("F", "z")
        Dim Mx As String = Html.Subscript("M", "x")
        Dim My As String = Html.Subscript("M", "y")
        Dim Mz As String = Html.Subscript("M", "z")

        ' Each column must get lists of equal length. Description and the five Double lists grew
        ' together in the loop above, which keeps them aligned.
        With New ClsTableData(Me, 0, "Maximum Support Loads", "Maximum Support Loads for All Load Combinations",
                           "Maximum loading for each restraint, but loads may not necessarily occur at the same time")
            .Cols.AddStrings(Description, "Restraint Description", "")
            .Cols.AddDouble("Vertical", "", Unit.Force.Kip_KN, Vertical)
            .Cols.AddDouble("Uplift", "", Unit.Force.Kip_KN, Uplift)
            .Cols.AddDouble("Shear", "", Unit.Force.Kip_KN, Shear)
            .Cols.AddDouble("Moment", "", Unit.Moment.Kft_KNm, Moment)
            .Cols.AddDouble("Torsion", "", Unit.Moment.Kft_KNm, Torsion)

            .Notes.AddLine(String.Format("Vertical = Max downward acting {0} (Largest negative {1} value)", Fy, Fy))
            .Notes.AddLine(String.Format("Uplift   = Max upward acting {0} (Largest positive {1} value)", Fy, Fy))
            .Notes.AddLine(String.Format("Shear    = Resultant Shear: ({0} + {1}){2}", Html.Superscript(Fx, "2"), Html.Superscript(Fz, "2"), Html.Superscript("", "0.5")))
            .Notes.AddLine(String.Format("Moment   = Resultant Overturning Moment: ({0} + {1}){2}", Html.Superscript(Mx, "2"), Html.Superscript(Mz, "2"), Html.Superscript("", "0.5")))
            .Notes.AddLine(String.Format("Torsion  = Maximum magnitude of {0}", My))

            Return .Output
        End With

    End Function

    ''' <summary>
    ''' Writes two tables for every FEA restraint. The first lists the force and moment components
    ''' for every load column; the second lists the vertical force and the shear and moment
    ''' resultants for the same loads.
    ''' </summary>
    Public Function Summary(FEA As ClsRisFEA) As ClsOutput_Collection

        Dim Rtn As New ClsOutput_Collection


        For i = 0 To FEA.Restraints.Count - 1
            ' The lists are declared again on each restraint pass so that each restraint's tables
            ' hold only that restraint's rows.
            Dim LoadNum As New List(Of Integer)
            Dim LoadNumStr As New List(Of Object)
            Dim Type As New List(Of Object)
            Dim Direction As New List(Of Object)
            Dim Lat_Fx As New List(Of Object)
            Dim Lat_Fy As New List(Of Object)
            Dim Lat_Fz As New List(Of Object)
            Dim Shear As New List(Of Object)
            Dim Vertical As New List(Of Object)
            Dim Moment As New List(Of Object)
            Dim Mx As New List(Of Object)
            Dim My As New List(Of Object)
            Dim Mz As New List(Of Object)

            Dim Restraint As ClsJointRestraint = FEA.Restraints(i)
            Dim RestraintIndex As Integer = FEA.Joints.FindJointNumIndex(Restraint.JointNum)
            ' Joint Y is in inches. It is divided by 12 below to give the elevation in feet in the
            ' table title.
            Dim Elev As Double = FEA.Joints.Item(RestraintIndex).Y.Inches

            For j = 0 To FEA.Loads.ColumnCount - 1
                ' Load numbers are taken as 1-based positions of the FEA load columns. Column 0 is
                ' looked up as load 1, column 1 as load 2, and so on.
                Dim J1 As Integer = j + 1

                Dim Info As FEA_LoadInfo.ClsLoadInfo = FEA.LoadInfo(j)
                LoadNumStr.Add(Info.Desc(0))
                LoadNum.Add(Info.LoadNum)
                Type.Add(Info.Desc(35))
                ' A direction of -1, within a tolerance of 0.01, is shown as "All" instead of an
                ' angle.
                If IsMatch(Info.Direction, -1, 0.01) Then
                    Direction.Add("All")
                Else
                    Direction.Add(Info.Direction)
                End If

                ' A single joint is looked up here. When no record exists, the empty ClsReactions
                ' that comes back puts its component values in every column for that load.
                Dim Reactions As ClsReactions = Find_Reactions(Restraint.JointNum, J1, Iteration:=0)  'Iteration=0 means find max iteration

                Lat_Fx.Add(Reactions.Fx.Kips.Value)
                Lat_Fy.Add(Reactions.Fy.Kips.Value)
                Lat_Fz.Add(Reactions.Fz.Kips.Value)
                Mx.Add(Reactions.Mx.KipFoot.Value)
                My.Add(Reactions.My.KipFoot.Value)
                Mz.Add(Reactions.Mz.KipFoot.Value)

                Vertical.Add(Reactions.Fy.Kips.Value)
                ' Each resultant is computed per load in kips and kip-feet, not taken as a
                ' maximum. For example, Fx = 0.6 kip and Fz = 0.8 kip give a shear of 1.0 kip.
                Shear.Add((Reactions.Fx.Kips.Value ^ 2 + Reactions.Fz.Kips.Value ^ 2) ^ 0.5)
                Moment.Add((Reactions.Mx.KipFoot.Value ^ 2 + Reactions.Mz.KipFoot.Value ^ 2) ^ 0.5)

            Next

            'Wrench Around CG Dia (Reactions)
            ''''################################################################################################################################
            Dim Desc As String = "Detailed Support Loads: " & Restraint.Desc & " @ El " & Unit.Elevation.Flex3.SendStrToForm(Elev / 12.0, True)
            ' The title includes the restraint description and its elevation, formatted from the
            ' value in feet.
            With New ClsTableData(Me, 0, Desc, Nothing, "Loads acting on the support points (+Y is Vertical and Upward)")
                .Cols.AddInteger(LoadNum, "Load")
                .Cols.AddCol("Load Case", "(P)=Primary,(C)=Combo", Unit.String, 0, 1, Type)
                .Cols.AddCol("Dir", "", Unit.Angular.Degrees.Places0, 2, 1, Direction)
                .Cols.AddCol(Html.Subscript("F", "x"), "", Unit.Force.Kip_KN, 2, 1, Lat_Fx)
                .Cols.AddCol(Html.Subscript("F", "y"), "", Unit.Force.Kip_KN, 2, 1, Lat_Fy)
                .Cols.AddCol(Html.Subscript("F", "z"), "", Unit.Force.Kip_KN, 2, 1, Lat_Fz)
                .Cols.AddCol(Html.Subscript("M", "x"), "", Unit.Moment.Kft_KNm, 2, 1, Mx)
                .Cols.AddCol(Html.Subscript("M", "y"), "", Unit.Moment.Kft_KNm, 2, 1, My)
                .Cols.AddCol(Html.Subscript("M", "z"), "", Unit.Moment.Kft_KNm, 2, 1, Mz)
                Rtn.Add(.Output)
            End With

            'Wrench Around Deadman (Reactions)
            ''''################################################################################################################################
            With New ClsTableData(Me, 0, "", Nothing, "", False, False)
                .Cols.AddInteger(LoadNum, "Load")
                .Cols.AddCol("Load Case", "(P)=Primary,(C)=Combo", Unit.String, 0, 1, Type)
                .Cols.AddCol("Vertical", "", Unit.Force.Kip_KN, 2, 1, Vertical)
                .Cols.AddCol("Shear", "", Unit.Force.Kip_KN, 2, 1, Shear)
                .Cols.AddCol("Moment", "", Unit.Moment.Kft_KNm, 2, 1, Moment)

                .Notes.AddLine("These are the resultant forces and the shear and moment can occur in any direction")
                .Notes.AddLine("Shear    = Resultant Shear:  (Fx^2 + Fz^2)^0.5")
                .Notes.AddLine("Moment   = Resultant Mom:    (Mx^2 + Mz^2)^0.5")
                .Notes.AddLine("Vertical load is the Fy force.")

                Rtn.Add(.Output)
            End With

        Next

        Return Rtn

    End Function

    ''' <summary>
    ''' Same two-table layout as Summary, but one pair of tables per support instead of per FEA
    ''' restraint. Each support's reactions are merged over all of its restraint joints.
    ''' </summary>
    Public Function Summary1(FEA As ClsRisFEA) As ClsOutput_Collection

        Dim Rtn As New ClsOutput_Collection

        'Build Total List Of Supports To Analye (including deadmen & defined restraints)
        '########################################################################################################################
        Dim Supports As ClsSupport_Collection = FEA.Riser.Supports.Clone()   'Rigid Supports
        ' The deadmen are added from FEA.SupportsDeadmen as they are, without a Clone() and
        ' without rewriting SupportType. The deadman check below therefore depends on SupportType
        ' as it is stored.
        If FEA.Riser.IsGuyed Then
            For Each Item As ClsSupport In FEA.SupportsDeadmen
                Supports.Add(Item)
            Next
        End If

        For i = 0 To Supports.Count - 1
            Dim LoadNumList As New List(Of Integer)
            Dim LoadNumStr As New List(Of Object)
            Dim Type As New List(Of Object)
            Dim Direction As New List(Of Object)
            Dim Lat_Fx As New List(Of Object)
            Dim Lat_Fy As New List(Of Object)
            Dim Lat_Fz As New List(Of Object)
            Dim Shear As New List(Of Object)
            Dim Vertical As New List(Of Object)
            Dim Moment As New List(Of Object)
            Dim Mx As New List(Of Object)
            Dim My As New List(Of Object)
            Dim Mz As New List(Of Object)

            Dim Support As ClsSupport = Supports(i)

            Dim Desc As String
            ' Deadman supports are titled by their description. Every other support is titled by
            ' its type and elevation.
            If Support.SupportType.In({"Deadman", "Deadman Spring(s)"}) Then
                Desc = Support.Description
            Else
                Desc = Support.SupportType & " @ El " & Unit.Elevation.Flex3.SendStrToForm(Support.Elevation, True)
            End If

            For j = 0 To FEA.Loads.ColumnCount - 1

                Dim J1 As Integer = j + 1

                Dim Info As FEA_LoadInfo.ClsLoadInfo = FEA.LoadInfo(j)
                LoadNumStr.Add(Info.Desc(0))
                LoadNumList.Add(Info.LoadNum)
                Type.Add(Info.Desc(35))
                If IsMatch(Info.Direction, -1, 0.01) Then
                    Direction.Add("All")
                Else
                    Direction.Add(Info.Direction)
                End If

                ' The list overload is used, so a support with several restraint joints reports
                ' their merged reaction. With Iteration 0, every stored iteration of those joints
                ' is merged as well.
                Dim Reactions As ClsReactions = Find_Reactions(Support.RestraintJointNumbers, J1, Iteration:=0)  'Iteration=0 means find max iteration

                Lat_Fx.Add(Reactions.Fx.Kips.Value)
                Lat_Fy.Add(Reactions.Fy.Kips.Value)
                Lat_Fz.Add(Reactions.Fz.Kips.Value)
                Mx.Add(Reactions.Mx.KipFoot.Value)
                My.Add(Reactions.My.KipFoot.Value)
                Mz.Add(Reactions.Mz.KipFoot.Value)

                Vertical.Add(Reactions.Fy.Kips.Value)
                ' These resultants come from the merged components. They are not sums of the
                ' per-joint resultants.
                Shear.Add((Reactions.Fx.Kips.Value ^ 2 + Reactions.Fz.Kips.Value ^ 2) ^ 0.5)
                Moment.Add((Reactions.Mx.KipFoot.Value ^ 2 + Reactions.Mz.KipFoot.Value ^ 2) ^ 0.5)

            Next

            'Wrench Around CG Dia (Reactions)
            ''''################################################################################################################################
            With New ClsTableData(Me, 0, $"Detailed Support Loads: {Desc}", Nothing, "Loads acting on the support points (+Y is Vertical and Upward)")

                .Cols.AddInteger(LoadNumList, "Load")
                .Cols.AddCol("Load Case", "(P)=Primary,(C)=Combo", Unit.String, 0, 1, Type)
                .Cols.AddCol("Dir", "", Unit.Angular.Degrees.Places0, 2, 1, Direction)
                .Cols.AddCol(Html.Subscript("F", "x"), "", Unit.Force.Kip_KN, 2, 1, Lat_Fx)
                .Cols.AddCol(Html.Subscript("F", "y"), "", Unit.Force.Kip_KN, 2, 1, Lat_Fy)
                .Cols.AddCol(Html.Subscript("F", "z"), "", Unit.Force.Kip_KN, 2, 1, Lat_Fz)
                .Cols.AddCol(Html.Subscript("M", "x"), "", Unit.Moment.Kft_KNm, 2, 1, Mx)
                .Cols.AddCol(Html.Subscript("M", "y"), "", Unit.Moment.Kft_KNm, 2, 1, My)
                .Cols.AddCol(Html.Subscript("M", "z"), "", Unit.Moment.Kft_KNm, 2, 1, Mz)
                Rtn.Add(.Output)
            End With

            'Wrench Around Deadman (Reactions)
            ''''################################################################################################################################
            With New ClsTableData(Me, 0, "", Nothing, "", False, False)
                .Cols.AddInteger(LoadNumList, "Load")
                .Cols.AddCol("Load Case", "(P)=Primary,(C)=Combo", Unit.String, 0, 1, Type)
                .Cols.AddCol("Vertical", "", Unit.Force.Kip_KN, 2, 1, Vertical)
                .Cols.AddCol("Shear", "", Unit.Force.Kip_KN, 2, 1, Shear)
                .Cols.AddCol("Moment", "", Unit.Moment.Kft_KNm, 2, 1, Moment)
                .Notes.AddLine("These are the resultant forces and the shear and moment can occur in any direction")
                .Notes.AddLine("Shear    = Resultant Shear:  (Fx^2 + Fz^2)^0.5")
                .Notes.AddLine("Moment   = Resultant Mom:    (Mx^2 + Mz^2)^0.5")
                .Notes.AddLine("Vertical load is the Fy force.")
                Rtn.Add(.Output)
            End With

        Next

        Summary1 = Rtn


    End Function

    ''' <summary>
    ''' Lists every stored record as a row with vertical force, shear and moment, then adds a final
    ''' "Max" row. The Max row reports the most negative vertical value and the largest shear and
    ''' moment.
    ''' </summary>
    Public Function SummaryLiner1(ByVal TOCLevel As Integer, ByVal SupportDesc As String) As ClsOutput_Collection

        Dim Description As New List(Of String)
        Dim LoadNum As New List(Of String)
        Dim Shear As New List(Of Double)
        Dim Moment As New List(Of Double)

        Dim Hdr As String

        Dim Vertical As New List(Of Double)

        For Each Item As ClsReactions In Me

            With Item

                Description.Add(.Description)
                LoadNum.Add(CStr(.LoadNum))
                Vertical.Add(.Fy.Kips.Value)
                ' Shear and Moment are divided by 1000 and 12000 in the same way as the pound and
                ' pound-inch values elsewhere, giving kips and kip-feet.
                Shear.Add(.Shear / 1000.0)
                Moment.Add(.Moment / 12000.0)

            End With

        Next

        ' The Max row must be added to all four lists so the columns stay the same length.
        ' Vertical.Min, Shear.Max and Moment.Max need at least one record; on an empty collection
        ' these LINQ calls throw.
        LoadNum.Add("Max")
        Description.Add("Maximum Reactions")
        ' Min is used because downward load is negative. The most negative Fy is the largest
        ' downward reaction, as the table's header note says.
        Vertical.Add(Vertical.Min)
        Shear.Add(Shear.Max)
        Moment.Add(Moment.Max)

        Hdr = $"{GlobalValretroStack.StackSys.Riser.RiserType} Support Reactions: {SupportDesc}"

        With New ClsTableData(Me, TOCLevel, Hdr, Nothing, "Negative Vertical Load is Acting Downward", True)

            .Cols.AddStrings(LoadNum, "Load", "Number")
            .Cols.AddStrings(Description, "Load", "Case")

            .Cols.AddDouble("Vertical", "", Unit.Force.Kip_KN, Vertical)
            .Cols.AddDouble("Shear", "", Unit.Force.Kip_KN, Shear)
            .Cols.AddDouble("Moment", "", Unit.Moment.Kft_KNm, Moment)

            .Notes.AddLine("No local stress analysis has been performed on the liner due to these reactions")

            Return .Output
        End With

    End Function

    ''' <summary>
    ''' Static summation of lateral load and moments applied to the system
    ''' </summary>
    ''' <param name="ForceType">1=X, 2=Y, 3=Z</param>
    ''' <returns></returns>
    ''' <remarks>weight of system itself is not included, so the weight of the riser system along with support point 
    ''' reactions have to summate to the appropriate self-weight</remarks>
    Private Function Force_Sum(ForceType As Integer,
                               LoadNum As Integer,
                               Optional Iteration As Integer = 0) As Double
        ' Only records with exactly this load and this iteration are summed. Passing 0 matches
        ' only records stored with iteration 0.
        Dim Rtn As Double
        For Each Item As ClsReactions In Me.Where(Function(x) x.LoadNum = LoadNum And x.Iteration = Iteration)
            ' ForceType selects the axis as 1 = X, 2 = Y or 3 = Z. Any other value adds nothing
            ' and returns 0.
            If ForceType = 1 Then Rtn += Item.Fx.Pounds
            If ForceType = 2 Then Rtn += Item.Fy.Pounds
            If ForceType = 3 Then Rtn += Item.Fz.Pounds
        Next
        Force_Sum = Rtn

    End Function

    ''' <summary>
    ''' Sums the X, Y and Z reactions over all joints for each load in LoadInfo, adds each total to
    ''' CheckOut rounded to 0.001 kip, and returns the static summation table.
    ''' </summary>
    Public Function Summation_Forces(LoadInfo As FEA_LoadInfo.ClsLoadInfo_Collection,
                                        ByRef CheckOut As ClsCheckOutput_Collection,
                                        Optional Iteration As Integer = 0) As ClsOutput_Collection

        Dim Direction, Lat_Fx, Lat_Fy, Lat_Fz, Shear As New List(Of Double)
        Dim LoadCombo As New List(Of String)
        Dim LoadNum As New List(Of Integer)

        For Each FEA_LoadInfo In LoadInfo
            With FEA_LoadInfo
                LoadNum.Add(.LoadNum)
                LoadCombo.Add(.Desc(30))
                Direction.Add(.Direction)

                ' With Iteration 0, the highest iteration found anywhere in the collection is used
                ' for every load. A load whose records stop at a lower iteration has no records at
                ' that number, so its sums are 0.
                Dim SumOfIteration As Integer = If(Iteration = 0, Max_Iterations(-1, -1), Iteration)
                Dim Fx As Double = Force_Sum(1, FEA_LoadInfo.LoadNum, SumOfIteration)
                Dim Fy As Double = Force_Sum(2, FEA_LoadInfo.LoadNum, SumOfIteration)
                Dim Fz As Double = Force_Sum(3, FEA_LoadInfo.LoadNum, SumOfIteration)
                Dim Shear1 As Double = (Fx ^ 2 + Fz ^ 2) ^ 0.5

                ' Pounds are divided by 1000 to give kips. For example, a summed Fx of -12500 lb
                ' is reported as -12.5 kips.
                Lat_Fx.Add(Fx / 1000.0)
                Lat_Fy.Add(Fy / 1000.0)
                Lat_Fz.Add(Fz / 1000.0)
                Shear.Add(Shear1 / 1000.0)

            End With
        Next

        ' This loop runs after the first loop has filled the lists in LoadInfo order, so index i
        ' refers to the same load in every list.
        For i = 0 To LoadInfo.Count - 1

            ' Each CheckOut key combines the axis, load number, load description and unit text,
            ' giving one entry per axis per load.
            CheckOut.Add($"Summation Fx|LC={LoadNum(i)} {LoadCombo(i)} {Unit.Force.Kip_KN.UnitParenthesis}",
                          Round_Precision(Lat_Fx.ToListOfDouble()(i), 0.001))
            CheckOut.Add($"Summation Fy|LC={LoadNum(i)} {LoadCombo(i)} {Unit.Force.Kip_KN.UnitParenthesis}",
                          Round_Precision(Lat_Fy.ToListOfDouble()(i), 0.001))
            CheckOut.Add($"Summation Fz|LC={LoadNum(i)} {LoadCombo(i)} {Unit.Force.Kip_KN.UnitParenthesis}",
                          Round_Precision(Lat_Fz.ToListOfDouble()(i), 0.001))

        Next

        With New ClsTableData(Me, 0, "Static Summation", "Static Summation of Forces",
                                 $"Total sum of all loads acting on system, Shear = (F{Html.Subscript("x")}{Html.Superscript("2")}+F{Html.Subscript("z")}{Html.Superscript("2")}){Html.Superscript("0.5")}")
            .Cols.AddInteger(LoadNum, "Ld")
            .Cols.AddStrings(LoadCombo, "Load Case", "(P)=Primary, (C)=Combination", System.Windows.HorizontalAlignment.Left)
            .Cols.AddDouble("Dir", "", Unit.Angular.Degrees.Places0, Direction)
            .Cols.AddDouble(Html.Subscript("F", "x"), "", Unit.Force.Kip_KN, Lat_Fx)
            .Cols.AddDouble(Html.Subscript("F", "y"), "", Unit.Force.Kip_KN, Lat_Fy)
            .Cols.AddDouble(Html.Subscript("F", "z"), "", Unit.Force.Kip_KN, Lat_Fz)
            .Cols.AddDouble("Shear", "", Unit.Force.Kip_KN, Shear)

            Return .Output
        End With

    End Function

    ''' <summary>
    ''' Load numbers are collected as Double and sorted ascending. Add_All_Iterations converts them
    ''' back to Integer with CInt.
    ''' </summary>
    Private Function List_Unique_LoadNums() As List(Of Double)
        Dim Rtn As New List(Of Double)
        For Each Item As ClsReactions In Me
            List_Add_Unique_Object(Rtn, CDbl(Item.LoadNum))
        Next
        Rtn.Sort()
        Return Rtn
    End Function

    ''' <summary>
    ''' Summarize the maxiumum iteration
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function Max_Iterations(Optional JointNum As Integer = -1, Optional LoadNum As Integer = -1) As Integer
        ' A JointNum or LoadNum of -1 disables that filter. Starting from 0 means an empty
        ' collection, or one with no match, returns 0, and iterations of 0 or below never raise
        ' the result.
        Dim Rtn As Integer = 0
        For Each Item As ClsReactions In Me
            Dim Include As Boolean = True
            With Item
                If JointNum > -1 AndAlso JointNum <> .JointNum Then Include = False
                If LoadNum > -1 AndAlso LoadNum <> .LoadNum Then Include = False
                ' For example, records for joint 3 and load 2 at iterations 1, 2 and 4 give 4 when
                ' called with (3, 2).
                If Include AndAlso Item.Iteration > Rtn Then Rtn = Item.Iteration
            End With
        Next
        Max_Iterations = Rtn
    End Function

    ''' <summary>
    ''' Add all iterations for each unique LoadNum & JointNum 
    ''' </summary>
    ''' <param name="NewLoadNum"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function Add_All_Iterations(NewLoadNum As Integer) As ClsReactions_Collection

        ' Builds a new collection with one merged entry for each pair of stored load number and
        ' joint. Each entry combines iterations 1 to the overall maximum and is relabelled with
        ' NewLoadNum.
        Dim LoadNumList As List(Of Double) = List_Unique_LoadNums()
        Dim JointNumList As List(Of Integer) = List_Unique_JointNums()

        ' One maximum is used for every pair. Pairs with fewer iterations pick up the empty result
        ' from Find_Reactions for the missing numbers.
        Dim MaxIterations As Integer = Max_Iterations()

        Dim Rtn As New ClsReactions_Collection()

        Dim Reactions1, Reactions2 As ClsReactions

        ' Every load and joint combination is visited, even if no record exists for it. For
        ' example, 2 loads and 3 joints always give 6 entries in Rtn.
        For i = 0 To LoadNumList.Count - 1
            Dim LN As Integer = CInt(LoadNumList(i))
            For j = 0 To JointNumList.Count - 1
                Dim JN As Integer = JointNumList(j)

                Reactions1 = New ClsReactions    'collects just the reactions for one loadnum and one jointnum... but all iterations are added Reactions1 = colection of all iterations
                For k = 1 To MaxIterations
                    ' Iteration k is at least 1 here, so Find_Reactions matches exactly that
                    ' iteration. It never falls back to the 0 "any" case.
                    Reactions2 = Find_Reactions(JN, LN, k)
                    Reactions1.Add_To(Reactions2)
                    ' The relabel is applied inside the loop, so the final LoadNum is NewLoadNum.
                    ' If MaxIterations is 0 the loop does not run, and the entry keeps the LoadNum
                    ' a new ClsReactions starts with.
                    Reactions1.LoadNum = NewLoadNum
                Next

                Rtn.Add(Reactions1)    'iterations for one Jointnum and LoadNum are added

            Next
        Next
        Add_All_Iterations = Rtn

    End Function

    Public Function BuildTable(TOCLevel As Integer, TOC As String, Title As String, Optional ShowLoadNum As Boolean = True, Optional ShowMoments As Boolean = True) As ClsOutput_Collection

        ' An empty collection gives empty output, so no table is created without rows.
        If IsZero(Count) Then Return New ClsOutput_Collection

        With New ClsTableData(Me, TOCLevel, TOC, Title)
            With .Cols
                .Add({Me.Props.DescriptionUI})
                If ShowLoadNum Then .Add({Me.Props.LoadNumUnits})
                .Add({Me.Props.Fx})
                .Add({Me.Props.Fy})
                .Add({Me.Props.Fz})
                ' The three moment columns, their notes and the warning line are included only
                ' when at least one record reports a moment.
                If IsMoment() Then
                    .Add({Me.Props.Mx})
                    .Add({Me.Props.My})
                    .Add({Me.Props.Mz})
                End If

            End With

            With .Notes
                Dim NoteList As New List(Of IEntry)
                NoteList.AddRange({Me.Props.Fx, Me.Props.Fy, Me.Props.Fz})
                If IsMoment() Then NoteList.AddRange({Me.Props.Mx, Me.Props.My, Me.Props.Mz})
                .Add2Col(NoteList)
                ' This warning is added under the same condition as the moment columns, so it
                ' appears exactly when moment values are in the table.
                If IsMoment() Then .AddLine("* Warning, moments were calculated at the crane lift point, which indicates that the lifting points are not balanced relative To the center Of gravity.  The software Is Not able To determine the impact Of this situation, it could result software Is Not able To determine the impact Of this situation, it could result To verify that the lift Is stable.")
            End With

            Return .Output
        End With

    End Function

    ''' <summary>
    ''' Returns True as soon as one record reports a moment. An empty collection returns False.
    ''' </summary>
    Public Function IsMoment() As Boolean
        For Each Item As ClsReactions In Me
            If Item.IsMoment Then Return True
        Next
        Return False
    End Function

    Public Sub New()

    End Sub

    ''' <summary>
    ''' Builds a new collection of each record's own Clone(), in the same order.
    ''' </summary>
    Public Function Clone() As ClsReactions_Collection
        Dim Rtn As New ClsReactions_Collection
        For Each Item As ClsReactions In Me
            Rtn.Add(Item.Clone)
        Next
        Return Rtn.With()
    End Function

    ''' <summary>
    ''' Builds a ClsReactions from raw components and appends it. Iteration -1 means the next free
    ''' iteration for this joint/load pair should be assigned.
    ''' </summary>
    Public Overloads Sub Add(JointNum As Integer,
                             LoadNum As Integer,
                             Fx As Double,
                             Fy As Double,
                             Fz As Double,
                             Mx As Double,
                             My As Double,
                             Mz As Double,
                             Optional Iteration As Integer = -1,
                             Optional Tags As IEnumerable(Of String) = Nothing)

        ' The next iteration is one past the highest stored for this joint and load. The first
        ' record for a pair gets 1, and one added after iterations 1 and 2 gets 3.
        If Iteration = -1 Then Iteration = Max_Iterations(JointNum, LoadNum) + 1

        MyBase.Add(New ClsReactions(JointNum, LoadNum, Fx, Fy, Fz, Mx, My, Mz, Iteration, Tags))

    End Sub

    ''' <summary>
    ''' Gathers the iterations stored for LoadNum, sorts them, then goes through that load's records
    ''' one iteration at a time in joint order.
    ''' </summary>
    Public Sub ConsoleWriteline(LoadNum As Integer, Optional Prefix As String = "")
        Dim Items2 As System.Linq.IOrderedEnumerable(Of ClsReactions)
        With Me
            ' Items2 is a deferred, ordered query. Every Where below enumerates it again in
            ' ascending joint order.
            Items2 = .OrderBy(Function(r) r.JointNum)
        End With
        Dim Iterations As New List(Of Integer)
        ' The Where is evaluated lazily while the loop adds to Iterations. Each iteration number
        ' is therefore kept only on its first appearance, and the list ends up with distinct
        ' values.
        For Each Item As ClsReactions In Items2.Where(Function(Restraint1) Restraint1.LoadNum = LoadNum And Not Restraint1.Iteration.In(Iterations))
            Iterations.Add(Item.Iteration)
        Next

        Iterations.Sort()
        For Each Iteration In Iterations
            ' Within each iteration, records come in ascending JointNum order, following the
            ' ordering in Items2.
            For Each Item As ClsReactions In Items2.Where(Function(Restraint1) Restraint1.LoadNum = LoadNum AndAlso Restraint1.Iteration = Iteration)
                With Item
                End With
            Next
        Next
    End Sub

End Class
