' Models one riser segment as a tubular member whose top is at Elevation, holding its geometry,
' hot and cold material values, operating conditions and wind data. Units are mixed: OD and
' Elevation are in feet while Thk and CA are in inches, so the section functions convert OD to
' inches before computing. Each section function takes a Corroded flag that takes CA off the wall.
' When Use_Composite is set, Area, MomOfInertia, SecMod and Dist_Centroid read the combined values
' of the matching rectangle collection instead of the tube formulas. The element's bottom comes
' from the next element in the parent riser collection.
Imports MathNet.Numerics
Imports ZalsaDex.Parents
Imports ZalsaDex.PublicConst
Imports ZalsaDex.PublicUnits.Unit
Imports ZalsaDex.Units
Imports devDept.Serialization


<Serializable()> Public Class ClsRisElem
    Inherits StackAttachBase

#Region "Public Variables"
    ''' <summary>
    ''' Elevation of the element's top, in feet, as the conversion by 12 in Elevation2 shows.
    ''' </summary>
    Public Property Elevation As Double
    ''' <summary>
    ''' Exposes Elevation through a unit-aware Length whose base value is inches: reading multiplies
    ''' the stored feet by 12 and writing divides by 12, so an Elevation of 10 reads as 120.
    ''' </summary>
    Public Property Elevation2 As New Units.Length(Me, "z", "Elevation above grade",, PublicConst.Sign.Signed,
                                                     NameOf(Elevation2)) With {.BaseOverrideGet = Function(x As ClsRisElem) x.Elevation * 12.0,
                                                     .BaseOverrideSet = Sub(x As ClsRisElem, value As Double) x.Elevation = value / 12.0, .SetDefaultFeetMeters = True}

    ' Elev of top of setting
    Public Property OD As Double
    Public Property Thk As Double
    Public Property CA As Double
    Public Property Dens As Double

    Public Property FyH As Double                 ' ksi
    Public Property FyC As Double                 ' ksi
    Public Property Fuh As Double                 ' ksi
    Public Property Fuc As Double                 ' ksi
    Public Property EH As Double                  ' ksi
    Public Property EC As Double                  ' ksi
    Public Property AlphaH As Double              ' deg. f x 1.0E+6
    Public Property AlphaC As Double              ' deg. f x 1.0E+6

    Public Property AllowH As Double              ' ksi
    Public Property AllowC As Double              ' ksi
    Public Property TempH As Double               ' deg. F
    Public Property TempC As Double               ' deg. F

    Public Property TempInstall As Double         ' deg. F
    Public Property Press As Double               ' psi
    Public Property Circ_Joint_Eff As Double      ' unitless
    Public Property Long_Joint_Eff As Double      ' unitless
    Public Property Expansion_Hot As Double       '' Hot Expansion
    Public Property Expansion_Cold As Double      '' Cold Expansion

    Public Property WindAreas As ClsWindArea
    Public Property WindOD As Double
    Public Property Lsr As Double          '' Vertical Restraint Spacing input
    Public Property Leff As Double
    Public Property Lined As Boolean

    Public Property MatlSpec As String

    Public Property MembNum As Integer
    Private Property DiaType As String

    ''' <summary>
    ''' Rectangle sets used only when Use_Composite is true; their combined area, centroid, minimum
    ''' inertia and minimum section modulus replace the tube formulas for the matching corrosion
    ''' state.
    ''' </summary>
    Public Property Composite_Uncorroded As New ClsRectangle_Collection
    Public Property Composite_Corroded As New ClsRectangle_Collection
    Public Property Use_Composite As Boolean
    Public Property AllowLocBuckling As Double    ' per API BPR stresses per DNV code
#End Region

    ''' <summary>
    ''' The top is the Elevation itself, so setting TopElev moves Elevation and Elevation2 with it.
    ''' </summary>
    Public Overrides Property TopElev As Double
        Get
            Return Elevation
        End Get
        Set(value As Double)
            Elevation = value
        End Set
    End Property

    ''' <summary>
    ''' The bottom is the Elevation of the element that follows this one in the parent riser
    ''' collection. With no parent the nullable index is Nothing, which the If treats as false. A
    ''' missing, absent or last element returns 0. Assignments are ignored.
    ''' </summary>
    Public Overrides Property ElevBot As Double
        Get
            Dim riserElems As ClsRisElem_Collection = Parents.GetParent(Of ClsRisElem_Collection)(Me)
            Dim index As Integer? = Parents.GetParent(Of ClsRisElem_Collection)(Me)?.IndexOf(Me)
            If index >= 0 AndAlso index < riserElems.Count - 1 Then
                Return riserElems(CInt(index + 1)).Elevation
            Else
                Return 0
            End If
        End Get
        Set(value As Double)
        End Set
    End Property

