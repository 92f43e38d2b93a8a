' Holds one record of two integers, fifteen doubles and a comment string, marked Serializable so
' it can be serialized whole. The properties can be set one by one or all at once through SetAll.
Imports System.Data.OleDb
Imports System.Math
Imports System.Net.Security
Imports MathNet.Numerics


<Serializable>
Public Class ClsVariable_STS
    Public Sub New()
    End Sub
    Public Property Z1 As Integer
    Public Property Z2 As Integer
    Public Property El_z1 As Double
    Public Property El_z2 As Double
    Public Property Dm As Double
    Public Property Mr As Double
    Public Property MrBs As Double
    Public Property C2 As Double
    Public Property Lambda As Double
    Public Property R As Double
    Public Property Cm As Double
    Public Property Am As Double
    Public Property Gh As Double
    Public Property A1 As Double
    Public Property A2 As Double
    Public Property Ahat As Double
    Public Property Comment As String

    ''' <summary>
    ''' Parameters are assigned in their own order, not the property declaration order: Setahat
    ''' comes before SetA1 and SetA2, while Ahat is declared after A1 and A2. Callers must pass the
    ''' values in parameter order, or Ahat and the A values will be swapped.
    ''' </summary>
    Public Sub SetAll(Setz1 As Integer, Setz2 As Integer, SetEl_z1 As Double, SetEl_z2 As Double, SetDm As Double, Setmr As Double, SetmrBs As Double, SetC2 As Double, SetLambda As Double, SetR As Double, SetCm As Double, Setam As Double, Setgh As Double, Setahat As Double, SetA1 As Double, SetA2 As Double, SetComment As String)
        Z1 = Setz1
        Z2 = Setz2
        El_z1 = SetEl_z1
        El_z2 = SetEl_z2
        Dm = SetDm
        Mr = Setmr
        MrBs = SetmrBs
        C2 = SetC2
        Lambda = SetLambda
        R = SetR
        Cm = SetCm
        Am = Setam
        Gh = Setgh
        Ahat = Setahat
        A1 = SetA1
        A2 = SetA2
        Comment = SetComment
    End Sub
    Public Sub ConsoleWriteline()

    End Sub
End Class
