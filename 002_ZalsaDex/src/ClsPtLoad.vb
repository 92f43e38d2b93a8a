' Holds one point-load case applied at a lug: three forces in kips and three moments in
' kip-inches, plus a number, a description and a lug label used to tag output. Values come in
' through the constructors, the Units properties and FileIO. Setting Description runs Validate,
' which posts warnings and is guarded by the inherited DisableValidation flag. Derived values are
' recomputed on every read: Fin and Fout split the force against the InPlane normal, and the OPF
' properties add Fout onto one axis. The Local properties rotate forces and moments into the axes
' last given to SetLocalCoordinates, through a cached matrix.
Imports devDept.Geometry

<Serializable>
Public Class ClsPtLoad
    Inherits WPFNotificationsBase
    Implements IUserInput, ValretroFileIO.IFileIO

#Region "Constructors"
    ''' <summary>
    ''' Validation is switched on only at the end, so this form leaves every value at its field
    ''' default.
    ''' </summary>
    Sub New()
        DisableValidation = False
    End Sub

    ''' <summary>
    ''' Forces are taken in kips and moments in kip-inches. The Description assignment calls
    ''' Validate, which does its work only if the inherited flag is already false; the final
    ''' assignment turns validation on for later edits.
    ''' </summary>
    Sub New(LC As Integer, Desc As String, _LugDesc As String, _Fx As Double, _Fy As Double, _Fz As Double, _Mx As Double, _My As Double, _Mz As Double, _InPlane As Plane, _OutPlaneFactor As Double)
        Me.Num = LC
        Me.Description = Desc
        Me.LugDescription = _LugDesc
        Fx.Kips.Value = _Fx
        Fy.Kips.Value = _Fy
        Fz.Kips.Value = _Fz
        Mx.KipInch.Value = _Mx
        My.KipInch.Value = _My
        Mz.KipInch.Value = _Mz
        InPlane = _InPlane
        OutPlaneFactor.Value = _OutPlaneFactor
        DisableValidation = False
    End Sub

    ''' <summary>
    ''' Short form for a bare force set: load number 1, an empty description, and moments that
    ''' default to zero, while InPlane and OutPlaneFactor keep their defaults.
    ''' </summary>
    Sub New(_Fx As Double, _Fy As Double, _Fz As Double, Optional _Mx As Double = 0, Optional _My As Double = 0, Optional _Mz As Double = 0)
        Me.Num = 1
        Me.Description = ""
        Fx.Kips.Value = _Fx
        Fy.Kips.Value = _Fy
        Fz.Kips.Value = _Fz
        Mx.KipInch.Value = _Mx
        My.KipInch.Value = _My
        Mz.KipInch.Value = _Mz
        DisableValidation = False
    End Sub
#End Region

#Region "Name and Labels"

    Public Property Num As Integer
    Public Property LugDescription As String = ""

    ''' <summary>
    ''' Plane whose normal separates in-plane from out-of-plane force; only the full constructor or
    ''' SetLocalCoordinates changes it from XY.
    ''' </summary>
    Private Property InPlane As Plane = Plane.XY

    Public Property OutPlaneFactor As New Units.Dimensionless(Me, "OPF", "Out-of-Plane Factor", Nothing, PublicConst.Sign.Signed, "OutPlaneFactor") With {.SetDefaultPercentage = True}

    Private _Description As String

    ''' <summary>
    ''' Every assignment revalidates, so a blank description raises its warning at once.
    ''' </summary>
    Public Property Description As String
        Get
            Return _Description
        End Get
        Set(value As String)
            _Description = value
            Validate()
        End Set
    End Property
    Public Property DescriptionUI As New UIString(Me, "Description", "Load Description", "Enter a description to identify the load case being entered.  This description will be included in the output to help identify the load.", "DescriptionUI") With {.Description = "Description", .Justify = HorizontalAlignment.Left}

    Public Function LoadLugLong() As String
        Return $"(Load # {Num}){LugDescription.ColonFront}"
    End Function

    Public Function LoadShort() As String
        Return $"Load # {Num} "
    End Function
    ''' <summary>
    ''' In lift-system mode the full lug description leads, followed by colons. Otherwise it is cut
    ''' to its first 7 characters and trimmed, so lug "North Lug A" with load 3 gives "North L|Load
    ''' #3 ". A blank lug description gives just "Load #3 ".
    ''' </summary>
    Public Function LugLoadShort() As String
        If PublicConst.IsLiftSys Then
            If IsBlank(LugDescription) Then Return $"Load #{Num} " Else Return $"{LugDescription}: Load #{Num}: "
        Else
            If IsBlank(LugDescription) Then Return $"Load #{Num} " Else Return $"{Left(LugDescription, 7).Trim}|Load #{Num} "
        End If
    End Function

    Function Hdr() As String
        Return $"Load # {Num} (Load Desc = {Description})"
    End Function
    ''' <summary>
    ''' Uses the same 7-character lug prefix as LugLoadShort outside lift-system mode, followed by
    ''' the header text; with a blank lug description only the header form is returned.
    ''' </summary>
    Function LoadCaseDescription() As String
        If IsBlank(LugDescription) Then Return $"Load #{Num} (Load Desc = {Description})"
        Return Left(LugDescription, 7).Trim & "|" & $"Load #{Num} (Load Desc = {Description})"
    End Function

#End Region

#Region "Applied Forces"

    ''' <summary>
    ''' Scales each quantity through its Value, the three OPF results included. Apply_Fac instead
    ''' scales only the six inputs, through their kip and kip-inch values.
    ''' </summary>
    Public Sub ApplyFactor(Factor As Double)
        Fx.Value *= Factor
        Fy.Value *= Factor
        Fz.Value *= Factor
        Mx.Value *= Factor
        My.Value *= Factor
        Mz.Value *= Factor
        FxOPF.Value *= Factor
        FyOPF.Value *= Factor
        FzOPF.Value *= Factor
    End Sub

    ''' <summary>
    ''' Wraps Num as a Units value so it can appear in output tables; reads return Num.
    ''' </summary>
    Property LoadNum As New Units.Integer(Me, "Load #", "Load Number", Nothing, PublicConst.Sign.Signed, "LoadNum") With {.BaseOverrideGet = Function(x As ClsPtLoad) x.Num}
    Property Fx As New Units.Force(Me, Html.Subscript("F", "x"), "Force acting in X direction", "Force being applied in the X direction.  Can be entered as + or -, but for symmetrical lugs this has no impact. The sign can be important for lugs that are attached to cylinders because the local stress could be impacted.", PublicConst.Sign.Signed, "Fx") With {.SetDefaultKipKN = True}
    ''' <summary>
    ''' Reads return Fx plus Fout only when FoutDirection picks X, with Fout multiplied by
    ''' SignFactor of Fx; for any other direction this equals Fx. FyOPF and FzOPF follow the same
    ''' rule for their own axes.
    ''' </summary>
    Property FxOPF As New Units.Force(Me, Html.Subscript("F", "x"), "Force acting in X direction", Nothing, PublicConst.Sign.Signed, "FxOPF") With {.BaseOverrideGet = Function(x As ClsPtLoad) x.Fx.Pounds + If(FoutDirection() = "X", x.Fout.Pounds, 0) * SignFactor(x.Fx.Pounds.Value), .SetDefaultKipKN = True}
    Property Fy As New Units.Force(Me, Html.Subscript("F", "y"), "Force acting in Y direction", "Force being applied in the Y direction.  Can only be entered as positive, since lifting is in +Y Direction.", PublicConst.Sign.UnSigned, "Fy") With {.SetDefaultKipKN = True}
    Property FyOPF As New Units.Force(Me, Html.Subscript("F", "y"), "Force acting in Y direction", Nothing, PublicConst.Sign.Signed, "FyOPF") With {.BaseOverrideGet = Function(x As ClsPtLoad) x.Fy.Pounds + If(FoutDirection() = "Y", x.Fout.Pounds, 0) * SignFactor(x.Fy.Pounds.Value), .SetDefaultKipKN = True}
    Property Fz As New Units.Force(Me, Html.Subscript("F", "z"), "Force acting in Z direction", "Force being applied in the Z direction. Can be entered as + or -, but for symmetrical lugs this has no impact. The sign can be important for lugs that are attached to cylinders because the local stress could be impacted.", PublicConst.Sign.Signed, "Fz") With {.SetDefaultKipKN = True}
    Property FzOPF As New Units.Force(Me, Html.Subscript("F", "z"), "Force acting in Z direction", Nothing, PublicConst.Sign.Signed, "FzOPF") With {.BaseOverrideGet = Function(x As ClsPtLoad) x.Fz.Pounds + If(FoutDirection() = "Z", x.Fout.Pounds, 0) * SignFactor(x.Fz.Pounds.Value), .SetDefaultKipKN = True}

    ReadOnly Property Fin As Units.Force
        Get
            Dim vec As New Vector3D(Fx.Pounds, Fy.Pounds, Fz.Pounds)
            Dim zVec As Vector3D = InPlane.AxisZ
            ' Removes the component along the plane normal, since vec minus (vec·n / |n|²)·n
            ' leaves the in-plane part. With InPlane XY and a force of (3, 4, 12) lb, the
            ' projection is (0, 0, 12) and Fin is 5 lb.
            Dim vecProjectd As Vector3D = Vector3D.Dot(vec, zVec) / zVec.LengthSquared * zVec
            Dim vecSubtractd As Vector3D = vec - vecProjectd
            Dim calc As String
            ' The calc text only labels the formula, leaving out the force on the axis
            ' FoutDirection picks; the value itself comes from the projection above.
            Select Case FoutDirection()
                Case "X"
                    calc = $"({Fy.Squared}+{Fz.Squared}){"".SquareRoot}"
                Case "Y"
                    calc = $"({Fx.Squared}+{Fz.Squared}){"".SquareRoot}"
                Case Else
                    calc = $"({Fx.Squared}+{Fy.Squared}){"".SquareRoot}"
            End Select
            Dim rtn As New Units.Force(Me, Html.Subscript("F", "in"), $"In-Plane Force: {calc}", Nothing, PublicConst.Sign.Signed, "Fin") With {.SetDefaultValue = Units.Force.From.Pounds(vecSubtractd.Length), .SetDefaultKipKN = True}

            Return rtn
        End Get
    End Property

    ReadOnly Property Fout As Units.Force
        Get
            ' Each branch yields Fin times OutPlaneFactor, so the magnitude does not depend on
            ' direction; FoutDirection only decides which OPF property receives it.
            Dim val As Double
            Select Case FoutDirection()
                Case "X"
                    val = Fin.Pounds * OutPlaneFactor
                Case "Y"
                    val = Fin.Pounds * OutPlaneFactor
                Case Else
                    val = Fin.Pounds * OutPlaneFactor
            End Select
            Dim rtn As New Units.Force(Me, Html.Subscript("F", "out"), $"Out-of-Plane Force: {Fin}•{OutPlaneFactor}", Nothing, PublicConst.Sign.Signed, "Fout") With {.SetDefaultValue = Units.Force.From.Pounds(val), .SetDefaultKipKN = True}

            Return rtn
        End Get
    End Property


    ''' <summary>
    ''' Picks the axis whose plane-equation coefficient has the largest magnitude, which is the
    ''' dominant direction of the plane normal. Ties go to X before Y and Y before Z. For the XY
    ''' plane the normal lies along Z, so the result is "Z".
    ''' </summary>
    Private Function FoutDirection() As String
        Dim eq As PlaneEquation = InPlane.Equation
        Dim absA As Double = System.Math.Abs(eq.X)
        Dim absB As Double = System.Math.Abs(eq.Y)
        Dim absC As Double = System.Math.Abs(eq.Z)

        If absA >= absB AndAlso absA >= absC Then Return "X"
        If absB >= absA AndAlso absB >= absC Then Return "Y"
        Return "Z"
    End Function


    Property Mx As New Units.Moment(Me, Html.Subscript("M", "x"), "Moment about X", Nothing, PublicConst.Sign.Signed, "Mx") With {.SetDefaultKipIn_KNcm = True}
    Property My As New Units.Moment(Me, Html.Subscript("M", "y"), "Moment about Y", Nothing, PublicConst.Sign.Signed, "My") With {.SetDefaultKipIn_KNcm = True}
    Property Mz As New Units.Moment(Me, Html.Subscript("M", "z"), "Moment about Z", Nothing, PublicConst.Sign.Signed, "Mz") With {.SetDefaultKipIn_KNcm = True}

    ''' <summary>
    ''' Local axes default to the global ones until SetLocalCoordinates replaces them.
    ''' </summary>
    Private LocalXAxis As New Vector3D(1, 0, 0)
    Private LocalYAxis As New Vector3D(0, 1, 0)
    Private LocalZAxis As New Vector3D(0, 0, 1)
    ''' <summary>
    ''' Cached global-to-local matrix. It holds the initializer's instance until SetLocalCoordinates
    ''' sets it to Nothing, after which TransformationMatrix rebuilds it on first use.
    ''' </summary>
    Private _TransformationMatrix As New Transformation()

    Public ReadOnly Property UserInput As IEnumerable(Of IEntry) Implements IUserInput.UserInput
        Get
            ' Only the description and the three forces are offered for entry; the moments are
            ' not.
            Return {DescriptionUI, Fx, Fy, Fz}
        End Get
    End Property
    Public ReadOnly Property Help(Optional TOCLevel As Integer = 0, Optional HeaderTextHorizontalAlignment As System.Windows.HorizontalAlignment = System.Windows.HorizontalAlignment.Center) As ClsOutput_Collection Implements IUserInput.Help
        Get
            Dim rtn As New ClsOutput_Collection
            ' The extra guidance paragraph is added only when the application name matches in
            ' lower case; otherwise Nothing goes to the help builder.
            If Valretro_ApplicationInfo.AppInfo.Name.ToLower = "qualatia" Then
                With rtn
                    .AddLineMulti("Enter the loads that are to be applied at the center of the lug hole.  If there are multiple lugs, then only enter the loads to be applied to a single lug.  If there are two lugs then the load directions entered will be based upon the lug in the positive direction.  For example, if there are a pair of lugs and one is in the +Z and the other is in the -Z direction, the loads entered will be assumed to apply to the +Z lug. The loads should be entered based upon teh coordinate system indicated for the lugs, and then if necessary the software will transform those loads into the local coordinate system for the lug strong, weak and axial directions.", Nothing, System.Windows.HorizontalAlignment.Left, 12, General.HTMLFontStyle.Regular, 105)
                End With
            Else
                rtn = Nothing
            End If

            Return HelpBuilders.HelpBuilder.Standard(UserInput, "Loads", "Loads", "", "", rtn, TOCLevel, HeaderTextHorizontalAlignment)
        End Get
    End Property

    Public ReadOnly Property IsLoad As Boolean
        Get
            ' Moments alone do not count as a load; any nonzero force component in kips does.
            Return (Fx.Kips.IsNotZero OrElse Fy.Kips.IsNotZero) OrElse Fz.Kips.IsNotZero
        End Get
    End Property

    Public ReadOnly Property Fres As Units.Force
        Get
            ' The resultant is in kips, so forces of 3, 4 and 12 kips give 13 kips.
            Dim rtn As New Units.Force(Me, Html.Subscript("F", "res"), $"Resultant Force: ({_Fx.Superscript("2")}+{_Fy.Superscript("2")}+{_Fz.Superscript("2")}){Html.Superscript("", "0.5")}", Nothing, PublicConst.Sign.Signed, "Fres") With {.SetDefaultValue = Units.Force.From.Kips((Fx.Kips ^ 2 + Fy.Kips ^ 2 + Fz.Kips ^ 2) ^ 0.5)}
            Return rtn
        End Get
    End Property


    ''' <summary>
    ''' Lists only the three forces, with the note appended as a left-aligned line when it is not
    ''' blank.
    ''' </summary>
    Function Load_Output(Optional SpecialNote As String = "") As ClsOutput_Collection
        Dim rtn As New ClsOutput_Collection
        rtn.Add(Fx)
        rtn.Add(Fy)
        rtn.Add(Fz)

        With rtn
            If Not ValretroFunctions.IsBlank(SpecialNote) Then .AddLine(SpecialNote, Nothing, System.Windows.HorizontalAlignment.Left, 12, General.HTMLFontStyle.Regular)
        End With

        Return rtn
    End Function
    Public Sub Apply_Fac(Fac As Double)
        Fx.Kips.Value *= Fac
        Fy.Kips.Value *= Fac
        Fz.Kips.Value *= Fac
        Mx.KipInch.Value *= Fac
        My.KipInch.Value *= Fac
        Mz.KipInch.Value *= Fac
    End Sub

    ''' <summary>
    ''' Each key is the prefix plus a fixed tag, so several loads can be kept apart by prefix.
    ''' Forces go through their kip values and moments through kip-inch values, and every default is
    ''' 0.
    ''' </summary>
    Public Overrides Sub FileIO(prefix As String) Implements ValretroFileIO.IFileIO.FileIO
        LineIO(prefix & "LOADNUM", Num, 0)
        LineIO(prefix & "DESCRIPTION", Description, "")
        Fx.Kips.LineIO(prefix & "FX", 0)
        Fy.Kips.LineIO(prefix & "FY", 0)
        Fz.Kips.LineIO(prefix & "FZ", 0)
        Mx.KipInch.LineIO(prefix & "MX", 0)
        My.KipInch.LineIO(prefix & "MY", 0)
        Mz.KipInch.LineIO(prefix & "MZ", 0)
    End Sub

    Public Overrides Sub Validate()
        ' The flag also acts as a re-entrancy guard. It is set before any work so that property
        ' changes made here cannot start a nested Validate, and it is cleared at the end.
        If DisableValidation Then Exit Sub
        DisableValidation = True
        Me.Header = "Point Loads"

        ' Errors are rebuilt from scratch on every pass, so warnings from an earlier state do not
        ' linger.
        ClearErrorsAll()

        Fx.Kips.ValueMeets("<", 1000, "This force seems unusually large, please verify units are correct.", True, True, 0.01)
        Fy.Kips.ValueMeets("<", 1000, "This force seems unusually large, please verify units are correct.", True, True, 0.01)
        Fz.Kips.ValueMeets("<", 1000, "This force seems unusually large, please verify units are correct.", True, True, 0.01)

        ' The zero-load check sums absolute values so that opposite signs cannot cancel. Each
        ' force gets the same warning, so it shows next to every entry.
        If (Fx.Kips.Value.Abs + Fy.Kips.Value.Abs + Fz.Kips.Value.Abs).IsZero(0.0001) Then
            Fx.AddWarning("At least one load must be entered")
            Fy.AddWarning("At least one load must be entered")
            Fz.AddWarning("At least one load must be entered")
        End If
        If ValretroFunctions.IsBlank(Description) Then AddWarning("Description", "Please enter a description since the description is used heavily in the calculation output.", Header)

        DisableValidation = False

    End Sub

    ''' <summary>
    ''' The axes are given in global coordinates. Clearing the cached matrix forces a rebuild with
    ''' the new axes. Overrides only alter the local result objects, and InPlane is replaced only
    ''' when a plane is passed.
    ''' </summary>
    Public Sub SetLocalCoordinates(_localX As Vector3D, _localY As Vector3D, _localZ As Vector3D, Optional FxOverride As Units.Force = Nothing, Optional FyOverride As Units.Force = Nothing, Optional FzOverride As Units.Force = Nothing, Optional MxOverride As Units.Moment = Nothing, Optional MyOverride As Units.Moment = Nothing, Optional MzOverride As Units.Moment = Nothing, Optional _InPlane As Plane = Nothing)
        LocalXAxis = _localX
        LocalYAxis = _localY
        LocalZAxis = _localZ
        _TransformationMatrix = Nothing
        UpdateLocalForce(FxLocal, FxOverride)
        UpdateLocalForce(FyLocal, FyOverride)
        UpdateLocalForce(FzLocal, FzOverride)
        UpdateLocalForce(MxLocal, MxOverride)
        UpdateLocalForce(MyLocal, MyOverride)
        UpdateLocalForce(MzLocal, MzOverride)
        If _InPlane IsNot Nothing Then InPlane = _InPlane
    End Sub
    ''' <summary>
    ''' Copies the override's Parameter, Description and Header onto the existing local quantity and
    ''' keeps that object; a Nothing override leaves it unchanged.
    ''' </summary>
    Private Sub UpdateLocalForce(OldForce As Parameter, NewForce As Parameter)
        If NewForce IsNot Nothing Then
            OldForce.Parameter = NewForce.Parameter
            OldForce.Description = NewForce.Description
            OldForce.Header = NewForce.Header
        End If
    End Sub

    Public Function TransformationMatrix() As Transformation
        If _TransformationMatrix Is Nothing Then
            _TransformationMatrix = New devDept.Geometry.Transformation()

            ' Axes are normalized in place so the matrix holds unit directions even when callers
            ' pass scaled vectors.
            LocalXAxis.Normalize()
            LocalYAxis.Normalize()
            LocalZAxis.Normalize()

            _TransformationMatrix.Identity()

            ' The local axes fill the columns, which gives a local-to-global rotation, and
            ' inverting it maps global vectors into local components. With axes X=(0,1,0),
            ' Y=(-1,0,0) and Z=(0,0,1), a global force of (10,0,0) becomes (0,-10,0) locally.
            _TransformationMatrix(0, 0) = LocalXAxis.X
            _TransformationMatrix(0, 1) = LocalYAxis.X
            _TransformationMatrix(0, 2) = LocalZAxis.X

            _TransformationMatrix(1, 0) = LocalXAxis.Y
            _TransformationMatrix(1, 1) = LocalYAxis.Y
            _TransformationMatrix(1, 2) = LocalZAxis.Y

            _TransformationMatrix(2, 0) = LocalXAxis.Z
            _TransformationMatrix(2, 1) = LocalYAxis.Z
            _TransformationMatrix(2, 2) = LocalZAxis.Z

            _TransformationMatrix.Invert()
        End If
        Return _TransformationMatrix
    End Function
    Private Function VectorLocalForces() As Vector3D
        ' Forces are rotated using their pound values; the local force properties read these
        ' components through BaseOverrideGet.
        Dim vector As New Vector3D(Fx.Pounds.Value, Fy.Pounds.Value, Fz.Pounds.Value)
        vector.TransformBy(TransformationMatrix)
        Return vector
    End Function
    Private Function VectorLocalMoments() As Vector3D
        ' Moments are rotated using their pound-foot values, with the same matrix as the forces.
        Dim vector As New Vector3D(Mx.PoundFoot, My.PoundFoot, Mz.PoundFoot)
        vector.TransformBy(TransformationMatrix)
        Return (vector)
    End Function
    ''' <summary>
    ''' Each local result rebuilds and rotates the whole vector on every read, then keeps one
    ''' component.
    ''' </summary>
    ReadOnly Property FxLocal As Units.Force = New Units.Force(Me, Html.Subscript("F", "xl"), "Local Force in X direction", Nothing, PublicConst.Sign.Signed, "FxLocal") With {.SetDefaultKipKN = True, .BaseOverrideGet = Function(x As ClsPtLoad) x.VectorLocalForces.X}
    ReadOnly Property FyLocal As Units.Force = New Units.Force(Me, Html.Subscript("F", "yl"), "Local Force in Y direction", Nothing, PublicConst.Sign.Signed, "FyLocal") With {.SetDefaultKipKN = True, .BaseOverrideGet = Function(x As ClsPtLoad) x.VectorLocalForces.Y}
    ReadOnly Property FzLocal As Units.Force = New Units.Force(Me, Html.Subscript("F", "zl"), "Local Force in Z direction", Nothing, PublicConst.Sign.Signed, "FzLocal") With {.SetDefaultKipKN = True, .BaseOverrideGet = Function(x As ClsPtLoad) x.VectorLocalForces.Z}
    ReadOnly Property MxLocal As Units.Moment = New Units.Moment(Me, Html.Subscript("M", "xl"), "Local Moment about X", Nothing, PublicConst.Sign.Signed, "MxLocal") With {.SetDefaultKipIn_KNcm = True, .BaseOverrideGet = Function(x As ClsPtLoad) x.VectorLocalMoments.X}
    ReadOnly Property MyLocal As Units.Moment = New Units.Moment(Me, Html.Subscript("M", "yl"), "Local Moment about Y", Nothing, PublicConst.Sign.Signed, "MyLocal") With {.SetDefaultKipIn_KNcm = True, .BaseOverrideGet = Function(x As ClsPtLoad) x.VectorLocalMoments.Y}
    ReadOnly Property MzLocal As Units.Moment = New Units.Moment(Me, Html.Subscript("M", "zl"), "Local Moment about Z", Nothing, PublicConst.Sign.Signed, "MzLocal") With {.SetDefaultKipIn_KNcm = True, .BaseOverrideGet = Function(x As ClsPtLoad) x.VectorLocalMoments.Z}

#End Region

End Class
