' Works out the wind area that ladders add to a riser and reports it as a table. GetWindArea gives
' each riser element the shape-factored area of the ladders that span it, and UpdateWindArea adds
' that result to the element. OutputWindArea uses the same area rule on elevation bands. The bands
' are cut at every ladder end and at the enclosure elevation, and bands at or below the enclosure
' elevation get zero.
Imports System.Windows
Imports ZalsaDex.ElevationHelper
Imports ZalsaDex.GlobalVars
Imports ZalsaDex.GlobalValretroStack
Imports ZalsaDex.ValretroFunctions
Imports ZalsaDex.Reports.Add

<Serializable>
Public Class ClsLadder_Collection
    Inherits StackAttachRangeDoubleCollection(Of ClsLadder)
    Implements IUserInputs

    Public Sub New()
        MyBase.New()
        Header = "Ladder(s)"
        StackAttachLoadType = "Uniform"
        Layer = "Ladder"
        FileIOKey = "_LADDER_"
    End Sub

    Public Overrides Function Edit() As Boolean
        Return WPFLadderAndPlatForm.Edit(Me, Parent?.Platforms, Riser)
    End Function

    Public Overrides Sub UpdateWindArea()
        ' Adds to each element's ladder wind area instead of replacing it, so repeated calls
        ' accumulate.
        Riser.RisElems.ForEach(Sub(x) x.WindAreas.Ladder += GetWindArea(x))
    End Sub

    ''' <summary>
    ''' Uses only ladders whose span contains the element's whole height, as ElevLessOrMatch and
    ''' ElevMoreOrMatch judge it. An element with no such ladder, or with its top at or below the
    ''' enclosure elevation, gets zero.
    ''' </summary>
    Public Function GetWindArea(RE As ClsRisElem) As Double
        Dim T = Where(Function(x) ElevLessOrMatch(RE.TopElev, x.TopElev) AndAlso ElevMoreOrMatch(RE.ElevBot, x.ElevBot))
        If Not T.HasItems OrElse RE.TopElev <= RefElevs.Encl_Elev Then Return 0
        Dim O = (From x In T Order By x.Override_WindArea Descending Select x.Override_WindArea)
        ' The largest area counts in full and each other ladder counts at 25%, so areas 4, 3 and 2
        ' give 4 + 0.25 × (3 + 2) = 5.25 before the shape factor.
        Dim Area = O.First + O.Skip(1).Select(Function(x) x * 0.25).Sum
        Return Area * StackSys.Codes.Shape_Factors.LandP
    End Function

    Public Overrides Function OutputWindArea(TOCLevel As Integer) As ClsOutput_Collection
        If Not HasItems Then Return New ClsOutput_Collection

        Dim HasOverlap As New List(Of String)
        Dim HasShielded As New List(Of String)
        Dim TopElevations As New List(Of Double)
        Dim BotElevations As New List(Of Double)
        Dim WindAreas As New List(Of Double)
        Dim FormFactors As New List(Of Double)
        Dim Factored As New List(Of Double)
        Dim Total As New List(Of Double)
        ' Band edges are every ladder top and bottom, plus the enclosure elevation when it is
        ' above zero and below the highest edge. They are sorted descending with duplicates
        ' removed. EL(i) is a band's upper edge and EU(i) its lower one. For example, ladders 0–50
        ' and 30–80 with enclosure 20 give bands 80–50, 50–30, 30–20 and 20–0.
        Dim All = Me.Select(Function(x) {x.TopElev, x.ElevBot}).SelectMany(Function(x) x).ToList
        If RefElevs.Encl_Elev > 0 AndAlso RefElevs.Encl_Elev < All.Max Then
            All.Add(RefElevs.Encl_Elev)
        End If
        All = (From x In All Order By x Descending).Distinct.ToList
        Dim EL = All.Take(All.Count - 1).ToList
        Dim EU = All.Skip(1).ToList

        Dim FlgShielded As Boolean = False
        Dim FlgOverlap As Boolean = False

        For i = 0 To EL.Count - 1
            ' A band whose upper edge is at or below the enclosure elevation is shielded, so its
            ' area, factor and totals are written as zero. In the example only band 20–0 is
            ' shielded.
            Dim B As Boolean = EL(i) <= RefElevs.Encl_Elev
            If B Then
                FlgShielded = True
            End If
            ' Keeps ladders spanning the whole band, and a band with none gets no row. More than
            ' one ladder, as in band 50–30, marks overlap.
            Dim T = Where(Function(x) EL(i) <= x.TopElev AndAlso EU(i) >= x.ElevBot)
            If Not T.HasItems Then Continue For
            TopElevations.Add(EL(i))
            BotElevations.Add(EU(i))
            HasShielded.Add(If(B, "Yes", "No"))
            Dim C = T.Count > 1
            HasOverlap.Add(If(C, "Yes", "No"))
            If C Then FlgOverlap = True

            FormFactors.Add(If(B, 0, StackSys.Codes.Shape_Factors.LandP))

            Dim O = (From x In T Order By x.Override_WindArea Descending Select x.Override_WindArea)
            Dim Area = O.First + O.Skip(1).Select(Function(x) x * 0.25).Sum
            WindAreas.Add(If(B, 0, Area))
            Factored.Add(If(B, 0, Area * StackSys.Codes.Shape_Factors.LandP))
            ' Multiplies the factored area by the band height, which is the upper edge minus the
            ' lower edge.
            Total.Add(If(B, 0, Area * StackSys.Codes.Shape_Factors.LandP * (EL(i) - EU(i))))
        Next

        Dim R As New ClsTableData(Me, TOCLevel, $"{[Riser].RiserType}Wind Area: Ladders", Nothing, "", False, True, True)
        With R
            .Cols.AddDouble("Top", "Elevation", PublicUnits.Unit.Elevation.Places3, TopElevations)
            .Cols.AddDouble("Bottom", "Elevation", PublicUnits.Unit.Elevation.Places3, BotElevations)
            ' The Overlap and Shielded columns appear only when at least one row sets their flag.
            If FlgOverlap Then
                .Cols.AddStrings(HasOverlap, "Overlap", $"", HorizontalAlignment.Center)
                .Notes.AddLine("Overlap: When Multiple ladders overlap only 25% of additional ladders are considered due to shielding.")
            End If
            If FlgShielded Then
                .Cols.AddStrings(HasShielded, "Shielded", $"", HorizontalAlignment.Center)
            End If
            .Cols.AddDouble("Wind", "Area", PublicUnits.Unit.WindArea, WindAreas)
            .Cols.AddDouble("Shape", "Factor", PublicUnits.Unit.None.Places3, FormFactors)
            .Cols.AddDouble("Wind Area", "Factored", PublicUnits.Unit.WindArea, Factored)
            .Cols.AddDouble("Wind Area", "Total", PublicUnits.Unit.Area.Ft_m_2place, Total)
            .AddShieldedNote(Double.MaxValue)
            Return .Output(Nothing, True)
        End With
    End Function

End Class
