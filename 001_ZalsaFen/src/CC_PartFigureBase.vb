' Adds a list of figures to the C&C part; each figure's criteria decide which zone labels it
' covers. Zone lookups take the first figure whose criteria accept a zone. GetZones builds the
' accepted zone list from the roof-type figure plus any overhang or soffit figure, and the base
' filtering then uses that list. The class also gathers figure results and unique areas, combines
' warnings with special notes, and computes overhang pressures whose equation depends on the
' standard edition and the tornado setting.
Imports System.Drawing
Imports System.Windows.Media
Imports ZalsaDex

''' <summary>
''' Represents one page of a table that includes a Cladding image
''' </summary>
<Serializable> Public Class CC_PartFigureBase
    Inherits CC_PartBase
    Implements ICC_Base

    ''' <summary>
    ''' Order matters here, because GetFigure returns the first figure whose criteria accept a zone.
    ''' </summary>
    Public Overridable Property Figures As New List(Of CCFigureBase)

    Public Function ActiveBuilding() As ClsBuilding
        Return ASCE?.CCSettings?.ActiveCC?.Building
    End Function

    Public Function GetFigure(zone As String) As CCFigureBase Implements ICC_Base.GetFigure
        Return Figures.FirstOrDefault(Function(figure) figure.Criteria(zone))
    End Function

    Public Function GetFigureResults(zone As String) As IEnumerable(Of String) Implements ICC_Base.GetFigureResults
        Dim output As New List(Of String)

        For Each Figure As CCFigureBase In Figures
            Dim FigureType As String = Figure.GetType.ToString.Replace("ZalsaFen.", "")
            output.Add($"{Figure.Reference} ({FigureType})")
            ' This overwrites ZoneType on each figure's criteria, so later Criteria calls see the
            ' new value. Figures whose valid zone types include 4 are forced to 4; all others get
            ' the zone passed in.
            Figure.Criteria.ZoneType = If(Figure?.Criteria?.ValidZoneTypes?.Contains("4"), "4", zone)
            output.AddRange(Figure.Criteria.Results)
            output.Add(" ")
        Next

        Return output

    End Function

    Public Function GetSpecialNotes(zone As String) As IEnumerable(Of String)
        ' Requires a figure that matches zone; if GetFigure returns Nothing, this call throws a
        ' NullReferenceException.
        Return GetFigure(zone).GetSpecialNotes(zone)
    End Function

    Public Overridable Function SpecialNotesIEntry() As IEnumerable(Of IEntry) Implements ICC_Base.SpecialNotesIEntry
        Return New List(Of IEntry)
    End Function

    Public Function GetUniqueAreas() As List(Of Double)
        Dim Areas As New List(Of Double)

        ' Areas come from the zone 5 figure, then the zone 1 figure. If an exception occurs,
        ' collection stops, and whatever was gathered so far is still cleaned and returned.
        Try

            Dim Figure5 As CCFigureBase = GetFigure("5")
            If Figure5 IsNot Nothing Then Areas.AddRange(Figure5.Unique_Areas)

            Dim Figure1 As CCFigureBase = GetFigure("1")
            If Figure1 IsNot Nothing Then Areas.AddRange(Figure1.Unique_Areas)

        Catch ex As Exception

        End Try

        Return Areas.Cleaned.ToList

    End Function

    Public Overrides Function CC_Image() As Image
        Return GetFigure("1")?.GetImage()
    End Function

    Public Overrides Function GetZones() As IEnumerable(Of String)

        ' Solid signs and freestanding walls use the fixed pair 4 and 5, whatever the building or
        ' overhangs.
        If ASCE.Standard.Structure.Name.In("Solid Sign", "Freestanding Wall") Then
            Return {"4", "5"}
        End If

        ' The figure key follows the roof type: Domed looks up 0 To 60 Deg, Arched looks up A, and
        ' any other roof looks up 1.
        Dim RoofType = If(ActiveBuilding()?.RoofType = "Domed", "0 To 60 Deg", If(ActiveBuilding()?.RoofType = "Arched", "A", "1"))
        Dim list = CCHelper.GetCore(GetFigure(RoofType)?.GetZones(), Nothing, False).ToList
        Dim OH_List As IEnumerable(Of String) = Nothing

        ' Overhang only takes _OH zones from the 1_OH figure, and soffit only takes _OHS zones
        ' from the 1_OHS figure. Otherwise, when Is_Overhang_Or_Soffit holds, both suffixes come
        ' from the 1_OH figure.
        If ASCE.Building.Overhangs.Is_Overhang AndAlso Not ASCE.Building.Overhangs.Is_Soffit() Then
            OH_List = GetFigure("1_OH")?.GetZones().Where(Function(x) x.EndsWith("_OH"))
        ElseIf ASCE.Building.Overhangs.Is_Soffit() AndAlso Not ASCE.Building.Overhangs.Is_Overhang Then
            OH_List = GetFigure("1_OHS")?.GetZones().Where(Function(x) x.EndsWith("_OHS"))
        ElseIf ASCE.Building.Overhangs.Is_Overhang_Or_Soffit Then
            OH_List = GetFigure("1_OH")?.GetZones().Where(Function(x) x.EndsWith("_OH") Or x.EndsWith("_OHS"))
        End If

        list = list.Reorder1PrimeBefore1()

        ' Overhang zones are appended after the reordered core list, except on domed roofs, where
        ' only the core list is returned.
        If OH_List IsNot Nothing AndAlso Not ASCE.Standard.ActiveBuilding.RoofType = "Domed" Then Return list.Concat(OH_List).ToList
        Return list

    End Function

    Public Property Warnings As New ClsWarning_Collection

    Public Function WarningsAndSpecialNotes() As ClsOutput_Collection
        Dim output As New ClsOutput_Collection
        ' The heading and trailing blank line appear only when there is something to show;
        ' repeated notes are removed by Distinct.
        If Warnings.HasItems OrElse SpecialNotes.HasItems Then
            output.AddLine("Warnings & Notes:", Colors.Goldenrod)
            output.Add(Warnings.Generate_Output(Windows.HorizontalAlignment.Left))
            output.Add(SpecialNotes.Distinct.ToList, Colors.Goldenrod)
            output.AddBlank()
        End If
        Return output.With()
    End Function

    Protected Function GetReference(WindReference As String, TornadoReference As String) As String
        ' Picks the tornado reference when tornado loads are on, then wraps it with Brackets.
        Return If(ASCE?.Standard.UseTornadoLoads AndAlso True, TornadoReference, WindReference).Brackets
    End Function

    Public Overridable Function Figure() As String Implements ICC_Base.Figure
        Return ""
    End Function

    Public Overridable Function GetWarnings() As ClsWarning_Collection Implements ICC_Base.GetWarnings
        Return New ClsWarning_Collection
    End Function

    Public Overridable Function SpecialNotes() As IEnumerable(Of String)
        Return New List(Of String)
    End Function

    Protected Function Slope() As Units.Angular
        Return ActiveBuilding.Slope
    End Function

    Protected Overridable Function I() As Parameter
        Return New Parameter(ASCE.Standard.Calc_I(Nothing), "I", "Importance Factor", PublicUnits.Unit.None.Places2)
    End Function

    Protected Function LF() As Parameter
        Return New Parameter(ASCE.Standard.LF, "LF", "Load Factor", PublicUnits.Unit.None.Places2)
    End Function

    Public Overridable Function PressureOverhang(CC As ClsCC, IsUplift As Boolean) As Units.WindPress Implements ICC_Base.PressureOverhang

        ' Without a standard, a default pressure is returned.
        If ASCE Is Nothing Then Return New Units.WindPress

        Dim Qz As Parameter = ASCE?.Standard?.Qz(True, 0, False, "")
        ' When the entry's GCpi is zero within 0.0001, both GCpi and GCpit below are overridden to
        ' 0.
        Dim x As Object = If(CC.GCpi.Value.IsZero(0.0001), CObj(0), Nothing)
        Dim GCpi As Parameter = ASCE?.Standard?.GCpi(Not IsUplift, True)
        If x IsNot Nothing Then GCpi.Value = Convert.ToDouble(x)

        Dim GC As Units.Dimensionless = If(IsUplift, CC.GCpu, CC.GCpd)
        ' The label is P subscripted with T for tornado, followed by min for uplift or max
        ' otherwise, for example PTmin.
        Dim name As String = Html.Subscript("P", $"{If(UseTornadoLoads, "T", "")}{If(IsUplift, "min", "max")}")

        ' Editions other than ASCE 7-22 and FBC 2023 use Qz(GC − GCpi) with no Kd. For example, Qz
        ' 30 psf, GC −2.3 and a zeroed GCpi give −69 psf.
        If ASCE.StandardName.NotIn("ASCE 7-22", "FBC 2023") Then
            Return New Units.WindPress(Me, name, $"{Qz}•[{GC}-{GCpi}]  {Ref.Ch30.Overhang.Equation.Subscript}") With {.SetDefaultValue = Units.WindPress.From.Psf(Qz * (GC - GCpi)), .SetDefaultPsfKPa = True}
        End If

        Dim Kd As Parameter = ASCE?.Standard?.Kd(True, CC.Zone)

        ' The tornado case computes Qz(KdT·KvT·GC − GCpit), while the wind case uses Qz·Kd·(GC −
        ' GCpi). For example, Qz 30, Kd 0.85, GC −2.3 and GCpi 0 give −58.65 psf.
        If UseTornadoLoads() Then

            Dim GCpit As Parameter = ASCE.Standard.GCpit(IsUplift, False)
            If x IsNot Nothing Then GCpit.Value = Convert.ToDouble(x)
            Dim Kvt As Parameter = ASCE.Standard.KvT(CC.IsRoof, IsUplift, True, CC.Zone, False)
            Dim sign As String = If(IsUplift, "-", "+")
            Dim KdT As Parameter = ASCE.Standard.KdT(ASCE?.Standard?.Kd(True, ""), True, CC.Zone)

            Return New Units.WindPress(Me, name, $"{Qz}•[{KdT}•{Kvt}•{GC}{sign}{GCpit}]  {Ref.Ch32.CCOverhang.Equation.Subscript}") With {.SetDefaultValue = Units.WindPress.From.Psf(Qz * (KdT * Kvt * GC - GCpit)), .SetDefaultPsfKPa = True}

        Else
            Return New Units.WindPress(Me, name, $"{Qz}•{Kd}•[{GC}-{GCpi}]  {Ref.Ch30.Overhang.Equation.Subscript}") With {.SetDefaultValue = Units.WindPress.From.Psf(Qz * Kd * (GC - GCpi)), .SetDefaultPsfKPa = True}
        End If
    End Function

    Protected Function UseTornadoLoads() As Boolean
        Return ASCE?.Standard?.UseTornadoLoads
    End Function

    Protected Function IsNotASCE722() As Boolean
        Return ASCE?.StandardName?.NotIn("ASCE 7-22", "FBC 2023")
    End Function

    Public Overridable ReadOnly Property AppurtenanceFigures As CC_PartFigureBase Implements ICC_Base.AppurtenanceFigures
        Get
            Return Nothing
        End Get
    End Property

End Class
