''' <summary>
''' Holds one support reaction: three forces and three moments at a joint for one load number. The
''' six components are unit-aware quantities, and every method reads and writes their raw values in
''' pounds and pound-inches. Construction, Clone, Add_To, Subtract and Multiply all work on those
''' base-unit values, so no unit conversion happens inside the class. Shear and Moment combine only
''' the X and Z components. CheckOut turns the six components into keyed text entries on an output
''' collection, while LoadNum, Iteration and Tags are inherited from FEA_Base because this class
''' does not declare them.
''' </summary>
<Serializable>
Public Class ClsReactions
    Inherits FEA_Base


    Private _Description As String
    Public Property Description As String
        Get
            Return _Description
        End Get
        Set(value As String)
            _Description = value
        End Set
    End Property

    ''' <summary>
    ''' Binds UI metadata to Description through NameOf, so renaming the property keeps the binding.
    ''' </summary>
    Private _DescriptionUI As New UIString(Me, NameOf(Description), "Description", "Description of Reaction", "DescriptionUI")
    Public ReadOnly Property DescriptionUI As UIString
        Get
            Return _DescriptionUI
        End Get
    End Property


    ''' <summary>
    ''' Each force receives this object as its first argument and PublicConst.Sign.Signed, and its
    ''' label is an HTML subscript such as F with subscript x.
    ''' </summary>
    Private _Fx As New Units.Force(Me, Html.Subscript("F", "x"), "Reaction Force in X Direction", , PublicConst.Sign.Signed, "Fx")
    Public Property Fx As Units.Force
        Get
            Return _Fx
        End Get
        Set(value As Units.Force)
            _Fx = value
        End Set
    End Property '_Fx
    Private _Fy As New Units.Force(Me, Html.Subscript("F", "y"), "Reaction Force in Y Direction", , PublicConst.Sign.Signed, "Fy")
    Public Property Fy As Units.Force
        Get
            Return _Fy
        End Get
        Set(value As Units.Force)
            _Fy = value
        End Set
    End Property '_Fy
    Private _Fz As New Units.Force(Me, Html.Subscript("F", "z"), "Reaction force in Z Direction", , PublicConst.Sign.Signed, "Fz")
    Public Property Fz As Units.Force
        Get
            Return _Fz
        End Get
        Set(value As Units.Force)
            _Fz = value
        End Set
    End Property '_Fz


    ''' <summary>
    ''' The moments also set SetDefaultKipFt_KNm, which none of the force fields set.
    ''' </summary>
    Private _Mx As New Units.Moment(Me, Html.Subscript("M", "x"), "Reaction Moment about X Axis", , PublicConst.Sign.Signed, "Mx") With {.SetDefaultKipFt_KNm = True}
    Public Property Mx As Units.Moment
        Get
            Return _Mx
        End Get
        Set(value As Units.Moment)
            _Mx = value
        End Set
    End Property '_Mx
    Private _My As New Units.Moment(Me, Html.Subscript("M", "y"), "Reaction Moment about Y Axis", , PublicConst.Sign.Signed, "My") With {.SetDefaultKipFt_KNm = True}
    Public Property My As Units.Moment
        Get
            Return _My
        End Get
        Set(value As Units.Moment)
            _My = value
        End Set
    End Property '_My
    Private _Mz As New Units.Moment(Me, Html.Subscript("M", "z"), "Reaction Moment about Z Axis", , PublicConst.Sign.Signed, "Mz") With {.SetDefaultKipFt_KNm = True}
    Public Property Mz As Units.Moment
        Get
            Return _Mz
        End Get
        Set(value As Units.Moment)
            _Mz = value
        End Set
    End Property '_Mz


    ''' <summary>
    ''' BaseOverride names the inherited LoadNum rather than this property's own name.
    ''' </summary>
    Private _LoadNumUnits As New Units.Integer(Me, "Load Number", "Load Number", , PublicConst.Sign.Signed, "LoadNumUnits") With {.BaseOverride = NameOf(LoadNum)}
    Public Property LoadNumUnits As Units.Integer
        Get
            Return _LoadNumUnits
        End Get
        Set(ByVal value As Units.Integer)
            _LoadNumUnits = value
        End Set
    End Property '_LoadNumUnits

    Private _JointNum As Integer
    ''' <summary>
    ''' Joint associated with reaction
    ''' </summary>
    Public Property JointNum As Integer
        Get
            Return _JointNum
        End Get
        Set(value As Integer)
            _JointNum = value
        End Set
    End Property

    Public Function IsMoment() As Boolean
        ' Returns True as soon as any one moment component fails IsZero(1); the checks
        ' short-circuit from X to Y to Z.
        Return Not Mx.PoundInch.IsZero(1) OrElse Not My.PoundInch.IsZero(1) OrElse Not Mz.PoundInch.IsZero(1)
    End Function


    Public Function Shear() As Double
        ' Resultant of Fx and Fz only, and Fy is ignored whatever its value: Fx=3 and Fz=4 give 5
        ' pounds.
        Return (Fx.Pounds ^ 2 + Fz.Pounds ^ 2) ^ 0.5
    End Function
    Public Function Moment() As Double
        ' My is excluded in the same way: Mx=6 and Mz=8 give 10 pound-inches.
        Return (Mx.PoundInch ^ 2 + Mz.PoundInch ^ 2) ^ 0.5
    End Function
    ''' <summary>
    ''' Instantiate empty ClsReactions object
    ''' </summary>
    Public Sub New()
    End Sub
    ''' <summary>
    ''' Instantiate ClsReactions object with specified values
    ''' </summary>
    Public Sub New(ByVal _JointNum As Integer, ByVal _LoadNum As Integer, ByVal _Fx As Double, ByVal _Fy As Double, ByVal _Fz As Double, ByVal _Mx As Double, ByVal _My As Double, ByVal _Mz As Double, Optional _Iteration As Integer = 0, Optional _Tags As List(Of String) = Nothing)


        ' The raw doubles are taken as pounds and pound-inches, and Tags is stored even when it is
        ' Nothing.
        JointNum = _JointNum
        LoadNum = _LoadNum
        Fx.Pounds.Value = _Fx
        Fy.Pounds.Value = _Fy
        Fz.Pounds.Value = _Fz
        Mx.PoundInch.Value = _Mx
        My.PoundInch.Value = _My
        Mz.PoundInch.Value = _Mz
        Iteration = _Iteration
        Tags = _Tags
    End Sub
    ''' <summary>
    ''' Clone the object
    ''' </summary>
    Public Function Clone() As ClsReactions
        ' Tags are passed as Nothing rather than the original list, and the remaining base-class
        ' state is left to CloneBase.
        Dim NewClass = New ClsReactions(JointNum, LoadNum, Fx.Pounds.Value, Fy.Pounds.Value, Fz.Pounds.Value, Mx.PoundInch.Value, My.PoundInch.Value, Mz.PoundInch.Value, Iteration, Nothing)
        CloneBase(NewClass.With)
        ' Description is not a constructor parameter, so it has to be copied separately.
        NewClass.Description = Me.Description
        NewClass.JointNum = JointNum
        Return NewClass.With
    End Function
    ''' <summary>
    ''' Adds extension reaction
    ''' </summary>
    Public Sub Add_To(ByVal ReacAdd As ClsReactions)
        ' Each component is summed in base units, for example Fx 100 plus 50 gives 150. Afterward
        ' the load number and joint are taken from ReacAdd and Iteration is reset to 0, so the sum
        ' carries the added reaction's identity.
        Fx.Pounds.Value += ReacAdd.Fx.Pounds
        Fy.Pounds.Value += ReacAdd.Fy.Pounds
        Fz.Pounds.Value += ReacAdd.Fz.Pounds
        Mx.PoundInch.Value += ReacAdd.Mx.PoundInch
        My.PoundInch.Value += ReacAdd.My.PoundInch
        Mz.PoundInch.Value += ReacAdd.Mz.PoundInch
        LoadNum = ReacAdd.LoadNum
        Iteration = 0
        JointNum = ReacAdd.JointNum
    End Sub
    ''' <summary>
    ''' Subtract extension reaction
    ''' </summary>
    Public Sub Subtract(ByVal ReacSub As ClsReactions)
        ' Only the six components change here; unlike Add_To, LoadNum, JointNum and Iteration stay
        ' as they were.
        Fx.Pounds.Value -= ReacSub.Fx.Pounds
        Fy.Pounds.Value -= ReacSub.Fy.Pounds
        Fz.Pounds.Value -= ReacSub.Fz.Pounds
        Mx.PoundInch.Value -= ReacSub.Mx.PoundInch
        My.PoundInch.Value -= ReacSub.My.PoundInch
        Mz.PoundInch.Value -= ReacSub.Mz.PoundInch
    End Sub
    ''' <summary>
    ''' Multipy reaction by a factor
    ''' </summary>
    Public Sub Multiply(ByVal Factor As Double)
        ' All six components are scaled together: a factor of 1.5 turns Fx 200 into 300, a factor
        ' of 0 zeroes the reaction, and a negative factor flips every sign.
        Fx.Pounds.Value *= Factor
        Fy.Pounds.Value *= Factor
        Fz.Pounds.Value *= Factor
        Mx.PoundInch.Value *= Factor
        My.PoundInch.Value *= Factor
        Mz.PoundInch.Value *= Factor
    End Sub
    ''' <summary>
    ''' Add the line to the report.  Prefix to be any text for describing the reaction.  Ex.  _D=1.2D+1.6L+0.5Lr, or _1.2DL
    ''' </summary>
    Public Sub CheckOut(ByVal Prefix As String, ByVal CO As ClsCheckOutput_Collection)

        Dim JointString = String.Format("_JointNum_{0}", JointNum)
        Dim LoadString = String.Format("_LoadNum_{0}", LoadNum)
        Dim ItertationString = String.Format("_Iteration_{0}", Iteration)
        ' With Prefix "_1.2DL", joint 5, load 2 and iteration 0, the key stem becomes
        ' "_1.2DL_JointNum_5_LoadNum_2_Iteration_0".
        Prefix = Prefix & JointString & LoadString & ItertationString


        ' Values are written in pounds and pound-inches with three decimals whatever the display
        ' units, so 12.3456 becomes "12.346".
        CO.Add(String.Format("{0}_Fx", Prefix), Format(Fx.Pounds.Value, "0.000"))
        CO.Add(String.Format("{0}_Fy", Prefix), Format(Fy.Pounds.Value, "0.000"))
        CO.Add(String.Format("{0}_Fz", Prefix), Format(Fz.Pounds.Value, "0.000"))
        CO.Add(String.Format("{0}_Mx", Prefix), Format(Mx.PoundInch.Value, "0.000"))
        CO.Add(String.Format("{0}_My", Prefix), Format(My.PoundInch.Value, "0.000"))
        CO.Add(String.Format("{0}_Mz", Prefix), Format(Mz.PoundInch.Value, "0.000"))
    End Sub
End Class