#Region "Public Functions"
#Region "Constructors"
    ''' <summary>
    ''' The parameterless and parent constructors leave every value at its default except Lined,
    ''' which they set False.
    ''' </summary>
    Public Sub New()
        Lined = False
    End Sub

    Public Sub New(_Parent As Object)
        Lined = False
    End Sub
#End Region

    ''' <summary>
    ''' Takes each material value as a raw number, unlike the overload below, which reads them from
    ''' a ClsRisMatl.
    ''' </summary>
    Public Sub New(_Elev As Double, _OD As Double, _Thk As Double, _CA As Double, _Dens As Double, _FyH As Double,
                   _FyC As Double, _Fuh As Double, _Fuc As Double, _EH As Double, _EC As Double,
                   _AlphaH As Double, _AlphaC As Double, _AllowH As Double, _AllowC As Double,
                   _TempH As Double, _TempC As Double, _TempInstall As Double, _Press As Double,
                   _Circ_Joint_Eff As Double, _Long_Joint_Eff As Double, _WindOD As Double, _WindAreas As ClsWindArea,
                   _MatlSpec As String, _DiaType As String)

        With Me
            .Elevation = _Elev
            .OD = _OD
            .Thk = _Thk
            .CA = _CA
            .Dens = _Dens
            .FyH = _FyH
            .FyC = _FyC
            .Fuh = _Fuh
            .Fuc = _Fuc
            .EH = _EH
            .EC = _EC
            .AlphaH = _AlphaH
            .AlphaC = _AlphaC
            .AllowH = _AllowH
            .AllowC = _AllowC
            .TempH = _TempH
            .TempC = _TempC
            .TempInstall = _TempInstall
            .Press = _Press
            .Circ_Joint_Eff = _Circ_Joint_Eff
            .Long_Joint_Eff = _Long_Joint_Eff
            .WindOD = _WindOD               ' Don't want this to move with the pipe OD
            .Expansion_Hot = .Expansion_Hot
            .Expansion_Cold = .Expansion_Cold
            .WindAreas = _WindAreas
            .MatlSpec = _MatlSpec
            .DiaType = _DiaType
        End With
    End Sub

    Public Sub New(_Elev As Double, _OD As Double, _Thk As Double, _CA As Double, material As ClsRisMatl,
                   _TempInstall As Double, _Press As Double,
                   _Circ_Joint_Eff As Double, _Long_Joint_Eff As Double, _WindOD As Double, _WindAreas As ClsWindArea,
                   _MatlSpec As String, _DiaType As String)

        With Me
            .Elevation = _Elev
            .OD = _OD
            .Thk = _Thk
            .CA = _CA
            ' Inside this nested With, dotted names read from material while undotted names set
            ' this element's properties. Strengths and moduli come through the PSI accessor, and
            ' temperatures and expansion coefficients through Fahrenheit.
            With material
                Dens = .Density
                FyH = .Fyh.PSI
                FyC = .Fyc.PSI
                Fuh = .Fuh.PSI
                Fuc = .Fuc.PSI
                EH = .Eh.PSI
                EC = .Ec.PSI
                AlphaH = .Alphah.Fahrenheit
                AlphaC = .Alphac.Fahrenheit
                AllowH = .Sah.PSI
                AllowC = .Sac.PSI
                TempH = .Th.Fahrenheit
                TempC = .Tc.Fahrenheit
            End With
            .TempInstall = _TempInstall
            .Press = _Press
            .Circ_Joint_Eff = _Circ_Joint_Eff
            .Long_Joint_Eff = _Long_Joint_Eff
            .WindOD = _WindOD               ' Don't want this to move with the pipe OD
            .Expansion_Hot = .Expansion_Hot
            .Expansion_Cold = .Expansion_Cold
            .WindAreas = _WindAreas
            .MatlSpec = _MatlSpec
            .DiaType = _DiaType
        End With
    End Sub

    ''' <summary>
    ''' Copies values one by one into a new element that has the same Parent and WindAreas. DiaType,
    ''' Use_Composite and the composite collections are not copied, so the clone's Dia returns OD
    ''' and its section properties use the tube formulas.
    ''' </summary>
    Public Function Clone() As ClsRisElem
        Dim clone_ As New ClsRisElem
        With clone_
            .Parent = Parent
            .Elevation = Elevation
            .OD = OD
            .Thk = Thk
            .CA = CA
            .Dens = Dens
            .FyH = FyH
            .FyC = FyC
            .Fuh = Fuh
            .Fuc = Fuc
            .EH = EH
            .EC = EC
            .AlphaH = AlphaH
            .AlphaC = AlphaC
            .AllowH = AllowH
            .AllowC = AllowC
            .TempH = TempH
            .TempC = TempC
            .TempInstall = TempInstall
            .Press = Press
            .Circ_Joint_Eff = Circ_Joint_Eff
            .Long_Joint_Eff = Long_Joint_Eff
            .WindOD = WindOD               ' Don't want this to move with the pipe OD
            .Expansion_Hot = Expansion_Hot
            .Expansion_Cold = Expansion_Cold
            .WindAreas = WindAreas
            .Lsr = Lsr
            .Leff = Leff
            .Lined = Lined
            .MatlSpec = MatlSpec
            .MembNum = MembNum
            .AllowLocBuckling = AllowLocBuckling

        End With
        Return clone_
    End Function

    ''' <summary>
    ''' Overrides the base load type so this element's attachment load is reported as uniform.
    ''' </summary>
    Public Overrides ReadOnly Property StackAttachLoadType As String
        Get
            Return "Uniform"
        End Get
    End Property

    Public Function ID(Corroded As Boolean) As Double
        Dim functionReturnValue As Double

        ' Thk and CA are in inches, so the wall is divided by 12 before it is taken from OD in
        ' feet. For OD 2, Thk 0.5 and CA 0.125, this gives about 1.917 uncorroded and 1.938
        ' corroded.
        functionReturnValue = If(Corroded, OD - 2 * (Thk - CA) / 12, OD - 2 * (Thk) / 12)


        Return functionReturnValue
    End Function
    Public Function Dia() As Double
        ' Only the exact text "ID" selects the uncorroded inside diameter; any other value,
        ' including an unset one, gives OD.
        Return If(DiaType = "ID", ID(False), OD)
    End Function

    Public Function Corrosion(Corroded As Boolean) As Double
        Dim functionReturnValue As Double

        functionReturnValue = If(Corroded, CA, 0)


        Return functionReturnValue
    End Function

    Public Function Thick(Corroded As Boolean) As Double
        Dim functionReturnValue As Double

        ' Remaining wall in inches: Thk less CA when Corroded, otherwise the full Thk.
        functionReturnValue = Thk - Corrosion(Corroded)


        Return functionReturnValue
    End Function

    Public Function Dist_Centroid(Corroded As Boolean) As Double
        Dim functionReturnValue As Double
        If Use_Composite Then
            ' Distance from the origin to the combined centroid of the selected rectangle set; a
            ' plain tube counts as centred and gives 0.
            functionReturnValue = If(Corroded, ((Composite_Corroded.Comb_Xc) ^ 2 + (Composite_Corroded.Comb_Yc) ^ 2) ^ 0.5, ((Composite_Uncorroded.Comb_Xc) ^ 2 + (Composite_Uncorroded.Comb_Yc) ^ 2) ^ 0.5)
        Else
            functionReturnValue = 0.0
        End If
        Return functionReturnValue
    End Function

    Public Function Area(Corroded As Boolean) As Double


        Dim Dia As Double = OD * 12
        Dim avgThk As Double = If(Corroded, Thk - CA, Thk)

        Dim functionReturnValue As Double
        If Use_Composite Then
            functionReturnValue = If(Corroded, Composite_Corroded.Comb_Area, Composite_Uncorroded.Comb_Area)
        Else
            ' Annulus area in square inches. For OD 2 ft (24 in) and Thk 0.5, this is pi/4 × (576
            ' − 529) ≈ 36.9.
            functionReturnValue = PI * 0.25 * ((Dia) ^ 2 - (Dia - 2 * avgThk) ^ 2)
        End If
        Return functionReturnValue
    End Function

    Public Function MomOfInertia(Corroded As Boolean) As Double
        Dim Dia As Double = OD * 12
        Dim avgThk As Double = If(Corroded, Thk - CA, Thk)
        Dim functionReturnValue As Double
        If Use_Composite Then
            functionReturnValue = If(Corroded, Composite_Corroded.Comb_Imin, Composite_Uncorroded.Comb_Imin)
        Else
            ' Plain tube inertia in inches to the fourth power, with the inner diameter reduced by
            ' twice the wall, corroded or not.
            functionReturnValue = PI / 64.0 * ((Dia) ^ 4 - (Dia - 2 * avgThk) ^ 4)
        End If
        Return functionReturnValue
    End Function

    Public Function SecMod(Corroded As Boolean) As Double
        Dim functionReturnValue As Double

        If Use_Composite Then
            functionReturnValue = If(Corroded, Composite_Corroded.Comb_Smin, Composite_Uncorroded.Comb_Smin)
        Else
            ' The elastic modulus divides the inertia by the outer radius in inches.
            functionReturnValue = MomOfInertia(Corroded) / (OD * 12 / 2)
        End If

        Return functionReturnValue
    End Function

    Public Function Zplastic(Corroded As Boolean) As Double
        ' Plastic modulus of the tube, (D³ − d³)/6 in cubic inches, with D the outer diameter in
        ' inches.
        Dim functionReturnValue As Double = ((12 * OD) ^ 3 - (12 * OD - 2 * (Thk - Corrosion(Corroded))) ^ 3) / 6.0
        If Use_Composite Then
            ' comb_S divides comb_I by the outer radius in inches. The tube plastic modulus is
            ' then scaled by SecMod over comb_S, so it tracks the composite elastic modulus in
            ' proportion.
            Dim comb_I As Double = 0.04908738521234052 * ((OD * 12) ^ 4 - (12 * OD - 2 * Thick(Corroded)) ^ 4)
            Dim comb_S As Double = comb_I / (OD * 12 / 2)

            Dim coeff As Double = SecMod(Corroded) / comb_S
            functionReturnValue = coeff * (functionReturnValue)
        End If


        Return functionReturnValue
    End Function

    Public Function RadOfGyration(Corroded As Boolean) As Double
        Dim functionReturnValue As Double

        ' Square root of inertia over area, both taken from the composite set when Use_Composite
        ' is true. A zero area gives an infinite or NaN result rather than an exception.
        functionReturnValue = (MomOfInertia(Corroded) / Area(Corroded)) ^ 0.5


        Return functionReturnValue
    End Function

    Public Function PolarMomofInertia(Corroded As Boolean) As Double
        Dim functionReturnValue As Double

        ' Uses the tube formula whatever Use_Composite holds; it is twice the plain-tube bending
        ' inertia.
        functionReturnValue = PI / 32.0 * ((OD * 12) ^ 4 - (OD * 12 - 2 * (Thk - Corrosion(Corroded))) ^ 4)


        Return functionReturnValue
    End Function

    Public Function WtUni(Corroded As Boolean) As Double
        ' Dividing by 144 turns the square-inch area into square feet before it is multiplied by
        ' Dens.
        Return Area(Corroded) * Dens * (1.0 / 144.0)
    End Function

    Private Function Temp(Hot As Boolean) As Double
        Return If(Hot, TempH, TempC)
    End Function

    Private Function Desc() As String
        Dim functionReturnValue As String

        ' Formats OD with the feet/metres three-place length unit and Thk with the
        ' inches/millimetres unit, both for the ENGLISH system.
        functionReturnValue = "RISER OD = " & PublicUnits.Unit.Length.Ft_m_3places.SendStrToForm(OD, "ENGLISH") _
        & ", Thk = " & PublicUnits.Unit.Length.In_mm.SendStrToForm(Thk, "ENGLISH")

        Return functionReturnValue
    End Function

    ''' <summary>
    ''' This selector, Fy, Fu, Allow and the private Temp each return the hot value when Hot is true
    ''' and the cold value otherwise.
    ''' </summary>
    Public Function E(Hot As Boolean) As Double
        Return If(Hot, EH, EC)

    End Function
    Public Overrides Sub Validate()

    End Sub
    Public Function Fy(Hot As Boolean) As Double
        Return If(Hot, FyH, FyC)
    End Function

    Public Function Fu(Hot As Boolean) As Double
        Return If(Hot, Fuh, Fuc)
    End Function

    Public Function Allow(Hot As Boolean) As Double
        Return If(Hot, AllowH, AllowC)
    End Function
    Private Function Slenderness(Corroded As Boolean, Optional K As Double = 1.0) As Double
        ' Leff times the effective length factor K, divided by the radius of gyration. With K 1,
        ' Leff 240 and a radius of 8, the ratio is 30.
        Return K * Leff / RadOfGyration(Corroded)
    End Function

#End Region '  PUBLIC FUNCTIONS

End Class
