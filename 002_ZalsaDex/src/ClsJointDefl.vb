' Stores one displacement and rotation set per joint and load case, then derives a resultant
' deflection, its allowed limit, a unity ratio and pass/fail text from them. FEA_Base carries the
' load number, description, tags and iteration, and CloneBase passes these on to copies.
' ClsJointDefl reads shared state from StackSys: whether lift analysis is active, the load
' combinations and the limit lookup. That flag changes both the resultant formula and the
' acceptance cases. The collection merges incoming results by joint and load number, clones,
' tabulates and summarizes them, and shifts joint coordinates by the stored displacements.
Imports System.Windows

''' <summary>
''' Holds the load-case identity, iteration counter and tag list shared by result objects. Derived
''' classes can replace RiserName.
''' </summary>
<Serializable()> Public Class FEA_Base

    Inherits WPFNotificationsBase
    Implements IUserInput

    ''' <summary>
    ''' Starts Tags as an empty list so that CloneBase can clone it straight away; every other field
    ''' keeps its default.
    ''' </summary>
    Public Sub New()
        Tags = New List(Of String)
    End Sub

    Public Property Tags As List(Of String)
        Get
            Return _Tags
        End Get
        Set(value As List(Of String))
            _Tags = value
        End Set
    End Property
    Private _Tags As List(Of String)

    Public Overridable Property RiserName As String
        Get
            Return _RiserName
        End Get
        Set(value As String)
            _RiserName = value
        End Set
    End Property
    Private _RiserName As String

    Public Property LoadNum As Integer
        Get
            Return _LoadNum
        End Get
        Set(value As Integer)
            _LoadNum = value
        End Set
    End Property
    Private _LoadNum As Integer

    Public Property LoadDescription As String
        Get
            Return _LoadDescription
        End Get
        Set(value As String)
            _LoadDescription = value
        End Set
    End Property
    Private _LoadDescription As String

    Public Property Iteration As Integer
        Get
            Return _Iteration
        End Get
        Set(value As Integer)
            _Iteration = value
        End Set
    End Property
    Private _Iteration As Integer

    ''' <summary>
    ''' Looks the riser up by the current RiserName on the shared StackSys, and returns Nothing when
    ''' StackSys is Nothing.
    ''' </summary>
    Public Function Riser() As ClsRiser
        Return StackSys?.GetRiser(RiserName)
    End Function

    ''' <summary>
    ''' The target is late-bound, so NewClone must expose settable members with these names or the
    ''' call fails at run time. On a ClsJointDefl the RiserName assignment has no effect, because
    ''' that override's setter discards the value.
    ''' </summary>
    Public Sub CloneBase(NewClone As Object)
        With NewClone
            .Tags = Tags.Clone()
            .RiserName = RiserName
            .LoadNum = LoadNum
            .LoadDescription = LoadDescription
            .Iteration = Iteration
        End With
    End Sub

    Public Overridable ReadOnly Property UserInput As IEnumerable(Of IEntry) Implements IUserInput.UserInput
        Get
            Return Nothing
        End Get
    End Property

    Public ReadOnly Property Help(Optional TOCLevel As Integer = 0, Optional HeaderTextHorizontalAlignment As System.Windows.HorizontalAlignment = System.Windows.HorizontalAlignment.Center) As ClsOutput_Collection Implements IUserInput.Help
        Get
            Return New ClsOutput_Collection
        End Get
    End Property

End Class

''' <summary>
''' One joint's displacements and rotations for one load case. The resultant, limit, ratio and
''' result text are all derived on demand from these values.
''' </summary>
<Serializable()> Public Class ClsJointDefl

    Inherits FEA_Base
    Public ReadOnly Property Joint As ClsJoint
        Get
            Return _Joint
        End Get
    End Property
    Private _Joint As ClsJoint
    Public ReadOnly Property Dx As Units.Length
        Get
            Return _Dx
        End Get
    End Property
    Private _Dx As Units.Length
    Public ReadOnly Property Dy As Units.Length
        Get
            Return _Dy
        End Get
    End Property
    Private _Dy As Units.Length
    Public ReadOnly Property Dz As Units.Length
        Get
            Return _Dz
        End Get
    End Property
    Private _Dz As Units.Length
    Public ReadOnly Property Rx As Units.Angular
        Get
            Return _Rx
        End Get
    End Property
    Private _Rx As Units.Angular
    Public ReadOnly Property Ry As Units.Angular
        Get
            Return _Ry
        End Get
    End Property
    Private _Ry As Units.Angular
    Public ReadOnly Property Rz As Units.Angular
        Get
            Return _Rz
        End Get
    End Property
    Private _Rz As Units.Angular
    ''' <summary>
    ''' Always taken from the joint, so it is Nothing when no joint is attached. The empty setter
    ''' means assignments, including the one in CloneBase, are ignored.
    ''' </summary>
    Public Overrides Property RiserName As String
        Get
            Return Joint?.RiserName
        End Get
        Set(value As String)
        End Set
    End Property
    Public ReadOnly Property Description As String
        Get
            Return Joint?.Description
        End Get
    End Property
    Public Property DescriptionUI As UIEntry
        Get
            Return _DescriptionUI
        End Get
        Set(value As UIEntry)
            _DescriptionUI = value
        End Set
    End Property
    Private _DescriptionUI As UIEntry

    ''' <summary>
    ''' Property that is entered instead of calculated
    ''' </summary>
    ''' <remarks>2023-02-13 added this. Reason: During Generic iterations, the deflection limit may be entered by the user. Unlike the code, this override value WILL CHANGE when different iterations are performed.</remarks>
    Public Property DeflectionLimitOverride As Units.Length
        Get
            Return _DeflectionLimitOverride
        End Get
        Set(value As Units.Length)
            _DeflectionLimitOverride = value
        End Set
    End Property
    Private _DeflectionLimitOverride As Units.Length

    ''' <summary>
    ''' Creates every unit object up front so the component getters never return Nothing. Joint
    ''' stays Nothing here, so members that dereference it, such as DeflectionLimit and Clone, fail
    ''' on such an instance.
    ''' </summary>
    Public Sub New()
        _Dx = New Units.Length(Me, Html.Subscript("δ", "x"), "Deflection in X Direction",, PublicConst.Sign.Signed, "Dx")
        _Dy = New Units.Length(Me, Html.Subscript("δ", "y"), "Deflection in Y Direction",, PublicConst.Sign.Signed, "Dy")
        _Dz = New Units.Length(Me, Html.Subscript("δ", "z"), "Deflection in Z Direction",, PublicConst.Sign.Signed, "Dz")
        _Rx = New Units.Angular(Me, Html.Subscript("θ", "x"), "Rotation about X Direction",, PublicConst.Sign.Signed, "Rx") With {.SetDefaultRadians = True}
        _Ry = New Units.Angular(Me, Html.Subscript("θ", "y"), "Rotation about Y Direction",, PublicConst.Sign.Signed, "Ry") With {.SetDefaultRadians = True}
        _Rz = New Units.Angular(Me, Html.Subscript("θ", "z"), "Rotation about Z Direction",, PublicConst.Sign.Signed, "Rz") With {.SetDefaultRadians = True}
        DescriptionUI = New UIEntry(Me, "Description", UITypes.String, Unit.String, "Description", "", "DescriptionUI")
        ' Nothing makes DeflectionLimit use the StackSys lookup instead of an entered value.
        DeflectionLimitOverride = Nothing
        ResultUI = New UIEntry(Me, "Result", UITypes.String, Unit.String, "Result", "", "ResultUI") With {.Justify = HorizontalAlignment.Right}
    End Sub

    ''' <summary>
    ''' Repeats the parameterless setup before writing values, because the unit objects must exist
    ''' first. Displacements are written in inches and rotations in radians.
    ''' </summary>
    Public Sub New(_Joint As ClsJoint, _LoadNum As Integer, _LoadDescription As String, _DxInch As Double, _DyInch As Double, _DzInch As Double, _RxRads As Double, _RyRads As Double, _RzRads As Double)
        _Dx = New Units.Length(Me, Html.Subscript("δ", "x"), "Deflection in X Direction",, PublicConst.Sign.Signed, "Dx")
        _Dy = New Units.Length(Me, Html.Subscript("δ", "y"), "Deflection in Y Direction",, PublicConst.Sign.Signed, "Dy")
        _Dz = New Units.Length(Me, Html.Subscript("δ", "z"), "Deflection in Z Direction",, PublicConst.Sign.Signed, "Dz")
        _Rx = New Units.Angular(Me, Html.Subscript("θ", "x"), "Rotation about X Direction",, PublicConst.Sign.Signed, "Rx") With {.SetDefaultRadians = True}
        _Ry = New Units.Angular(Me, Html.Subscript("θ", "y"), "Rotation about Y Direction",, PublicConst.Sign.Signed, "Ry") With {.SetDefaultRadians = True}
        _Rz = New Units.Angular(Me, Html.Subscript("θ", "z"), "Rotation about Z Direction",, PublicConst.Sign.Signed, "Rz") With {.SetDefaultRadians = True}
        DescriptionUI = New UIEntry(Me, "Description", UITypes.String, Unit.String, "Description", "", "DescriptionUI")
        DeflectionLimitOverride = Nothing
        ResultUI = New UIEntry(Me, "Result", UITypes.String, Unit.String, "Result", "", "ResultUI") With {.Justify = HorizontalAlignment.Right}
        ' Me. is needed because the parameter _Joint shadows the field of the same name.
        Me._Joint = _Joint
        LoadNum = _LoadNum
        LoadDescription = _LoadDescription
        Dx.Inches.Value = _DxInch
        Dy.Inches.Value = _DyInch
        Dz.Inches.Value = _DzInch
        Rx.Radians.Value = _RxRads
        Ry.Radians.Value = _RyRads
        Rz.Radians.Value = _RzRads
    End Sub

    ''' <summary>
    ''' Rebuilds the components from their inch and radian readings on a cloned joint, so the copy
    ''' shares no component objects. With then hands the copy to CloneBase to carry over tags, load
    ''' fields and iteration. The override is assigned directly rather than rebuilt.
    ''' </summary>
    Public Function Clone() As ClsJointDefl
        Return New ClsJointDefl(Joint.Clone, LoadNum, LoadDescription, Dx.Inches.Value, Dy.Inches.Value, Dz.Inches.Value, Rx.Radians.Value, Ry.Radians.Value, Rz.Radians.Value) With {
            .DeflectionLimitOverride = DeflectionLimitOverride}.With(AddressOf CloneBase)
    End Function

    ''' <summary>
    ''' Caches the resultant and rebuilds it only on first use or when the lift flag differs from
    ''' LiftLast; a missing StackSys or Lift counts as inactive. The formula lives in a
    ''' BaseOverrideGet lambda over Dx, Dy and Dz, so the cache fixes only which formula is used,
    ''' while component values are read each time it is evaluated.
    ''' </summary>
    Public ReadOnly Property Dres As Units.Length
        Get
            Dim liftActive As Boolean = StackSys?.Lift?.Active
            If _Dres Is Nothing OrElse Not LiftLast = liftActive Then
                LiftLast = liftActive
                ' With lift active all three components count: Dx 3, Dy 4 and Dz 0 inches give 5
                ' inches. Otherwise Dy is left out, and the same joint gives 3.
                If liftActive Then
                    _Dres = New Units.Length(Me, Html.Subscript("δ", "res"), String.Format("Resultant Deflection: ({0}+{1}+{2}){3}", Dx.Squared, Dy.Squared, Dz.Squared, "".SquareRoot), Nothing, PublicConst.Sign.Signed, "Dres") With {.BaseOverrideGet = Function() (Dx.Inches ^ 2 + Dy.Inches ^ 2 + Dz.Inches ^ 2) ^ 0.5}
                Else
                    _Dres = New Units.Length(Me, Html.Subscript("δ", "res"), String.Format("Resultant Deflection: ({0}+{1}){2}", Dx.Squared, Dz.Squared, "".SquareRoot), Nothing, PublicConst.Sign.Signed, "Dres") With {.BaseOverrideGet = Function() (Dx.Value ^ 2 + Dz.Value ^ 2) ^ 0.5}
                End If
            End If
            Return _Dres
        End Get
    End Property
    Private _Dres As Units.Length

    ''' <summary>
    ''' Recomputed on every read. Without an override it passes the riser name, the joint's LengthXY
    ''' in feet and the vortex flag of the combination for LoadNum to StackSys. The flag is False
    ''' when no combination matches, and the result is Nothing when StackSys is Nothing.
    ''' </summary>
    Public ReadOnly Property DeflectionLimit As Units.Length
        Get
            If DeflectionLimitOverride Is Nothing Then
                Dim l As ClsLoadCombo = StackSys?.ComboLoads?.FindCombo(LoadNum)
                Dim ContainsVortex As Boolean = If(l?.ContainsVortex, False)
                Dim dlim As Units.Length = StackSys?.DeflectionLimit(RiserName, Joint.LengthXY.Feet, ContainsVortex).MoveTo(Me, NameOf(DeflectionLimit))
                Return dlim
            Else
                Return DeflectionLimitOverride
            End If
        End Get
    End Property

    ''' <summary>
    ''' The cases are checked in order. A zero limit gives 0. A ratio above 1, or a non-finite one,
    ''' is capped at 1 when the excess is at most 0.25 inch and the limit is under 0.5 inch. Under
    ''' lift analysis a non-negative Dy gives 0, even below the limit. Otherwise the result is Dres
    ''' divided by the limit.
    ''' </summary>
    Public ReadOnly Property Ratio As Units.Unity
        Get
            Dim dlim As Units.Length = DeflectionLimit
            Dim urValue As Double = Dres.Inches / dlim.Inches
            If dlim.IsZero Then
                urValue = 0
            ElseIf (urValue > 1 OrElse Double.IsNaN(urValue) OrElse Double.IsInfinity(urValue)) AndAlso Dres.Inches - dlim.Inches <= 0.25 AndAlso dlim.Inches < 0.5 Then
                urValue = 1
            ElseIf StackSys?.Lift?.Active AndAlso Dy.Inches >= 0 Then
                urValue = 0
            Else
                urValue = Dres.Inches / dlim.Inches
            End If
            ' urValue is fixed when this lambda is created, so each read returns a fresh object;
            ' DeflectionLimit is evaluated again for the label text.
            Return New Units.Unity(Me, Html.Subscript("UR", "δ"), String.Format("Unity Ratio: {0}/{1}", Dres, DeflectionLimit), Nothing, PublicConst.Sign.Signed, "Ratio") With {.BaseOverrideGet = Function() urValue}
        End Get
    End Property

    ''' <summary>
    ''' Only a resultant strictly above the limit is examined further; an equal or smaller one
    ''' passes.
    ''' </summary>
    Public ReadOnly Property Result As String
        Get
            Dim r As String
            Dim dlim As Units.Length = DeflectionLimit
            If Dres.Inches > dlim.Inches Then
                If dlim.IsZero Then
                    r = "No Limit"
                ElseIf Dres.Inches - dlim.Inches <= 0.25 And dlim.Inches < 0.5 Then
                    r = "Negligible"
                ElseIf StackSys?.Lift?.Active AndAlso Dy.Inches >= 0 Then
                    r = $"Positive {Dy}"
                Else
                    r = "Fail"
                End If
            Else
                r = "Pass"
            End If
            Return r
        End Get
    End Property
    Public Property ResultUI As UIEntry
        Get
            Return _ResultUI
        End Get
        Set(value As UIEntry)
            _ResultUI = value
        End Set
    End Property
    Private _ResultUI As UIEntry

    ''' <summary>
    ''' The lift flag recorded when Dres was last built; Dres compares it with the current flag on
    ''' each read.
    ''' </summary>
    Private LiftLast As Boolean

