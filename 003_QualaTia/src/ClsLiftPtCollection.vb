' Holds a change-notifying list of lift points, each built from a lug, a crane number, a position
' and three rotations. The list can pass itself to a shared file input/output helper, measure the
' spread of its rotated positions, clear every point's lug forces, and build report tables. MaxDim
' rotates each point once per axis and keeps the widest extent. Cable-load tables come from each
' point's own lug forces, and the last point is flagged.
Option Explicit On
Option Strict On

Imports ZalsaDex
Imports devDept.Geometry
Imports ZalsaDex.Utilities

<Serializable()>
Public Class ClsLiftPtCollection
    Inherits WPFNotificationsCollectionBase(Of ClsLiftPt)
    Implements IUserInputs

    Public Overloads Sub Add(selectedLug As ClsLug, CraneNum As Integer, X As Double, Y As Double, Z As Double, rX As Double, rY As Double, rZ As Double)
        MyBase.Add(New ClsLiftPt(selectedLug, CraneNum, X, Y, Z, rX, rY, rZ))
    End Sub

    ''' <summary>
    ''' The short form places the point along X only, with Y, Z and all rotations set to zero.
    ''' </summary>
    Public Overloads Sub Add(selectedLug As ClsLug, CraneNum As Integer, XFeet As Double)
        MyBase.Add(New ClsLiftPt(selectedLug, CraneNum, XFeet, 0, 0, 0, 0, 0))
    End Sub

    Public Sub FileIO(Prefix As String)
        ' Keys start with the caller's prefix followed by LIFTPT_; for example, prefix "A_" gives
        ' "A_LIFTPT_".
        ValretroFileIO.FileIOCollection(Me, Prefix & "LIFTPT_", "NUM", "_")
    End Sub

    Public Function MaxDim(Rotation_Angle As Double, Rotation_Vector As Vector3D, Rotation_Pt As Point3D, LiftSys As ClsLiftSys) As Double
        ' For example, extents of 10 in X, 4 in Y and 7 in Z return 10.
        Return {DeltaDim(Axes.X, Rotation_Angle, Rotation_Vector, Rotation_Pt, LiftSys), DeltaDim(Axes.Y, Rotation_Angle, Rotation_Vector, Rotation_Pt, LiftSys), DeltaDim(Axes.Z, Rotation_Angle, Rotation_Vector, Rotation_Pt, LiftSys)}.Max()
    End Function

    Private Function DeltaDim(Axis As Axes, Rotation_Angle As Double, Rotation_Vector As Vector3D, Rotation_Pt As Point3D, LiftSys As ClsLiftSys) As Double
        ' With no points, max minus min overflows, so the result is positive infinity.
        Dim min As Double = Double.MaxValue
        Dim max As Double = Double.MinValue
        For Each LiftPt In Me
            Dim PtRot = ValretroFunctions.Rotate_Pt(LiftPt.PointInches, Rotation_Angle, Rotation_Vector, Rotation_Pt)
            Dim Val_ As Double
            Select Case Axis
                Case Axes.X
                    Val_ = PtRot.X
                Case Axes.Y
                    Val_ = PtRot.Y
                Case Axes.Z
                    Val_ = PtRot.Z
                Case Else
                    Throw New ArgumentException($"Invalid Axis: {Axis}")
            End Select
            min = System.Math.Min(min, Val_)
            max = System.Math.Max(max, Val_)
        Next
        ' For example, rotated values of 2, 9 and 5 give 7.
        Return System.Math.Abs(max - min)
    End Function

    Public Sub ClearLugForces()
        For Each LiftPt In Me
            ' Only the forces are cleared, and the points themselves stay in the list.
            LiftPt.LugForces.Clear()
        Next
    End Sub

    Public Function BuildTable(TOCLevel As Integer) As ClsOutput_Collection
        Dim Table As New Reports.Add.ClsTableData(Me, TOCLevel, "Lifting Point Summary", Nothing, "", Report_Show:=Me.HasItems)
        With Table.Cols
            .Add({Me.Props.LiftPtNum})
            .Add({Me.Props.LugNum})
            .Add({Me.Props.CraneNum})
            .Add({Me.Props.X})
            .Add({Me.Props.Y})
            .Add({Me.Props.Z})
            .Add({Me.Props.RotationX})
            .Add({Me.Props.RotationY})
            .Add({Me.Props.RotationZ})
        End With
        Table.Notes.Add2Col({Me.Props.X, Me.Props.RotationX, Me.Props.Y, Me.Props.RotationY, Me.Props.Z, Me.Props.RotationZ})
        Return Table.Output()
    End Function
    Public Function BuildTableCableLoads(TOCLevel As Integer) As ClsOutput_Collection
        Dim Output As New ClsOutput_Collection()
        For Each LiftPt In Me
            ' This compares references, so only the final point, or any entry that is that same
            ' object, passes True.
            Output.Add(LiftPt.LugForces.BuildTableCableLoads(TOCLevel, LiftPt Is Me.Last))
        Next
        Return Output
    End Function

End Class
