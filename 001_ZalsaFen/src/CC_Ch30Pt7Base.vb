' Computes components-and-cladding pressures and output tables for bins and roof pavers. Pressure
' routes to the bin formula or the paver formula depending on IsBin, and bin wall coefficients
' come from a double interpolation of a resource table by slenderness and angle. CCBinSurface is
' shared mutable state: CC_collection reads it to pick wall, roof or floor entries, so
' BuildTableBin sets it before each CC_collection call and leaves it at Roof afterwards. Zones for
' roof entries come from CCHelper.GetCore applied to figure zone lists.
Imports ZalsaDex
Imports ZalsaDex.Units
Imports System.Windows.Media

<Serializable>
Public MustInherit Class CC_Ch30Pt7Base
    Inherits CC_PartFigureBase
    Implements ICC_Other


#Region "Properties for the class"

    Protected ReadOnly Property Bin As ClsBin
        Get
            ' Yields Nothing whenever ASCE is missing or is not a bin, which is why later members
            ' reach the bin through Bin?.
            Return If(ASCE IsNot Nothing AndAlso ASCE.IsBin, ASCE.Standard.Structures.CurrentItem, Nothing)
        End Get
    End Property

    Protected Overridable Function IsBin() As Boolean
        Return ASCE?.IsBin
    End Function

    ''' <summary>
    ''' For pavers, the GCp argument is passed on as the net coefficient Clnet, and the three flags
    ''' play no part.
    ''' </summary>
    Public Overridable Overloads Function Pressure(GCp As Dimensionless, IsUplift As Boolean, IsRoof As Boolean, IsFloor As Boolean) As WindPress Implements ICC_Other.Pressure

        If IsBin() Then
            Return PressureBin(GCp, IsUplift, IsRoof, IsFloor)
        Else
            Return PressureRoofPaver(GCp)
        End If

    End Function

    Protected Overridable Function PressureBin(GCp As Dimensionless, IsUplift As Boolean, IsRoof As Boolean, IsFloor As Boolean) As WindPress

        If ASCE Is Nothing Then Return New WindPress

        Dim qz = ASCE.Standard.Qz()

        ' Floors reverse the sense: a roof uplift case gives IsAdd False while a floor uplift case
        ' gives True. The direction label below flips the same way, so a floor uplift case is
        ' headed "down".
        Dim IsAdd As Boolean = If(IsFloor, IsUplift, Not IsUplift)
        Dim GCpi = ASCE?.Standard?.GCpi(IsAdd)

        Dim Formula = If(UseTornadoLoads, Ref.Ch32.CCBin.Equation, Ref.Ch30.Bin.Equation).Subscript
        Dim Direction = If(IsFloor, If(IsUplift, "down", "uplift"), If(IsUplift, "uplift", "down"))
        Dim Header = Subscript("P", $"{If(UseTornadoLoads, "T", "")}{Direction}")

        If ASCE.Standard.UseTornadoLoads Then Subscript("p", "T")

        ' This branch uses qz•(GCp−GCpi); for example, qz 30 psf, GCp −1.0 and GCpi 0.18 give
        ' 30•(−1.18) = −35.4 psf. The other branch also applies Kd, so Kd 0.85 would turn that
        ' into −30.09 psf.
        If IsNotASCE722() Then
            Return New WindPress(Me, Header, $"{qz}•[{GCp}-{GCpi}]  {Formula}") With {.SetDefaultValue = WindPress.From.Psf(qz * (GCp - GCpi))}
        Else

            Dim Kd = ASCE?.Standard?.Kd

            If UseTornadoLoads() Then
                ' The tornado velocity factor takes the opposite flag to IsAdd, and only Kd•KvT
                ' scales GCp while GCpi stays unscaled.
                Dim IsAdd_KzT = If(IsFloor, Not IsUplift, IsUplift)
                Dim KvT = ASCE.Standard.KvT(IsRoof, IsAdd_KzT, True)
                Return New WindPress(Me, Header, $"{qz}•({Kd}•{KvT}•{GCp}-{GCpi}) {Formula}") With {.SetDefaultValue = WindPress.From.Psf(qz * (Kd * KvT * GCp - GCpi))}
            Else
                Return New WindPress(Me, Header, $"{qz}•{Kd}•({GCp}-{GCpi}] {Formula}") With {.SetDefaultValue = WindPress.From.Psf(qz * Kd * (GCp - GCpi))}
            End If

        End If

    End Function

    Protected Overridable Function PressureRoofPaver(Clnet As Dimensionless) As WindPress

        If ASCE Is Nothing Then Return New WindPress

        Dim qz = ASCE.Standard.Qz()
        Dim Header = Subscript("P", "uplift")
        Dim Kd = ASCE?.Standard?.Kd

        ' Paver pressure is qz•Kd•Clnet and is always reported as uplift.
        Return New WindPress(Me, Header, $"{qz}•{Kd}•{Clnet} {Ref.Ch30.RoofPavers.Equation.Subscript}") With {.SetDefaultValue = WindPress.From.Psf(qz * Kd * Clnet)}

    End Function


    Public Overrides Function GetZones() As IEnumerable(Of String)
        Dim L As New List(Of String)

        ' Overhangs are switched off, so the list holds figure 1 zones plus any wall and parapet
        ' zones GetCore adds. Grouped bins also take figure 5a zones, and duplicates across the
        ' two lists are kept.
        L.AddRange(GetCore(GetFigure("1")?.GetZones(), Nothing, False).ToList)

        If IsBin() And Bin?.Group Then

            L.AddRange(GetCore(GetFigure("5a")?.GetZones(), Nothing, False).ToList)

        End If

        Return L
    End Function


    Protected Overrides Function Is_Zone_Applicable(Zone As String, Incl_Overhangs As Boolean, Optional Incl_Parapets As Boolean = False) As Boolean
        ' The overhang and parapet flags are ignored here; a blank zone is rejected, and any other
        ' zone must exactly match one from GetZones.
        If ValretroFunctions.IsBlank(Zone) Then Return False

        Return GetZones.Any(Function(item) item = Zone)
    End Function

    Protected Overrides Function InputEchoParameters() As Entries
        Dim M As New Entries

        If IsBin() Then
            M.AddRange({Bin.H_Solid_Cyl_Ht, Bin.Slenderness(), ASCE.Standard.Qh(), Bin.SlopeRoof, B(), Bin.SpacingRatio(), Blank()})
        Else
            M.AddRange(ASCE.Standard.CCAnalysis?.CCLowRise?.InputEchoParameters.Where(Function(item) item IsNot Nothing))
        End If

        Return M
    End Function

    Protected Overridable Property Data_Fig30_12_1 As DataTable = XMLResources.GetTable(My.Resources.A716_Fig30_12_11, "root")
    Protected Overridable Property Angles As IEnumerable(Of Integer) = {0, 15, 30, 45, 60, 75, 90, 105, 120, 135, 150, 160, 180}

