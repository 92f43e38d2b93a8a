''' <summary>
''' Computes allowable bending and axial stresses for a tubular riser element. Calc_AISC_Cylinder
''' reads material values (hot or ambient) and section values (corroded or not) from the element,
''' then classifies the wall by its diameter-to-thickness ratio and derives flexural capacity. It
''' then scans the whole element collection for supports to set an unsupported length, which drives
''' column buckling and axial capacity. ASD must be set before the call because it selects the
''' capacity factor. Only FbAllow and FaAllow are public; SetAll restores every intermediate value
''' in one call.
''' </summary>
<Serializable>
Public Class ClsAISCAllow

    Private _Classification As String

    Private WriteOnly Property Classification As String
        Set(value As String)
            _Classification = value
        End Set
    End Property

    Private Property Dt As Double

    Private Property Q As Double

    Private Property Fe As Double
    Private Property Fcr As Double
    Private Property FcrB As Double
    Private Property Pn As Double
    Private Property Pc As Double
    Private Property Mn As Double
    Private Property Mc As Double
    Private Property Mn_Yield As Double
    Private Property Mn_Local As Double
    Private Property Slend As Double

    Public Property FbAllow As Double

    Public Property FaAllow As Double
    Public Property ASD As Boolean

    Public Sub SetAll(_Dt As Double, _Classification As String, _Q As Double, _Fe As Double, _Fcr As Double, _FcrB As Double,
            _Pn As Double, _Pc As Double, _Mn As Double, _Mc As Double,
            _FbAllow As Double, _FaAllow As Double, _Mn_Yield As Double, _Mn_Local As Double, _Slend As Double)
        Dt = _Dt
        Classification = _Classification
        Q = _Q
        Fe = _Fe
        Fcr = _Fcr
        FcrB = _FcrB
        Pn = _Pn
        Pc = _Pc
        Mn = _Mn
        Mc = _Mc
        FbAllow = _FbAllow
        FaAllow = _FaAllow
        Mn_Yield = _Mn_Yield
        Mn_Local = _Mn_Local
        Slend = _Slend
    End Sub


    Public Sub Calc_AISC_Cylinder(RisElem As ClsRisElem, RisElems As ClsRisElem_Collection, Corroded As Boolean, Hot As Boolean)
        Dim LambdaMalpha As Single
        Dim LambdaMbeta As Single
        Dim Lu As Double
        Dim E As Double = RisElem.E(Hot)
        Dim Fy As Double = RisElem.Fy(Hot)

        'Slenderness Parameter part 1
        With RisElem
            ' The outside diameter is scaled by 12 and divided by the net wall thickness, which
            ' drops the corrosion allowance when Corroded is true; CSng rounds the ratio to single
            ' precision.
            Dt = CSng(.OD * 12) / (.Thk - .Corrosion(Corroded))

            ' Class limits scale with E/Fy: for E=29000 and Fy=36, the compact limit is about 56.4
            ' and the noncompact limit about 249.7.
            LambdaMalpha = 0.07 * E / Fy
            LambdaMbeta = 0.31 * E / Fy

            Mn_Yield = Fy * .Zplastic(Corroded)

            If Dt <= LambdaMalpha Then
                Classification = "COMPACT"
                Mn_Local = Mn_Yield

            ElseIf Dt > LambdaMalpha And Dt <= LambdaMbeta Then
                Classification = "NONCOMPACT"
                Mn_Local = (0.021 * E / Dt + Fy) * .SecMod(Corroded)

            Else
                Classification = "SLENDER"
                ' FcrB is assigned only for slender walls, so in the other classes it keeps its
                ' earlier value.
                FcrB = 0.33 * E / Dt
                Mn_Local = FcrB * .SecMod(Corroded)
            End If

            'Mn should take the minimum of Mn_Local from buckling and Mn_Yield from initiation of yielding
            Mn = If(Mn_Yield < Mn_Local, Mn_Yield, Mn_Local)
            ' When ASD is false, capacity is 0.9 of nominal; otherwise nominal is divided by 1.67.
            ' For Mn=100 that gives 90 or about 59.9.
            If ASD = False Then
                Mc = Mn * 0.9
            Else
                Mc = Mn / 1.67
            End If

            ' The allowable is a stress, so capacity is divided by the elastic section modulus,
            ' not by the plastic modulus used for Mn_Yield.
            FbAllow = Mc / .SecMod(Corroded)

            'Unsupported length per AISC Table 4.1A:
            '1.5x larger diameter flange or reinforcement plate 
            Dim CurrentDia As Double = RisElem.Dia
            ' The top support becomes the highest elevation among elements whose diameter matches
            ' this one within 0.01. The bottom support becomes the lowest elevation with a
            ' diameter at least 1.5 times larger; for a 10 in element, 15 qualifies and 14.9 does
            ' not.
            Dim SupportLocationTop As Double = 0

            'Location of transition supports
            Dim SupportLocationBot As Double = 9.0E+99

            'Once the support for the unsupported length is found, compute the top unsupported length
            Dim Luwt As Double
            For Each Elem In RisElems
                'Find Top support location
                If ValretroFunctions.IsMatch(Elem.Dia, CurrentDia, 0.01) And Elem.Elevation > SupportLocationTop Then
                    SupportLocationTop = Elem.Elevation
                End If

                If Elem.Dia >= 1.5 * CurrentDia And Elem.Elevation < SupportLocationBot Then
                    SupportLocationBot = Elem.Elevation
                End If
            Next
            'If no larger diameter support was found, the bottom support is taken at elevation 0
            If ValretroFunctions.IsMatch(SupportLocationBot, 9.0E+99, 0.01) Then SupportLocationBot = 0
            ' The span is doubled. If the bottom support sits above the top, the length is treated
            ' as unbounded, so Leff governs.
            Luwt = (SupportLocationTop - SupportLocationBot) * 2
            If Luwt < 0.0 Then Luwt = 9.0E+99

            Lu = Math.Min(.Leff, Luwt)

            ' The length is scaled by 12 before dividing by the radius of gyration.
            Slend = Lu * 12 / .RadOfGyration(Corroded)
            Fe = (Math.PI ^ 2 * E) / Slend ^ 2

            ' Walls up to the noncompact limit take no reduction. Slender walls take Q below 1:
            ' Dt=300 with E=29000 and Fy=36 gives about 0.102+0.667=0.769.
            If Dt <= LambdaMbeta Then
                'Apply Local Buckling check Section 4.1.1
                If Slend <= 4.71 * (E / Fy) ^ 0.5 Then
                    Fcr = ((0.658 ^ (Fy / Fe))) * Fy
                Else
                    Fcr = 0.877 * Fe
                End If

                Q = 1.0
            Else
                Q = 0.038 * E / (Fy * Dt) + 2 / 3
                If Slend <= 4.71 * (E / (Q * Fy)) ^ 0.5 Then
                    Fcr = Q * ((0.658 ^ (Q * Fy / Fe))) * Fy
                Else
                    Fcr = 0.877 * Fe
                End If
            End If

            ' Axial capacity uses the same ASD choice as bending. It is divided by the same area
            ' to give FaAllow.
            Pn = Fcr * .Area(Corroded) 'Section 3.2

            If ASD = False Then
                Pc = Pn * 0.9 'Section 2.3 
            Else
                Pc = Pn / 1.67
            End If

            FaAllow = Pc / .Area(Corroded)
        End With


    End Sub

End Class
