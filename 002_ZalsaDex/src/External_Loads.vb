' ClsExtLoad holds one point load on the stack: a signed moment, an always-positive shear and a
' signed vertical force, all applied at one elevation. The constructor sets defaults, Validate
' checks the inputs, and FileIO reads or writes them under a prefix supplied by the caller. Mbase,
' WeightValue and COG are computed from those inputs, and their setters ignore assignments.
' ClsExtLoad_Collection gathers the loads. Its LoadVector turns the loads of one type into a joint
' force vector for a ClsRisFEA model, and its InputEcho builds the report table from a UIEntries1
' list.
Imports ZalsaDex.Reports.Add
Imports ClosedXML.Excel
''' <summary>
''' Container class to hold the external load
''' </summary>
<Serializable()>
Public Class ClsExtLoad
    Inherits StackAttachDiscrete
    Implements IUserInput, ValretroFileIO.IFileIO
    ''' <summary>
    ''' Reports this attachment as a point load, the same value the collection constructor assigns
    ''' to its own StackAttachLoadType.
    ''' </summary>
    Public Overrides ReadOnly Property StackAttachLoadType As String
        Get
            Return "Point"
        End Get
    End Property

    ''' <summary>
    ''' Set ElevUI Property
    ''' </summary>
    Public Overrides Property ElevUI As UIEntry

    ''' <summary>
    ''' Set Moment Property
    ''' </summary>
    Public Property Moment As Units.Moment

    ''' <summary>
    ''' Set Shear Property
    ''' </summary>
    Public Property Shear As Units.Force

    ''' <summary>
    ''' Set Weight Property
    ''' </summary>
    Public Property Vertical As Units.Force

    Public Shadows Property Mbase As Double
        Get
            ' Gives the base moment with no lateral supports: Moment plus Shear times Elevation.
            ' With the constructor defaults of 1000 each at elevation 10, that is 1000 + 1000 * 10
            ' = 11000. The setter ignores assignments, so the value is always recomputed from the
            ' three inputs.
            Return Me.Moment.PoundFoot + Me.Shear.Pounds * Elevation
        End Get
        Set(value As Double)
            'Do nothing
        End Set
    End Property

    ''' <summary>
    ''' Special Set MbaseUI Property
    ''' </summary>
    ''' <remarks></remarks>
    Public Shadows Property MbaseUI As UIEntry

    Public Overrides ReadOnly Property LoadTypeList As IEnumerable(Of String)
        Get
            ' LoadVector compares each load's LoadType to a string argument by exact equality, so
            ' the spelling of these names matters.
            Dim LoadList() = {"Dead", "Live", "Operating", "Wind", "Seismic"}
            Return LoadList
        End Get
    End Property

    Public Overrides Property WeightValue As Double
        Get
            ' Weight is the negated vertical force, because a positive Vertical acts upward. A
            ' downward load of -1000 gives a weight of +1000.
            Return -Me.Vertical.Pounds
        End Get
        Set(value As Double)
            'Do nothing
        End Set
    End Property

    Public Overrides Property COG As Double
        Get
            ' A point load has its centre of gravity where it is applied, so COG simply follows
            ' Elevation.
            Return Elevation
        End Get
        Set(value As Double)
            'Do nothing
        End Set
    End Property

    Public Overrides Sub Validate()
        ' Clears earlier errors first, so that only the checks below decide the error state.
        ClearErrorsAll()
        Header = "External Load"

        ValidateElevation("Elevation",
                          Elevation,
                          Header)

        ValueMeets("Elevation",
                   Elevation,
                   ">",
                   0,
                   PublicUnits.Unit.Elevation.Flex3,
                   Me.Header,
                   "",
                   False,
                   False,
                   0.01)

        ' Flags a positive (upward) Vertical value with a message that asks the user to ignore it
        ' if the upward force is intended.
        Me.Vertical.Pounds.ValueMeets(">", 0, "Please note that a positive value represents an upward force, if this is intended then disregard this warning", True, True, 0.01)

        ValidationDescription("Description",
                              Description,
                              Me.Header)

        ' If Vertical, Shear and Moment are all zero, the load has no effect. The same message is
        ' then attached to all three entries, so each field shows it.
        If IsMatch(Vertical.Pounds.Value, 0) And IsMatch(Shear.Pounds.Value, 0) _
        And Moment.PoundFoot.Value = 0 Then
            Dim err = Me.Header & ": There must be a non-zero value for Vertical, Shear or Moment."
            Vertical.AddError(err)
            Shear.AddError(err)
            Moment.AddError(err)
        End If

        ' The parent is validated after this load's own checks, and then every property is
        ' re-raised so the bound entries refresh their error display.
        ValidateParent()
        IEntryHelper.RaisePropertyChangedAll(Me)
    End Sub

    Public Overrides ReadOnly Property UIEntries As IEnumerable(Of IEntry)
        Get
            ' These are the editable entries. UIEntries1 below adds the computed MbaseUI, and
            ' InputEcho on the collection reports from that longer list.
            Return {DescriptionUI, ElevUI, LoadTypeUI, Me.Shear, Me.Vertical, Me.Moment}
        End Get
    End Property

    Public Overrides ReadOnly Property UIEntries1 As IEnumerable(Of IEntry)
        Get
            Return {DescriptionUI, ElevUI, LoadTypeUI, Me.Shear, Me.Vertical, Me.Moment, Me.MbaseUI}
        End Get
    End Property

    Public Overrides ReadOnly Property Help(Optional TOCLevel As Integer = 0, Optional HeaderTextHorizontalAlignment As System.Windows.HorizontalAlignment = System.Windows.HorizontalAlignment.Center) As ClsOutput_Collection Implements IUserInput.Help
        Get
            Dim Body = "This input screen is used to enter external point loads that are applied to this stack. " &
                       " These point loads could be due to piping or attachments to the structure.  They represent " &
                       "forces rather than masses on the structure; however, if the load type is specified as 'Dead' then the vertical " &
                       "load will be treated as a mass."
            Return HelpBuilders.HelpBuilder.Standard(UIEntries, "External Load", "External Load", "", Body, Nothing, TOCLevel, HeaderTextHorizontalAlignment)
        End Get
    End Property

    ''' <summary>
    ''' External Load Container Class Constructor
    ''' </summary>
    Public Sub New()
        ' The UI entry and unit objects are built first, because the default values set at the end
        ' of the constructor are written through them.
        ElevUI = New UIEntry(Me,
                             "Elevation",
                             PublicConst.UITypes.DoubleU,
                             PublicUnits.Unit.Elevation.Flex3,
                             "Elevation",
                             "The elevation where the external load is applied on the stack.  The elevation should not be higher than the top of the stack, nor lower than the bottom of the stack.",
                             "ElevUI")

        'Set unit contoller class instances
        Moment = New Units.Moment(Me,
                                   "Moment",
                                   "",
                                   "The moment being applied to the stack.  This value can be entered as positive or negative, the user must determine which sign produces the most unfavorable results." &
                                   "  For example, for a typical self supported stack then positive is always the worst case; however, if a stack is supported above the bottom of the stack, in regions below the support " &
                                   "then negative would be the worst case. The specified moment (with sign) will be combined with the lateral load (Wind, seismic, etc..).  If more than one overturning moment are considered, " &
                                   "then the resultant should be considered.  For example, if the vertical direction is Y, then the Mx and Mz moment would be combined as (Mx^2+Mz^2)^0.5 for the resultant.   " &
                                   "The torsional moment on the stack (My in our example) is not considered, because cylinders can handle a lot of torsion, and most stack codes don't consider the torsion load.  ",
                                   Sign:=PublicConst.Sign.Signed,
                                   parameter:="Moment")

        Shear = New Units.Force(Me,
                                "Shear",
                                "The shear load acting on the stack",
                                "The shear load acting on the stack. This value is always entered as positive, because the shear is always considered to be positive and occurring in the most unfavorable direction to be combined with the lateral load " &
                                "(Wind, seismic, etc..).  If more than one shear load is being considered, then the resultant is to be used.  For example, if the vertical axis is the Y axis, then the shear in the X and Z directions would be combined as " &
                                "(X^2+Z^2)^0.5 for the resultant.",
                                Sign:=PublicConst.Sign.UnSigned,
                                parameter:="Shear")

        Vertical = New Units.Force(Me,
                                   "Vertical",
                                   "The vertical load acting on the stack",
                                   "The vertical load acting on the stack. A positive force is acting upward, and a negative force is acting downward.",
                                   Sign:=PublicConst.Sign.Signed,
                                   parameter:="Vertical")

        'If the load type is 'Dead', then the vertical load will be calculated as a wt. (lb or kg).  Otherwise the vertical load is treated as a force (lbf or kgf).
        MbaseUI = New UIEntry(Me,
                              "Mbase",
                              PublicConst.UITypes.DoubleU,
                              PublicUnits.Unit.Moment.Lbft_Nm,
                              Html.Subscript("M", "base"),
                              "Moment acting at the base if there were no lateral guide or guy wire supports.",
                              "MbaseUI")

        MbaseUI.Description = "Moment @ Base if no Lateral Supports or Guy Wires"

        Description = "External Load"

        ' The default type for a new load is "Operating", whereas FileIO passes "Dead" as the
        ' default for the TYPE key.
        LoadType = "Operating"

        If GlobalVars.UnitsGlobal _
            = "ENGLISH" Then
            ' The default elevation is capped by RiserHt, so that on a short stack the load is not
            ' placed above the top. Non-English units use a separate constant with the same cap.
            Elevation = Math.Min(RiserHt, 10)
        Else
            Elevation = Math.Min(RiserHt, 9.842487393414064)
        End If

        ' Non-zero defaults let a new load pass the all-zero check in Validate.
        Vertical.Pounds.Value = 1000

        Shear.Pounds.Value = 1000

        Moment.PoundFoot.Value = 1000

    End Sub

    ''' <summary>
    ''' Each value is keyed by the caller's prefix plus a fixed suffix, so several loads can share
    ''' one file when each has its own prefix.
    ''' </summary>
    Public Overrides Sub FileIO(prefix As String)

        LineIO($"{prefix}DESC", MyBase.Description, "")

        LineIO($"{prefix}ELEV", MyBase.Elevation, 0)

        Moment.PoundFoot.LineIO($"{prefix}MOMENT", 0)

        Shear.Pounds.LineIO($"{prefix}SHEAR", 0)

        Vertical.Pounds.LineIO($"{prefix}VERTICAL", 0)

        LineIO($"{prefix}TYPE", MyBase.LoadType, "Dead")

        ' Shear is unsigned, so a negative value left after the I/O is turned positive; for
        ' example, -500 becomes 500.
        If Shear.Pounds < 0 Then Shear.Pounds.Value = Math.Abs(CDbl(Shear.Pounds))

    End Sub

