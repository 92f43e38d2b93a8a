' Produces components-and-cladding wind pressures and output tables for parapets, roof overhangs
' and canopies, reading the shared ASCE and CC state. BuildTableDetailed writes a header and the
' input echo, then adds either the canopy table or the parapet table depending on the structure
' type. Pressure and PressureCanopy scale a velocity pressure by the pressure coefficients. Kd is
' applied only when the standard name is outside the listed editions, and for canopies a tornado
' factor can replace Kd. TableOverhang stores its part number in CCPartNo before filtering the
' chosen location down to overhang zones.
Imports ZalsaDex
Imports ZalsaDex.Ref.Ch26
Imports ZalsaDex.Units
Imports ZalsaFen.MainMenuGlobal

<Serializable>
Public MustInherit Class CC_Ch30Pt6Base : Inherits CC_PartFigureBase : Implements ICC_Appurtenance

    Public SpecialExposureBCriteria As Boolean = True

    ''' <summary>
    ''' Overwritten with the part-number argument on every TableOverhang call, and stays 0 until the
    ''' first call.
    ''' </summary>
    Protected CCPartNo As Integer

    Public Overrides Function BuildTableDetailed(CCLoc As ClsCC_Collection) As ClsOutput_Collection
        With New ClsOutput_Collection()
            .AddHdr(0, $"C&C {ASCE.Standard.WindLoadType } Loads per {ASCE.Standard.CCAnalysis.CCType} {CCLoc.CCLocation}",
                    $"Components and Cladding (C&C) {ASCE.Standard.WindLoadType } Loads per {ASCE.Standard.CCAnalysis.CCType} {CCLoc.CCLocation}")
            .Add(InputEcho())
            ' Only canopy structures get the canopy table; every other structure type gets the
            ' parapet table with False passed in.
            .Add(If(TypeOf ASCE.Structure Is ClsCanopy, TableCanopy(), TableParapet(False)))
            Return .With
        End With
    End Function

    Public Overrides Function GetZones() As IEnumerable(Of String)
        ' For the "Ch 30 Pt 6" type, zones come from figure "1" through CCHelper.GetCore, and a
        ' missing figure passes Nothing. Any other type uses the analysis's own zone list.
        Return If(ASCE.Standard.CCAnalysis.CCType = "Ch 30 Pt 6", CCHelper.GetCore(GetFigure("1")?.GetZones, Nothing, True), ASCE.Standard.CCAnalysis.GetZones)
    End Function

    Public Overridable Function Pressure(PVariable As String, GCp As Dimensionless, NegativeGCpi As Boolean) As WindPress Implements ICC_Appurtenance.Pressure
        Dim HParapet = ASCE?.Building?.HtParapet?.Value
        ' A missing building, parapet or height falls back to 0, so qp is evaluated at height 0.
        HParapet = If(HParapet, 0)
        Dim qhP As Parameter = ASCE?.Standard?.Qz(False, HParapet, ASCE?.Standard?.UseSpecialExposureBCriteria, "")
        qhP.Parameter = Html.Subscript("q", "p")
        ' The flag is inverted before the call, so NegativeGCpi = True calls GCpip(False).
        Dim GCpi = ASCE?.Building?.Parapet.GCpip(Not NegativeGCpi)
        ' Only the listed editions use the formula without Kd; any other standard name takes
        ' the Kd branch. Example: qp = 30 psf, GCp = -1.8, GCpi = 0.18 gives 30 × (-1.98) = -59.4
        ' psf.
        If ASCE.StandardName.In("ASCE 7-05", "ASCE 7-10", "ASCE 7-16", "FBC 2017", "FBC 2020") Then
            Return New WindPress(Me, PVariable, $"{qhP}•({GCp}-{GCpi}) {Ref.Ch30.Parapet.Equation.Subscript}") With {
                .SetDefaultValue = WindPress.From.Psf(qhP.Value * (GCp.Value - GCpi.Value)),
                .SetDefaultPsfKPa = True,
                .ToolTip = "Pressure on surface where positive (+) values are acting TOWARD the surface and negative (-) are acting away from the surface."
                }
        Else
            ' Example: qp = 30 psf, Kd = 0.85, GCp = -1.8 and GCpi = 0.18 give 30 × 0.85 × (-1.98)
            ' = -50.49 psf.
            Dim Kd = ASCE.Standard.Kd(True, "")
            Return New WindPress(Me, PVariable, $"{qhP}•{Kd}•({GCp}-{GCpi}) {Ref.Ch30.Parapet.Equation.Subscript}") With {
                .SetDefaultValue = WindPress.From.Psf(qhP.Value * Kd.Value * (GCp.Value - GCpi.Value)),
                .SetDefaultPsfKPa = True,
                .ToolTip = "Pressure on surface where positive (+) values are acting TOWARD the surface and negative (-) are acting away from the surface."
                }
        End If
    End Function

    ''' <summary>
    ''' The argument is not read; the table always comes from the parapet collection of the first
    ''' active location.
    ''' </summary>
    Public Overridable Function TableParapet(_UseSimplifiedMethod As Boolean) As ClsOutput_Collection
        Return CC.CCLocations.ActiveLocations(0).ParapetCollection.BuildTableParapet()
    End Function

    Public Overridable Function TableOverhang(Incl_Background_Calcs As Boolean, RoofLoc As String, _CCPartNo As Integer) As ClsOutput_Collection
        CCPartNo = _CCPartNo
        ' A blank roof location defaults to "Roof & Wall", which is then matched by exact name.
        RoofLoc = If(ValretroFunctions.IsBlank(RoofLoc), "Roof & Wall", RoofLoc)
        Dim CCCol = CC.CCLocations.ActiveLocations.FirstOrDefault(Function(CCCol1) CCCol1.CCLocation = RoofLoc)
        ' Keeps only items whose zone contains "_OH" and that Is_Zone_Applicable accepts with
        ' (True, False).
        Dim CCColCantilever = CCCol.Filtered(Function(x) x.Zone?.Contains("_OH") AndAlso
                                                         Is_Zone_Applicable(x.Zone, True, False)
                                                         )
        ' The filtered collection takes the source location's name so the table reports the right
        ' location.
        CCColCantilever.CCLocation = CCCol.CCLocation

        ' With no overhang items, an empty collection is returned and no table is built.
        If Not CCColCantilever.HasItems Then Return New ClsOutput_Collection()

        Return CCColCantilever.BuildTableDetailed(Ref.Ch30.Overhang.Ref)

    End Function


    Public Overridable Function PressureCanopy(CC As ClsCC, IsUplift As Boolean) As WindPress Implements ICC_Appurtenance.PressureCanopy
        Dim qh As Parameter = ASCE?.Standard?.Qz(True, 0, False, "")
        ' The symbol gets "T" for tornado loads, then "min" for uplift or "max" otherwise, so
        ' tornado uplift gives P with subscript Tmin.
        Dim Pmin As String = Html.Subscript("P", $"{If(ASCE.Standard.UseTornadoLoads, "T", "")}{If(IsUplift, "min", "max")}")
        ' Uplift uses the GCpu coefficient and downward load uses GCpd.
        Dim GCp As Dimensionless = If(IsUplift, CC.GCpu, CC.GCpd)
        If ASCE.StandardName.In("ASCE 7-05", "ASCE 7-10", "ASCE 7-16", "FBC 2017", "FBC 2020") Then
            Return New WindPress(Me, Pmin, $"{qh}•{GCp} {Ref.Ch30.Canopy.Equation.Subscript}") With {
                    .SetDefaultValue = WindPress.From.Psf(qh.Value * GCp.Value),
                    .SetDefaultPsfKPa = True,
                     .ToolTip = "Pressure on surface where positive (+) values are acting TOWARD the surface and negative (-) are acting away from the surface."
                }
        Else
            Dim Kd = ASCE.Standard.Kd(True, "")
            If ASCE.Standard.UseTornadoLoads Then
                ' With tornado loads, KdT is derived from Kd's value and the zone, and it replaces
                ' Kd. The equation reference also moves to Chapter 32. Example: qh = 25 psf, KdT =
                ' 0.8, GCp = -1.2 give -24 psf.
                Dim KdT = ASCE.Standard.KdT(Kd.Value, True, CC.Zone)
                Return New WindPress(Me, Pmin, $"{qh}•{KdT}•{GCp} {Ref.Ch32.CCCanopy.Equation.Subscript}") With {
                    .SetDefaultValue = WindPress.From.Psf(qh.Value * KdT.Value * GCp.Value),
                    .SetDefaultPsfKPa = True,
                    .ToolTip = "Pressure on surface where positive (+) values are acting TOWARD the surface and negative (-) are acting away from the surface."
                }
            End If
            ' Example: qh = 25 psf, Kd = 0.85 and GCp = 1.5 give 31.875 psf.
            Return New WindPress(Me, Pmin, $"{qh}•{Kd}•{GCp} {Ref.Ch30.Canopy.Equation.Subscript}") With {
                .SetDefaultValue = WindPress.From.Psf(qh.Value * Kd.Value * GCp.Value),
                .SetDefaultPsfKPa = True,
                .ToolTip = "Pressure on surface where positive (+) values are acting TOWARD the surface and negative (-) are acting away from the surface."
            }
        End If

    End Function

    Public Overridable Function TableCanopy() As ClsOutput_Collection
        ' Built from the first active location, with Nothing passed as the reference.
        Return CC.CCLocations.ActiveLocations(0).BuildTableDetailed(Nothing)
    End Function

    Protected Overrides Function InputEchoParameters() As Entries
        Dim Out = New Entries()
        If ASCE IsNot Nothing Then
            ' The building's parapet flag is passed so the echo reflects whether a parapet is
            ' present.
            ASCE?.Standard.InputEchoCh26(False, 0, "", False, True, ASCE.Building.Parapet.IsParapet, Out)
        End If
        Return Out
    End Function

End Class