End Class

<Serializable()> Public Class ClsJointDefl_Collection
    Inherits WPFNotificationsCollectionBase(Of ClsJointDefl)

    Public Sub New()
        MyBase.New
    End Sub

    ''' <summary>
    ''' Uses each item's Clone, so changing a component in the copy leaves the original unchanged.
    ''' </summary>
    Public Function Clone() As ClsJointDefl_Collection
        Dim L1 As New ClsJointDefl_Collection
        For Each x In Me
            L1.Add(x.Clone())
        Next
        Return L1.With()
    End Function

    ''' <summary>
    ''' Incoming items are renumbered and relabelled in place when LoadNum or LoadDescription is
    ''' given, which changes the caller's objects. An unmatched item is added by reference. A
    ''' matched item has all six components summed into it and keeps its own description.
    ''' </summary>
    Public Overloads Sub Add(Defls As ClsJointDefl_Collection, Optional LoadNum As Integer = 0, Optional LoadDescription As String = "")
        Dim Dups As New ClsJointDefl_Collection
        For Each JtDefl In Defls
            ' The lookup uses the load number the item will carry after any renumbering
            ' below. Items are therefore matched on their resulting load case.
            Dim dup As ClsJointDefl = GetItem(JtDefl.Joint.Num, If(LoadNum.IsNotZero, LoadNum, JtDefl.LoadNum))
            If LoadNum.IsNotZero Then JtDefl.LoadNum = LoadNum
            If LoadDescription.IsNotBlank Then JtDefl.LoadDescription = LoadDescription
            If dup Is Nothing Then
                Add(JtDefl)
            Else
                '2021-03-23: if JtDefl.Joint.Num = Nothing exists, it is combining deflections due to forces with those due to moments.
                With dup
                    ' Merging two incoming items for the same joint, with Dx 0.2 and 0.3 inch,
                    ' into an empty collection with LoadNum 7: the first is added, and the second
                    ' finds it and is summed in, leaving one item with Dx 0.5.
                    .Dx.Inches.Value += JtDefl.Dx.Inches.Value
                    .Dy.Inches.Value += JtDefl.Dy.Inches.Value
                    .Dz.Inches.Value += JtDefl.Dz.Inches.Value
                    .Rx.Radians.Value += JtDefl.Rx.Radians.Value
                    .Ry.Radians.Value += JtDefl.Ry.Radians.Value
                    .Rz.Radians.Value += JtDefl.Rz.Radians.Value
                End With
            End If
        Next
        If Dups.HasItems Then
            For Each JtDefl In Dups
                Defls.Add(JtDefl)
            Next
        End If
    End Sub

    Public Overloads Sub Add(_Joint As ClsJoint, _LoadNum As Integer, _LoadDescription As String,
                   _DxInch As Double, _DyInch As Double, _DzInch As Double,
                   _RxRads As Double, _RyRads As Double, _RzRads As Double)
        Add(New ClsJointDefl(_Joint, _LoadNum, _LoadDescription, _DxInch, _DyInch, _DzInch, _RxRads, _RyRads, _RzRads))
    End Sub

    ''' <summary>
    ''' Returns the first match or Nothing. Every item needs a joint, because Joint.Num is read
    ''' directly.
    ''' </summary>
    Public Function GetItem(JointNum As Integer, LoadNum As Integer) As ClsJointDefl
        Return Me.FirstOrDefault(Function(JtDefl) JtDefl.Joint.Num = JointNum AndAlso JtDefl.LoadNum = LoadNum)
    End Function

    ''' <summary>
    ''' Takes the largest resultant in inches, then returns the first item whose resultant IsEqual
    ''' to it with a 0.01 tolerance argument, so an earlier item slightly below the maximum can win.
    ''' Max throws on an empty collection.
    ''' </summary>
    Public Function DresMax() As Units.Length
        Dim dmax As Double = Me.Max(Function(x) x.Dres.Inches.Value)
        Dim defl As ClsJointDefl = Me.FirstOrDefault(Function(x) x.Dres.Inches.IsEqual(dmax, 0.01))
        If defl Is Nothing Then
            Return New Units.Length
        Else
            Return defl.Dres
        End If
    End Function

    ''' <summary>
    ''' A missing StackSys or Lift converts to False.
    ''' </summary>
    Private ReadOnly Property LiftAnal As Boolean
        Get
            Return StackSys?.Lift?.Active
        End Get
    End Property

    ''' <summary>
    ''' Builds one limit per value returned for the riser elements, keeping their order, and treats
    ''' each value as inches. The values come from the lift settings under lift analysis and from
    ''' the code deflection rules otherwise. The code path reads the combination's vortex flag, so
    ''' LoadCombo must not be Nothing there.
    ''' </summary>
    Private Function DeflectionLimits(RisElems As ClsRisElem_Collection, LoadCombo As ClsLoadCombo) As List(Of Units.Length)
        Dim Vals As List(Of Double)
        If LiftAnal Then
            Vals = StackSys?.Lift?.DeflLimit_List(RisElems)
        Else
            Vals = StackSys?.Codes.Deflection.DeflLimit_List(RisElems, StackSys.NumGuys, LoadCombo.ContainsVortex, StackSys.Riser.Supports)
        End If
        Dim L1 As New List(Of Units.Length)
        For Each x In Vals
            L1.Add(New Units.Length(Me, Html.Subscript("δ", "limit"), "Deflection Limit",, PublicConst.Sign.Signed, "DeflectionLimits") With {.SetDefaultValue = Units.Length.From.Inches(x)})
        Next
        Return L1
    End Function

    ''' <summary>
    ''' The description column comes first, then the components, resultant, limit, ratio and result
    ''' text. Notes cover the six computed quantities, and each caller note becomes its own line.
    ''' </summary>
    Public Function BuildTable(TOCLevel As Integer, TOCEntry As String, Title2 As String, Notes As List(Of String), ByRef CheckOut As ClsCheckOutput_Collection) As ClsOutput_Collection
        Dim O_Coll As New ClsOutput_Collection
        Dim Table As New Reports.Add.ClsTableData(Me, TOCLevel, TOCEntry, Nothing, Title2, False, True, True)
        Table.Cols.Add(Me.Props.DescriptionUI, Nothing)
        Table.Cols.Add({Me.Props.Dx, Me.Props.Dy, Me.Props.Dz, Me.Props.Dres, Me.Props.DeflectionLimit, Me.Props.Ratio, Me.Props.ResultUI}, Nothing, False)
        Table.Notes.Add2Col({Me.Props.Dx, Me.Props.Dy, Me.Props.Dz, Me.Props.Dres, Me.Props.DeflectionLimit, Me.Props.Ratio})
        If Notes.HasItems Then
            For Each N In Notes
                Table.Notes.AddLine(N)
            Next
        End If
        O_Coll.Add(Table.Output(Nothing, True))
        Return O_Coll
    End Function


    ''' <summary>
    ''' Adds every matching deflection for this joint and load number to the joint's coordinates,
    ''' summing when several match. The same joint object is changed in place and returned; with no
    ''' match it is returned unchanged.
    ''' </summary>
    Public Function ForceJointCoordinatesToMatchDeflection(Joint As ClsJoint, LoadNum As Integer) As ClsJoint
        With Joint
            For Each JtDefl In Me.Where(Function(Defl1) Defl1.LoadNum = LoadNum And Joint.Num = Defl1.Joint.Num)
                .X.Inches.Value += JtDefl.Dx.Inches
                .Y.Inches.Value += JtDefl.Dy.Inches.Value
                .Z.Inches.Value += JtDefl.Dz.Inches
            Next
        End With
        Return Joint
    End Function

    ''' <summary>
    ''' Adds each item's summary to the caller's WorstDefls and to a local collection. Only the
    ''' local entries, which cover this collection, are written as checkouts, and only when
    ''' CheckOuts is given.
    ''' </summary>
    Public Sub UpdateWorstDeflections(WorstDefls As ClsWorstDefl_Collection, CheckOutPrefix As String, CheckOuts As ClsCheckOutput_Collection)
        Dim Defls As New ClsWorstDefl_Collection
        For Each JtDefl In Me
            With JtDefl
                Defls.Add(.Description, .Dres.Inches.Value, .DeflectionLimit.Inches.Value, .Ratio.All.Value, .Result, .LoadNum, .LoadDescription)
                WorstDefls.Add(.Description, .Dres.Inches.Value, .DeflectionLimit.Inches.Value, .Ratio.All.Value, .Result, .LoadNum, .LoadDescription)
            End With
        Next
        '2023-01-01: writing a worst deflection checkout was throwing a format exception.
        If CheckOuts IsNot Nothing Then Defls.CheckOut(CheckOutPrefix, CheckOuts)
    End Sub

    ''' <summary>
    ''' A JointNum of -1 or below selects every item; any other value selects only that joint's
    ''' entries.
    ''' </summary>
    Public Overloads Sub ConsoleWriteLine(Optional JointNum As Integer = -1, Optional Prefix As String = "", Optional Suffix As String = "")
        Dim JointDefls As List(Of String) = Me.Where(Function(JointDefl) JointNum <= -1 OrElse JointDefl.Joint.Num = JointNum).Select(Function(JointDefl) ($"Dx: {JointDefl.Dx.DisplayValueFormatted}, " &
               $"Dy: {JointDefl.Dy.DisplayValueFormatted}, " &
               $"Dz: {JointDefl.Dz.DisplayValueFormatted}, " &
               $"Rx: {JointDefl.Rx.DisplayValueFormatted}, " &
               $"Ry: {JointDefl.Ry.DisplayValueFormatted}, " &
               $"Rz: {JointDefl.Rz.DisplayValueFormatted}" _
               )).ToList
        If JointDefls.Count > 0 Then
        End If
    End Sub
    ''' <summary>
    ''' Calls the single-joint overload once per restraint, passing the restraint description as a
    ''' bracketed suffix.
    ''' </summary>
    Public Overloads Sub ConsoleWriteLine(Restraints As ClsJointRestraint_Collection, Optional Prefix As String = "")
        For Each CurrentJointRestraint In Restraints
            ConsoleWriteLine(CurrentJointRestraint.JointNum, Prefix, $" [{CurrentJointRestraint.Desc}]")
        Next
    End Sub


End Class
