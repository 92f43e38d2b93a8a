' Holds cable force results under a lift point and turns them into point loads and a report table.
' GetLoad and GetPtLoadCollection both pass the local force components on as kips, while
' BuildTableCableLoads shows global and local components side by side.
Imports ZalsaDex

<Serializable>
Public Class ClsLiftForcesCollection
    Inherits ZalsaDex.ParentCollection(Of ClsLiftForces)

    Private ReadOnly Property Lug As ILugBase
        Get
            ' Walks up to the owning ClsLiftPt, and the null-conditional makes this Nothing when
            ' there is no such parent.
            Return ZalsaDex.Parents.FindParent(Of ClsLiftPt)(Me)?.Lug
        End Get
    End Property

    Public Overloads Sub Add(ByVal _LiftPoint As ClsLiftPt, ByVal _LiftAngleDeg As Double, ByVal _CableTensionPounds As Double, ByVal _CableVector As devDept.Geometry.Vector3D)
        MyBase.Add(New ClsLiftForces(_LiftPoint, _LiftAngleDeg, _CableTensionPounds, _CableVector))
    End Sub

    Public Function GetLoad(ByVal _Description As String, ByVal LiftPtNo As Integer, ByVal LiftAngle As Double, ByVal LugDescription As String) As ZalsaDex.ClsPtLoad
        ' If no item matches both the lift point number and the angle (compared by Match_Values
        ' with 4), a new default ClsLiftForces is used, so a load is still returned.
        Dim aLiftForce As ClsLiftForces = Me.FirstOrDefault(Function(inst) LiftPtNo = inst.LiftPtNo And Match_Values(LiftAngle, inst.LiftAngle, 4), New ClsLiftForces)

        Dim aLoad As New ZalsaDex.ClsPtLoad With {
                .Description = _Description,
                .LugDescription = LugDescription
            }
        aLoad.Fx.Kips.Value = aLiftForce.FxLocal
        aLoad.Fy.Kips.Value = aLiftForce.FyLocal
        aLoad.Fz.Kips.Value = aLiftForce.FzLocal
        Return aLoad
    End Function

    Public Function GetPtLoadCollection() As ZalsaDex.ClsPtLoad_Collection

        Dim aLoadCol As New ZalsaDex.ClsPtLoad_Collection
        For Each aForce As ClsLiftForces In Me


            ' LugNum counts from 1, so lug 1 reads Lugs(0).
            Dim aLug As ClsLug = MainMenuGlobal.LiftSys?.Lugs(aForce.LiftPoint.LugNum - 1)
            ' Moments are always zero here, and the in-plane settings come from the parent lift
            ' point's lug, not from aLug.
            aLoadCol.Add(Name:=aForce.DescriptionLoad, Description:=aLug.Description, Fx:=aForce.FxLocal.Kips, Fy:=aForce.FyLocal.Kips, Fz:=aForce.FzLocal.Kips,
                         Mx:=0, My:=0, Mz:=0, InPlane:=Lug.InPlane, OutPlaneFac:=Lug.OutPlaneFactor)
        Next
        Return aLoadCol
    End Function

    Public Function BuildTableCableLoads(ByVal TOCLevel As Integer, Optional ByVal IncludeNotes As Boolean = True) As ZalsaDex.ClsOutput_Collection
        Dim CraneNo, LiftPtNo As Double
        ' The title and crane are taken from the first item, so all items are taken to share one
        ' crane and lift point, e.g. crane 2, point 3 gives "Cable 2-3 Detailed Forces".
        CraneNo = Me(0).CraneNo
        LiftPtNo = Me(0).LiftPtNo
        Dim aCrane As ClsCrane = MainMenuGlobal.LiftSys.Cranes(CraneNo - 1)
        Dim Title As String = $"Cable {CraneNo}-{LiftPtNo} Detailed Forces"
        Dim sect As New ZalsaDex.Reports.Add.ClsTableData(Me, TOCLevel, Title, Title,
            $"{aCrane.Description}: {Title}",
            Report_Show:=Me.HasItems)

        With sect.Cols
            .Add(Me.Props.LiftAngle)
            .Add(Me.Props.CraneNo)
            .Add(Me.Props.LiftPtNo)
            .Add(Me.Props.CableLength)
            .Add(Me.Props.CableTension)
            .Add(Me.Props.FxGlobal)
            .Add(Me.Props.FyGlobal)
            .Add(Me.Props.FzGlobal)
            .Add(Me.Props.FxLocal)
            .Add(Me.Props.FyLocal)
            .Add(Me.Props.FzLocal)
        End With

        If IncludeNotes Then
            Dim [Global] As New ZalsaDex.Parameter("Global", "Global Lift Coordinate System")
            Dim Local_ As New ZalsaDex.Parameter("Local", "Local Lug Coordinate System")
            With sect.Notes
                ' Each note row pairs a global component with its local counterpart.
                .Add2Col([Global], Local_,
                    Me.Props.FxGlobal, Me.Props.FxLocal,
                    Me.Props.FyGlobal, Me.Props.FyLocal,
                    Me.Props.FzGlobal, Me.Props.FzLocal)
            End With
        End If
        Return sect.Output()
    End Function

End Class