#End Region

#Region "Coefficients"
    Public Function Alpha(Optional AlphaValue As Double = Nothing) As Angular Implements ICC_Other.Alpha
        Return New Angular(Me, "α", "Angle from wind  direction to point on wall") With {.SetDefaultValue = Angular.From.Degrees(AlphaValue)}
    End Function

    Public Overridable Function GCpa(_Alpha As Angular) As Dimensionless Implements ICC_Other.GCpa
        ' Interpolated on HD_Ratio by the bin slenderness and on the A_ entries by the angle in
        ' degrees, against the Angles list.
        Return New Dimensionless(Me, Subscript("GC", "pα"), $"Ext Press Coeff on Walls {Ref.Ch30.Bin.Isolated.Wall.Subscript}") With {
            .SetDefaultValue = Dimensionless.From.Places3(ValretroFunctions.DoubleInterpolate(Data_Fig30_12_1, "HD_Ratio", Bin.Slenderness(),
                                                             "A_", _Alpha.Degrees, Angles)),
            .SetDefaultPlaces3 = True
        }
    End Function
#End Region

#Region "Collections"
    Protected Function IsolatedCollection() As ClsCC_Collection
        Dim Isolated As New ClsCC_Collection

        ' Adds one entry per value in Angles, each carrying its α so the wall coefficient is
        ' computed at that angle.
        Angles.ForEach(Sub(Angle) Isolated.Add(New ClsCC(Alpha(Angle))))

        Return Isolated
    End Function


    Protected Function GroupCollection() As ClsCC_Collection

        Dim CC As New ClsCC_Collection From {
        {"Floor Zone 1", 1, 1, "1"},
        {"Floor Zone 2", 1, 1, "2"},
        {"Floor Zone 3", 1, 1, "3"}
    }
        Return CC
    End Function

    Protected Function RoofCollection() As ClsCC_Collection
        ' Only the first active location that has items is used; if there is none, an empty
        ' collection is returned.
        For Each Roof In CC.CCLocations.ActiveLocations.Where(Function(x) x.HasItems)
            Return Roof.Filtered(Function(x) Is_Zone_Applicable(x.Zone, False, False))
        Next

        Return New ClsCC_Collection
    End Function

    Protected Function FloorCollection() As ClsCC_Collection
        ' Fixed entries for floor zones 1 to 3, reached when BuildTableBin handles a bin on legs.
        Dim CC As New ClsCC_Collection From {
        {"Floor Zone 1", 1, 1, "1"},
        {"Floor Zone 2", 1, 1, "2"},
        {"Floor Zone 3", 1, 1, "3"}
    }
        Return CC
    End Function

    Protected Function CC_collection() As ClsCC_Collection
        If IsBin() Then
            Select CCBinSurface
                Case CCBinSurfaces.Wall
                    ' Only isolated bins get a wall table, while grouped bins get an empty one;
                    ' anything that is not a bin falls through to the roof entries.
                    If Not Bin.Group Then Return IsolatedCollection()
                    Return New ClsCC_Collection
                Case CCBinSurfaces.Roof
                    Return RoofCollection()
                Case CCBinSurfaces.Floor
                    Return FloorCollection()
                Case Else
                    Return New ClsCC_Collection
            End Select
        End If
        Return RoofCollection()
    End Function

    Public Property CCBinSurface As CCBinSurfaces = CCBinSurfaces.Wall Implements ICC_Other.CCBinSurface

    Public Overrides Function BuildTableDetailed(CCLoc As ClsCC_Collection) As ClsOutput_Collection

        ' Tables are rebuilt from CC_collection: structures named "Roof Pavers" get the paver
        ' table and all others the bin table.
        Select Case ASCE.Structure.Name
            Case "Roof Pavers"
                Return BuildTableRoofPavers()
        End Select

        Return BuildTableBin()

    End Function

    'Methods used in BuildTable
    Private Function BuildTableBin() As ClsOutput_Collection

        Dim TBL As New ClsOutput_Collection

        'Bin
        If Not IsBin() Then Return TBL.With

        'Check for Walls
        If Bin?.IsIsolated Then
            ' Each CC_collection call reads CCBinSurface, so it must be set before the call; the
            ' wall table is built only for isolated bins.
            CCBinSurface = CCBinSurfaces.Wall
            TBL.Add(CC_collection.BuildTableDetailed)
        End If

        'Check for Roof
        CCBinSurface = CCBinSurfaces.Roof
        TBL.Add(CC_collection.BuildTableDetailed)

        'Check for Spacing Ratio
        TBL.Add(SpacingRatioCheck())

        'Check for On Legs
        If Bin.OnLegs Then
            ' Floor zones apply only to bins on legs. Afterwards the surface is left at Roof, not
            ' at the Wall default.
            CCBinSurface = CCBinSurfaces.Floor
            TBL.Add(CC_collection.BuildTableDetailed())
        End If

        'Reset the Surface to Roof
        CCBinSurface = CCBinSurfaces.Roof

        Return TBL.With

    End Function

    Private Function BuildTableRoofPavers() As ClsOutput_Collection
        Return New ClsOutput_Collection From {
        CC_collection.BuildTableDetailed
    }.With
    End Function

    Public Overridable Function B() As Length Implements ICC_Other.B

        Dim DefaultValue As Double, Formula As String

        'If Slenderness is less than or equal to 0.25 then
        If Bin.Slenderness.Value.IsLessThanOrEqual(0.25, 0.01) Then
            ' b depends on slenderness: 0.2•D up to 0.25 and 0.1•H+0.6•D from 1. Between those it
            ' interpolates linearly, from 0.2•D to 0.5•D over 0.25–0.5 and from 0.5•D to
            ' 0.1•H+0.6•D over 0.5–1; the two end cases compare with a 0.01 tolerance.
            DefaultValue = 0.2 * Bin.D_Dia.Feet
            Formula = $"Since {Bin.Slenderness}≤0.25: 0.2•{Bin.D_Dia}"
            'If Slenderness equals or is greater than 1 then 
        ElseIf Bin.Slenderness.Value.IsGreaterThanOrEqual(1, 0.01) Then
            DefaultValue = 0.1 * Bin.Ht + 0.6 * Bin.D_Dia.Feet
            Formula = $"Since {Bin.Slenderness}>1:  0.1•{Bin.H_Solid_Cyl_Ht}+0.6•{Bin.D_Dia}"
            'If Slenderness is between 0.25 and 0.5 then 
        ElseIf Bin.Slenderness.Value <= 0.5 And Bin.Slenderness.Value >= 0.25 Then
            DefaultValue = Interpolate_LinLin(0.25, Bin.Slenderness.Value, 0.5, 0.2 * Bin.D_Dia.Feet, 0.5 * Bin.D_Dia.Feet)
            Formula = $"Interpolate between {Bin.Slenderness}=0.25 & {Bin.Slenderness}=0.5"
        Else
            DefaultValue = Interpolate_LinLin(0.5, Bin.Slenderness.Value, 1.0, 0.5 * Bin.D_Dia.Feet, 0.1 * Bin.H_Solid_Cyl_Ht.Feet + 0.6 * Bin.D_Dia.Feet)
            Formula = $"Interpolate between {Bin.Slenderness}=0.5 & {Bin.Slenderness}=1.0"
        End If

        Return New Length(Me, "b", Formula) With {.SetDefaultValue = Length.From.Feet(DefaultValue), .SetDefaultFeetMeters = True}

    End Function

    Protected Overridable Function SpacingRatioCheck() As ClsOutput_Collection
        Dim OL As New ClsOutput_Collection

        ' The advisory quotes the spacing at ratio 1.25; for example, D = 16 ft gives 20 ft.
        Dim Spacing = New Length(Me, $"1.25•{Bin.D_Dia}") With {.SetDefaultValue = Length.From.Feet(1.25 * Bin.D_Dia.Feet), .SetDefaultFeetMeters = True}
        OL.AddLine($"When 1.25 ≤ {Bin.SpacingRatio} ≤ 2.0 {Ref.Ch30.Bin.Section} indicates that the the designer interpolate between the criteria for 'Isolated' and 'Group'. ASCE 7 has not provided any guidance on how one would interpolate. We recommend that you run two cases, one with the group option UNCHECKED and another with the Group option Checked with the {Bin.SpacingRatio}=1.25 (Spacing = {Spacing.DisplayUnit}) and then apply Engineering judgement to interpolate between those two limits.", Colors.Red)
        OL.AddBlank()

        ' The note is built every time but returned only while the spacing ratio lies between 1.25
        ' and 2.
        Return If(IsSpacingRatioFailing, OL.With, New ClsOutput_Collection)
    End Function

    Protected Overridable Function IsSpacingRatioFailing() As Boolean

        ' The If covers only the lower bound. For a non-bin it yields False, and AndAlso then
        ' skips the upper check.
        Return If(IsBin, Bin?.SpacingRatio().Value.IsGreaterThanOrEqual(1.25, 0.01), False) AndAlso Bin?.SpacingRatio().Value.IsLessThanOrEqual(2, 0.01)

    End Function

#End Region

End Class