End Class

''' <summary>
''' Container class to hold the collection of external loads
''' </summary>
<Serializable()>
Public Class ClsExtLoad_Collection
    Inherits StackAttachDiscreteCollection(Of ClsExtLoad)
    Implements IUserInputs, IInputEcho

    Public Sub New()
        MyBase.New()
        Header = "External Load(s)"
        StackAttachLoadType = "Point"

        'Width of Edit Window (determined by trial and error)
        EditWindowWidth = 750
        ' This key is used when the collection's items are stored in the file.
        FileIOKey = "_ExtLoad_"
    End Sub

    ''' <summary>
    ''' Establish External Force and Moment Vector for FEA
    ''' </summary>
    ''' <param name="FEA">ClsRisFEA object</param>
    ''' <param name="LoadType">Type of active load.  Function returns vector with total of all active loads of like type.  If ALL then return the total of all loads regardless of type</param>
    ''' <param name="Incl_Weight"></param>
    ''' <returns>Force And Moment Vector for FEA Load Application (See Load_External Sub in FEA_Model)</returns>
    ''' <remarks>Function called from ExtLoad_Vector Function in FEA_Model</remarks>
    Public Function LoadVector(
                         FEA As ClsRisFEA,
                         LoadType As String,
                         Incl_Weight As Boolean
                             ) As MathNet.Numerics.LinearAlgebra.Double.DenseVector

        ' The vector holds six degrees of freedom per joint; for example, 20 joints give 120
        ' entries. With no model or no joints, it falls back to length 3.
        Dim size = 3
        If FEA IsNot Nothing AndAlso FEA.Joints.HasItems() Then size = FEA.Joints.Count * 6

        Dim VecExtLoads As New MathNet.Numerics.LinearAlgebra.Double.DenseVector(size)
        ' With no model there is nothing to apply, so a zero vector is returned.
        If FEA Is Nothing Then Return VecExtLoads

        Dim Dir As MathNet.Numerics.LinearAlgebra.Double.DenseVector

        'ExtLoads
        For Each el In Me

            With el

                ' Only loads whose LoadType equals the argument exactly contribute; all other
                ' loads are skipped.
                If LoadType = .LoadType Then

                    'Find joint index for current loads elevation
                    Dim JointNum = FEA.Joints.FindJointNum(0, .Elevation, 0, True)
                    ' Finds the joint at the load's elevation on the vertical axis, then converts
                    ' its joint number to the index that Apply_Joint_Force and Apply_Joint_Moment
                    ' expect.
                    Dim JointIndex = FEA.Joints.FindJointNumIndex(JointNum)

                    'Add weight to y-direction vertical component
                    If Incl_Weight Then

                        Dir = Direction_Vector(0, 1, 0)
                        ' The signed vertical force is applied along +Y only when Incl_Weight is
                        ' set, so an upward load stays positive.
                        FEA.Apply_Joint_Force(JointIndex, Dir, VecExtLoads, .Vertical.Pounds)

                    End If

                    'Add shear force to X-Direction
                    Dir = Direction_Vector(1, 0, 0)
                    ' Shear always acts in +X as a magnitude. Abs keeps it positive even if a
                    ' negative value got in.
                    FEA.Apply_Joint_Force(JointIndex, Dir, VecExtLoads, Math.Abs(CDbl(.Shear.Pounds)))

                    'Add Radial Moment to fz (bending moment about z-direction)    
                    Dir = Direction_Vector(0, 0, -1)
                    ' The moment is applied about -Z and uses PoundInch here, while Mbase and
                    ' FileIO use PoundFoot.
                    FEA.Apply_Joint_Moment(JointIndex, Dir, VecExtLoads, CDbl(.Moment.PoundInch))

                End If

            End With

        Next

        Return VecExtLoads

    End Function

    ''' <summary>
    ''' Create table for input Echo report
    ''' </summary>
    ''' <param name="TOCLevel">table of contents level</param>
    ''' <returns>Output Table</returns>
    ''' <remarks></remarks>
    Public Overrides Function InputEcho(TOCLevel As Integer) As ClsOutput_Collection Implements IInputEcho.InputEcho

        ' Lift analyses and empty collections produce an empty report section.
        If GlobalVars.IsLiftAnalysis OrElse Not Me.HasItems() Then Return New ClsOutput_Collection

        ' These notes explain the vertical sign convention and the Mbase formula that the
        ' UIEntries1 column reports.
        Dim Notes = {"Positive Vertical Load is acting upward", $"{Html.Subscript("M", "base")} = Moment @ Base if no Lateral guides or Guy Wires: Moment + Shear • Elevation"}

        Return InputEchoBuilderCollection(TOCLevel, Me.Riser().RiserType, Me.Props().UIEntries1, Notes, False)

    End Function

End Class
