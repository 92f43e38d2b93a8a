' Turns lists of stress-check collections into report output and holds a weight with its centre of
' gravity. OutputLoad and OutputWorstCase take one check per collection, chosen by load number or
' by highest unity ratio, and add its output at the given TOC level. ClsWtCog stores the weight
' and the X, Y, Z coordinates as unit-aware values. It draws a downward arrow and a weight label
' at the centre of gravity.
Imports System.Drawing
Imports devDept
Imports ZalsaDex

Public Module ModuleStressCheck
    Public Function OutputLoad(StressChecks As List(Of ClsStressCheckCollection), TOCLevel As Integer, Load As ClsPtLoad) As ClsOutput_Collection
        Dim OutputColl As New ClsOutput_Collection
        For Each StrCheck In StressChecks
            ' GetStressCheck picks the first check in the collection whose load number equals
            ' Load.Num.
            OutputColl.Add(StrCheck.GetStressCheck(Load).Output(TOCLevel))
        Next
        Return OutputColl
    End Function

    Public Function OutputWorstCase(StressChecks As List(Of ClsStressCheckCollection), TOCLevel As Integer) As ClsOutput_Collection
        Dim OutputColl As New ClsOutput_Collection
        For Each StrCheck In StressChecks
            ' An empty collection gives Nothing from WorstCase, and the null-conditional then adds
            ' Nothing to the output.
            OutputColl.Add(StrCheck.WorstCase()?.Output(TOCLevel))
        Next
        Return OutputColl
    End Function
End Module

<Serializable> Public Class ClsStressCheckCollection
    Inherits List(Of IStressCheck)
    Sub New()
        MyBase.New
    End Sub
    Sub New(StressChecks As IEnumerable(Of IStressCheck))
        MyBase.New(StressChecks)
    End Sub
    ''' <summary>
    ''' The Where predicate reads MaxRatio while the loop updates it, so each check yielded beats
    ''' the running maximum. For example, ratios 0.5, 0.9, 0.7 yield 0.5 then 0.9, and the 0.9 check
    ''' is returned. Ties keep the earlier check, and if no ratio exceeds 0 the first item is
    ''' returned.
    ''' </summary>
    Public Function WorstCase() As IStressCheck
        If Not Me.HasItems Then Return Nothing
        Dim MaxRatio As Double = 0
        Dim Retval As IStressCheck = Me(0)
        For Each strCheck In Me.Where(Function(StressCheck1) StressCheck1.UnityRatio.Value > MaxRatio)
            Retval = strCheck
            MaxRatio = strCheck.UnityRatio.Value
        Next
        Return Retval
    End Function

    Public Function GetStressCheck(Load As ClsPtLoad) As IStressCheck
        Return Me.FirstOrDefault(Function(StressCheck) StressCheck.Load.Num = Load.Num)
    End Function

    ''' <summary>
    ''' Gives FAIL only when a check for LoadNum reports FAIL; if no checks exist for that load, the
    ''' result is PASS.
    ''' </summary>
    Public Function Result(LoadNum As Integer) As String
        If Not Me.Any(Function(StressCheck) StressCheck.Result() = "FAIL" AndAlso StressCheck.Load.Num = LoadNum) Then
            Return "PASS"
        End If
        Return "FAIL"
    End Function

End Class

<Serializable> Public Class ClsWtCog
    Public Property Wt As Units.Weight
    Public Property X As Units.Length
    Public Property Y As Units.Length
    Public Property Z As Units.Length
    Public ReadOnly Property PointFeet As Geometry.Point3D
        Get
            Return New Geometry.Point3D(X.Feet.Value, Y.Feet.Value, Z.Feet.Value)
        End Get
    End Property
    Public ReadOnly Property PointInches As Geometry.Point3D
        Get
            Return New Geometry.Point3D(X.Inches.Value, Y.Inches.Value, Z.Inches.Value)
        End Get
    End Property

    Sub New()
        Wt = New Units.Weight(Me, "W", "Weight", Nothing, Nothing, "Wt") : X = New Units.Length(Me, "X", "X Coordinate", Nothing, Nothing, "X") With {.SetDefaultFeetMeters = True}
        Y = New Units.Length(Me, "Y", "Y Coordinate", Nothing, Nothing, "Y") With {.SetDefaultFeetMeters = True}
        Z = New Units.Length(Me, "Z", "Z Coordinate", Nothing, Nothing, "Z") With {.SetDefaultFeetMeters = True}
    End Sub

    ''' <summary>
    ''' WtLb is in pounds and the coordinates are in feet; they are written only after the unit
    ''' objects exist.
    ''' </summary>
    Sub New(WtLb As Double, Optional XFeet As Double = 0, Optional YFeet As Double = 0, Optional ZFeet As Double = 0)
        Wt = New Units.Weight(Me, "W", "Weight", Nothing, Nothing, "Wt") : X = New Units.Length(Me, "X", "X Coordinate", Nothing, Nothing, "X") With {.SetDefaultFeetMeters = True}
        Y = New Units.Length(Me, "Y", "Y Coordinate", Nothing, Nothing, "Y") With {.SetDefaultFeetMeters = True}
        Z = New Units.Length(Me, "Z", "Z Coordinate", Nothing, Nothing, "Z") With {.SetDefaultFeetMeters = True}
        Wt.Lb.Value = WtLb
        X.Feet.Value = XFeet
        Y.Feet.Value = YFeet
        Z.Feet.Value = ZFeet
    End Sub
    Public Sub Clear()
        Wt.Lb.Value = 0 : X.Feet.Value = 0 : Y.Feet.Value = 0 : Z.Feet.Value = 0
    End Sub

    Public Function Entities(MaxDim As Double) As EyeshotItems
        Dim Phi = New EyeshotItems

        Dim Pt As New Geometry.Point3D(CDbl(X.Inches), CDbl(Y.Inches), CDbl(Z.Inches))
        ' The arrow length is 7% of MaxDim, for example 14 for MaxDim 200, and the label is placed
        ' that far below the point along -Y.
        Dim ArrowL As Double = 0.07 * MaxDim
        Phi.EntityList.AddRange(ValretroFunctions.Arrow3D(Pt, Geometry.Vector3D.AxisY * -1, ArrowL, "Cable", Color.Red))
        Dim Ptextpoint = Pt - ArrowL * Geometry.Vector3D.AxisY
        Dim Str As String = $"Wt = {Wt.DisplayValueFormatted}"
        Phi.EntityList.AddRange(EyeshotText(Str, Ptextpoint, CSng(1), Geometry.Plane.YZ, Eyeshot.Entities.Text.alignmentType.TopLeft, Geometry.Vector3D.AxisX, -90), "Dimensions")
        Return Phi
    End Function

End Class
