''' <summary>
''' Holds one member end's three force and three moment components for a load number, with copying,
''' accumulation and resultant helpers. StartOrEnd uses 1 and 2, the TypeForces values; LoadNum,
''' Iteration and Tags are assigned here but are not declared in this class. Add_To sums another end
''' force into this one component by component and adopts its identity fields. Mres and Fres return
''' the square root of the sum of squares of the chosen components, and 0 if an exception is raised.
''' </summary>
<Serializable>
Public Class ClsMembEndForce
    Inherits FEA_Base

    Public Property MembNum As Integer
    Public Property StartOrEnd As Integer   '1 if at the start 2 if at the end
    Public Enum TypeForces
        Start = 1
        End_ = 2
    End Enum
    Public Property Fx As Double
    Public Property Fy As Double
    Public Property Fz As Double
    Public Property Mx As Double
    Public Property My As Double
    Public Property Mz As Double

    'Constructor
    Public Sub New()

    End Sub

    Public Function Clone() As ClsMembEndForce
        Dim Cloned As New ClsMembEndForce()

        'Copy the FEA_Base Properties
        Me.CloneBase(Cloned.With)

        'Copy the Access Properties 
        With Cloned
            .MembNum = MembNum
            .StartOrEnd = StartOrEnd
            .Fx = Fx
            .Fy = Fy
            .Fz = Fz
            .Mx = Mx
            .My = My
            .Mz = Mz
        End With

        Return Cloned.With

    End Function

    Private Sub SetDoubleForce(_MembNum As Integer, _StartOrEnd As Integer, _ForceType As Integer, _LoadNum As Integer, _Force As Double)

        'Set the member number and load
        MembNum = _MembNum
        StartOrEnd = _StartOrEnd
        LoadNum = _LoadNum

        'Set the Force and Moments
        Select Case _ForceType
            ' Codes 1 to 6 map to Fx, Fy, Fz, Mx, My and Mz in that order; any other code sets
            ' only the member, end and load number.
            Case 1
                Fx = _Force
            Case 2
                Fy = _Force
            Case 3
                Fz = _Force
            Case 4
                Mx = _Force
            Case 5
                My = _Force
            Case 6
                Mz = _Force
        End Select

    End Sub

    Public Sub SetAllForces(_MembNum As Integer, _StartOrEnd As Integer, _LoadNum As Integer, _Fx As Double, _Fy As Double, _Fz As Double, _Mx As Double, _My As Double, _Mz As Double, Optional ByVal _Iteration As Integer = 0, Optional _Tags As List(Of String) = Nothing)

        'Set the member number
        MembNum = _MembNum
        StartOrEnd = _StartOrEnd
        LoadNum = _LoadNum

        'Set the Force and Moments
        Fx = _Fx
        Fy = _Fy
        Fz = _Fz
        Mx = _Mx
        My = _My
        Mz = _Mz

        Iteration = _Iteration

        Tags = _Tags

    End Sub

    Public Sub Add_To(ForceAdd As ClsMembEndForce)

        ' Components are summed into a temporary object and then copied back, and the member, end
        ' and load number are taken from ForceAdd. Iteration is reset to 0, and Tags is left
        ' unchanged.
        With New ClsMembEndForce() With {.Fx = Fx + ForceAdd.Fx, .Fy = Fy + ForceAdd.Fy, .Fz = Fz + ForceAdd.Fz, .Mx = Mx + ForceAdd.Mx, .My = My + ForceAdd.My,
                                        .Mz = Mz + ForceAdd.Mz, .LoadNum = ForceAdd.LoadNum, .Iteration = 0, .MembNum = ForceAdd.MembNum, .StartOrEnd = ForceAdd.StartOrEnd}

            Fx = .Fx
            Fy = .Fy
            Fz = .Fz
            Mx = .Mx
            My = .My
            Mz = .Mz

            LoadNum = .LoadNum
            Iteration = 0

            MembNum = .MembNum
            StartOrEnd = .StartOrEnd

        End With

    End Sub

    Public Function Mres(Optional ByVal Incl_Mx As Boolean = True, Optional ByVal Incl_My As Boolean = True, Optional ByVal Incl_Mz As Boolean = True) As Double

        Try

            Dim MmajX As Double
            Dim MmajY As Double
            Dim MminZ As Double

            'Resultant Moments
            If Incl_Mx Then MmajX = Mx
            If Incl_My Then MmajY = My
            If Incl_Mz Then MminZ = Mz

            ' Components left out keep their default of 0; for example, Mx=3, My=4 with Mz
            ' excluded gives 5.
            Mres = ((MmajX) ^ 2 + (MmajY) ^ 2 + (MminZ) ^ 2) ^ 0.5

        Catch ex As Exception

            Mres = 0

        End Try

    End Function

    Private Function Fres(ByVal Incl_Fx As Boolean, ByVal Incl_Fy As Boolean, ByVal Incl_Fz As Boolean) As Double

        Try
            Dim FX_Out As Double
            Dim FY_Out As Double
            Dim FZ_Out As Double

            'Force X
            If Incl_Fx Then FX_Out = Fx

            'Force Y 
            If Incl_Fy Then FY_Out = Fy

            'Force Z
            If Incl_Fz Then FZ_Out = Fz

            ' This uses the same square root of the sum of squares as Mres, applied to the forces
            ' and with the same default of 0 for excluded terms.
            Fres = ((FX_Out) ^ 2 + (FY_Out) ^ 2 + (FZ_Out) ^ 2) ^ 0.5

        Catch ex As Exception

            Fres = 0

        End Try

    End Function

End Class
