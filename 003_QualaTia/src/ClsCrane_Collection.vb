' Keeps the cranes of a lift and turns their reactions into report output. BuildTable walks the
' cranes in list order. For each crane it adds that crane's reaction table and, for a non-rotating
' system with a nonzero equilibrium angle, a note about the rotation. It then records checkout
' values keyed by the crane's list position and lift angle. Reaction entries are read in step with
' LiftSys.LiftAngleList, so entry ii belongs to angle ii.
Imports ZalsaDex
Imports ZalsaDex.Units

<Serializable>
Public Class ClsCrane_Collection
    Inherits List(Of ClsCrane)
    ''' <summary>
    ''' Passes Me as parent so the new crane is numbered before MyBase.Add appends it.
    ''' </summary>
    Public Overloads Sub Add(_IsSpreader As Boolean, VerticalDist As Length, CraneLocation As PublicConst.CraneLocations, CranePtx As Double, CranePtz As Double, Optional _DescriptionOverride As String = Nothing)

        Dim NewCrane As New ClsCrane(Me, _IsSpreader, VerticalDist, CraneLocation, CranePtx, CranePtz, _DescriptionOverride)

        MyBase.Add(NewCrane)

    End Sub
    Public Sub ClearReactions()
        For Each TheCrane In Me
            TheCrane.Reactions_Col.Clear()
        Next
    End Sub

    Public Overloads Function BuildTable(ByVal TOCLevel As Integer) As ClsOutput_Collection

        ' With no cranes the result is an empty output collection.
        If Me.Count.IsZero Then Return New ClsOutput_Collection

        Dim TempOP As New ClsOutput_Collection

        For Each Crane In Me

            Dim TheBaseText As String = $"Crane # {Crane.CraneNo} Reaction Summary"

            TempOP.Add(Crane.Reactions_Col.BuildTable(TOCLevel, TheBaseText, $"{TheBaseText} for {Crane.Description}", False, False))

            If LiftSys.IsRotatingSystem = False AndAlso LiftSys.Equilibrium_Angle_Deg.IsNotZero Then
                TempOP.AddLineMulti($"* This lifting system had To rotate {Format(LiftSys.Equilibrium_Angle_Deg, "#.##")} Deg about the crane point.  In order To achieve equilibrium where the Center Of Gravity Is directly beneath the Crane point.", Nothing, System.Windows.HorizontalAlignment.Left, 12, General.HTMLFontStyle.Normal, 105)
            End If


            For ii = 0 To (Crane.Reactions_Col.Count - 1)

                ' LiftAngleList needs at least as many entries as this crane has reactions.
                Dim Degrees As Double = LiftSys.LiftAngleList.Item(ii)
                ' One-based list position, so the second crane at angle 30 gets the key
                ' "CheckOut|Crane_2_Angle_30".
                Dim CraneIndex As Integer = Me.IndexOf(Crane) + 1
                Crane.Reactions_Col.Item(ii).CheckOut($"CheckOut|Crane_{CraneIndex}_Angle_{Degrees}", LiftSys.CheckOut)
            Next
        Next

        Return TempOP

    End Function

End Class
