' Computes main-wind-force-resisting-system wind pressures for the Chapter 28 Part 1 method and
' picks the figure images that go with the output. P reads velocity pressure, Kd and GCpi from the
' shared ASCE.Standard object. It returns a Parameter whose description shows the formula with
' values filled in. GetImage chooses images by standard name and wind direction.
Imports System.Math
Imports System.Windows
Imports MathNet.Numerics.Statistics
Imports ZalsaDex

<Serializable>
Public Class A722_MWFRSCh28Pt1
    Inherits ClsMWFRSCh28Pt1


    ''' <summary>
    ''' Passes the resource strings and surface lists straight to the base class and adds no state
    ''' of its own.
    ''' </summary>
    Sub New(XMLResourceString As String, LoadCaseATableString As String, LoadCaseBTableString As String,
            _LoadCaseA_Surfaces As List(Of String), _LoadCaseB_Surfaces As List(Of String))
        MyBase.New(XMLResourceString, LoadCaseATableString, LoadCaseBTableString, _LoadCaseA_Surfaces,
                   _LoadCaseB_Surfaces)
    End Sub

    Overrides Function P(GCp As Double, IsParapet As Boolean, NegativeGCPi As Boolean,
                         Optional GCPiOverride As Object = Nothing) As Parameter

        Dim _Qp As Parameter
        Dim Qh = ASCE.Standard.Qh(True)
        ' Parapet velocity pressure is taken at building height plus parapet height, not at mean
        ' roof height.
        Dim Qp = ASCE.Standard.Qz(False, ASCE.Standard.Building.Ht(Nothing) + ASCE.Standard.Building.Parapet.Parapet_Ht, True,
                                  Html.Subscript("q", "p"))
        Dim Kd = ASCE.Standard.Kd(True, "")
        Dim GCpi = ASCE.Standard.GCpi(NegativeGCPi, False)
        ' The override is used as a magnitude and its sign follows NegativeGCPi, so an override of
        ' 0.18 becomes -0.18 when NegativeGCPi is True.
        If GCPiOverride IsNot Nothing Then GCpi.Value = Convert.ToDouble(GCPiOverride) * If(NegativeGCPi, -1, 1)

        Dim Name = If(IsParapet, Html.Subscript("p", "p"), "p")

        Dim GCpfx = New Parameter(GCp, Html.Subscript("GC", "pf"),
                    $"External pressure Coefficient {Ref.Ch28.Pt1.Figure.Brackets}",
                    PublicUnits.Unit.None.Places3)

        ' GCpf and GCpn hold the same GCp number and differ only in symbol, so the caller decides
        ' which coefficient it passes in.
        Dim GCpnx = New Parameter(GCp, Html.Subscript("GC", "pn"),
                    $"External pressure Coefficient {Ref.Ch28.Pt1.Figure.Brackets}",
                    PublicUnits.Unit.None.Places3)


        If IsParapet Then

            ' Parapet pressure leaves out internal pressure and uses the parapet-height pressure
            ' Qp instead of Qh.
            _Qp = New Parameter(
                Qp * Kd * GCpnx, Name,
                $"{Qp}•{Kd}•({GCpnx})  {Ref.Ch28.Pt1.WallsRoofEqn.Brackets}",
                PublicUnits.Unit.WindPress.Psf_KPa)

        Else

            ' Example: Qh = 20, Kd = 0.85, GCpf = 0.4 and GCpi = -0.18 give 20 × 0.85 × 0.58 =
            ' 9.86.
            _Qp = New Parameter(
                Qh * Kd * (GCpfx - GCpi), Name,
                $"{Qh}•{Kd}•({GCpfx}-({GCpi}))  {Ref.Ch28.Pt1.WallsRoofEqn.Brackets}",
                PublicUnits.Unit.WindPress.Psf_KPa)

        End If


        Return _Qp

    End Function


    Protected Overrides Sub GetImage(Wind_Direction As String, ByVal Output As ClsOutput_Collection)

        ' For ASCE 7-05 both wind directions add the same figure. For any other standard name,
        ' Transverse shows the load case A figure and every other direction shows load case B. A
        ' torsion image follows the main image only when Show_Torsional_Cases is set.
        Select Case ASCE.StandardName

            Case "ASCE 7-05"

                Select Case Wind_Direction

                    Case "Transverse"
                        Output.AddImage("A705_Fig6_10", 600, HorizontalAlignment.Center)
                        If ASCE.Standard.Show_Torsional_Cases Then Output.AddImage("A705_Fig6_10_Torsion", 250, HorizontalAlignment.Center)

                    Case Else
                        Output.AddImage("A705_Fig6_10", 600, HorizontalAlignment.Center)
                        If ASCE.Standard.Show_Torsional_Cases Then Output.AddImage("A705_Fig6_10_Torsion", 250, HorizontalAlignment.Center)
                End Select

            Case Else

                Select Case Wind_Direction
                    Case "Transverse"
                        Output.AddImage("A710_Fig28_4_1_LCA", 600, HorizontalAlignment.Center)
                        If ASCE.Standard.Show_Torsional_Cases Then
                            Output.AddImage("A710_Fig28_4_1_LCA_Torsion", 250, HorizontalAlignment.Center)
                        End If
                    Case Else
                        Output.AddImage("A710_Fig28_4_1_LCB", 600, HorizontalAlignment.Center)
                        If ASCE.Standard.Show_Torsional_Cases Then
                            Output.AddImage("A710_Fig28_4_1_LCB_Torsion", 250, HorizontalAlignment.Center)
                        End If
                End Select

        End Select

    End Sub

End Class
