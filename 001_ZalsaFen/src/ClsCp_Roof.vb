' Represents one roof wind zone: its pressure coefficients Cp_Min and Cp_Max, its zone and
' distance range, its locations and the panels it covers. One of the two SetAll methods fills the
' fields first: parallel-to-ridge zones keep zone strings, while normal-to-ridge zones clear them.
' Each pressure is built by ASCE.Standard.Proof from a Cp, a positive or negative internal
' coefficient (GCPi) and the G value for WindDirection. WindDirection is read from the parent
' ClsCp_Roof_Collection. CreateElements hands the governing pressures to the panels, and the text
' members format rows for output tables.
Imports ZalsaDex
Imports ZalsaDex.PublicUnits

<Serializable>
Public Class ClsCp_Roof
    Inherits UniversalParent

#Region " Public Class Variables "

    Public Property Var As String
    Public Property Description As String
    Public Property Dist_Start As Double
    Public Property Dist_End As Double
    Public Property Cp_Min As Double
    Public Property Cp_Max As Double
    Public Property Override_GCPI As Object
    Public Property Panels As ClsPanel_Collection
    Private Property Zone_Start_String As String
    Public Property Zone_End_String As String
    Public Property Zone_Start As Double
    Public Property Zone_End As Double
    Public Property Location As String
    Public Property Locations As New List(Of String)
    Public Property ParToRidge As Boolean
    Public Property BasisNA As Boolean = False
    Public Property HorPress As Boolean
    ''' <summary>
    ''' Looked up from the containing collection on every read; with no such parent the
    ''' null-conditional yields Nothing.
    ''' </summary>
    Private ReadOnly Property WindDirection As String
        Get
            Return Parents.GetParent(Of ClsCp_Roof_Collection)(Me)?.WindDirection
        End Get
    End Property
    Public ReadOnly Property Slope As Double
        Get
            ' Only the first panel's slope is used; with no panels or a blank wind direction the
            ' slope is 0.
            Dim out As Double = If(Panels.HasItems AndAlso IsNotBlank(WindDirection), Panels(0)?.SlopeRelativeToWind(WindVector(WindDirection)).Degrees, 0.0)
            Return out
        End Get
    End Property

#End Region

#Region " Public Methods "


    Public Sub SetAll_ParToRidge(_Var As String, _Desc_Short As String, _Location As String, _Zone_Start As Double, _Zone_Start_String As String, _Zone_End As Double, _Zone_End_String As String, _Dist_Start As Double, _Dist_End As Double, _Cp_Min As Double, _Cp_Max As Double, _Panels As ClsPanel_Collection, Optional _Override_GCPI As Object = Nothing, Optional _HorPress As Boolean = False)
        Var = _Var
        Description = _Desc_Short
        Dist_Start = _Dist_Start
        Dist_End = _Dist_End
        Cp_Min = _Cp_Min
        Cp_Max = _Cp_Max
        Panels = _Panels
        Override_GCPI = _Override_GCPI
        Zone_Start = _Zone_Start
        Zone_Start_String = _Zone_Start_String
        Zone_End = _Zone_End
        Zone_End_String = _Zone_End_String
        Location = _Location
        ' This flag makes TableDescription append the zone strings and makes Basis return "P".
        ParToRidge = True
        HorPress = _HorPress
    End Sub

    Public Sub SetAll_NormToRidge(_Var As String, _Description As String, _Dist_Start As Double, _Dist_End As Double, _Cp_Min As Double, _Cp_Max As Double, _Panels As ClsPanel_Collection, Optional _Override_GCPI As Object = Nothing, Optional _Location As String = "")
        Var = _Var
        Description = _Description
        Dist_Start = _Dist_Start
        Dist_End = _Dist_End
        Cp_Min = _Cp_Min
        Cp_Max = _Cp_Max
        Panels = _Panels
        Override_GCPI = _Override_GCPI
        ' Normal-to-ridge zones have zero zone bounds, so DistStartText and DistEndText report
        ' "All".
        Zone_Start = 0
        Zone_Start_String = ""
        Zone_End = 0
        Zone_End_String = ""
        Location = _Location
        ParToRidge = False
    End Sub

    Public Function LineOut() As ClsOutput_Collection
        ' The format always shows a sign and three decimals, e.g. 0.18 becomes "+0.180" and -0.9
        ' becomes "-0.900".
        Return New ClsOutput_Collection From {{Var, Description, $"{Cp_Min:+0.000;-0.000}, {Cp_Max:+0.000;-0.000}", "ENGLISH", Unit.String}}
    End Function
    Public Function TableDescription() As String
        If ParToRidge Then
            ' With Description "Edge", start "0" and end "h/2" this gives "Edge 0 to h/2"; an
            ' empty end string gives just "Edge 0".
            Return (Description + " " + If(Zone_End_String = "", $"{Zone_Start_String}", $"{Zone_Start_String} to {Zone_End_String}"))
        Else
            Return (Description)
        End If
    End Function
    Public Function LocationString() As String
        Dim l As List(Of String)
        Try
            ' Location is folded into Locations before the list is built, so the result covers
            ' both.
            If Not IsBlank(Location) Then Locations.List_Add_Unique_Object(Location)
            l = Locations.Where(Function(x) Not IsBlank(x)).Distinct.OrderBy(Function(x) x).ToList
            ' When the first entry is a positive number, the list is re-sorted numerically, so
            ' "10","2" becomes "2","10" rather than text order. If any other entry cannot convert,
            ' the Catch below returns "N/A".
            If Locations.HasItems AndAlso IsNumeric(Locations.First) AndAlso Locations.First.ConvertToDouble > 0 Then l = l.ToListOfDouble.OrderBy(Function(x) x).ToListOfString
            ' An empty list reports "All".
            Return If(l.Count > 0, l.List_to_String(60)(0), "All")
        Catch ex As Exception
            Return "N/A"
        End Try
    End Function

    Public Function Var_Detailed() As String
        Return If(Not Location.IsBlank, $"{Var} ({Location})", Var)
    End Function

    Public Function Cpmin() As Parameter
        Return New Parameter(Cp_Min, Html.Subscript("C", "min"), $"Minimum External Pressure Coefficient", Unit.None.Places3)
    End Function
    Public Function Cpmax() As Parameter
        Return New Parameter(Cp_Max, Html.Subscript("C", "max"), $"Maximum External Pressure Coefficient", Unit.None.Places3)
    End Function
    Private Function GCPi(ByVal UseNegative As Boolean) As Parameter
        Dim Out As Parameter = ASCE.Standard.GCpi(UseNegative)
        ' Only Value is replaced; the rest of the standard parameter is kept. For example, an
        ' override of 0.18 gives +0.18 for the positive case and -0.18 for the negative case.
        If Override_GCPI IsNot Nothing Then Out.Value = ZalsaDex.Extensions.ConvertToDouble((If(UseNegative, -1, 1)) * Override_GCPI)
        Return Out
    End Function
    Public ReadOnly Property GCPiPos As Double
        Get
            Return GCPi(False).Value
        End Get
    End Property
    Public ReadOnly Property GCPiNeg As Double
        Get
            Return GCPi(True).Value
        End Get
    End Property

    Public Function PressCpMin(UseNegativeGCpi As Boolean) As Parameter
        Return ASCE.Standard.Proof(Html.Subscript("p", "p_min"), Cpmin, UseNegativeGCpi, GCPi(UseNegativeGCpi), ASCE?.Standard.G(WindDirection))
    End Function
    Public ReadOnly Property PressCpMinGCpiPos As Parameter
        Get
            Return PressCpMin(False)
        End Get
    End Property
    Public ReadOnly Property PressCpMinGCpiNeg As Parameter
        Get
            Return PressCpMin(True)
        End Get
    End Property
    Public Function PressCpMax(UseNegativeGCpi As Boolean) As Parameter
        Return ASCE.Standard.Proof(Html.Subscript("p", "p_max"), Cpmax, UseNegativeGCpi, GCPi(UseNegativeGCpi), ASCE?.Standard.G(WindDirection))
    End Function
    Public ReadOnly Property PressCpMaxGCpiPos As Parameter
        Get
            Return PressCpMax(False)
        End Get
    End Property
    Public ReadOnly Property PressCpMaxGCpiNeg As Parameter
        Get
            Return PressCpMax(True)
        End Get
    End Property

    ''' <summary>
    ''' With positive GCpi this picks the lower of the two Cp pressures. The Parameters are compared
    ''' as Doubles.
    ''' </summary>
    Private Function PressMaxGCpiPos() As Double
        Return Math.Min(PressCpMin(False), PressCpMax(False))
    End Function
    ''' <summary>
    ''' With negative GCpi this picks the higher of the two Cp pressures; the pair is passed to the
    ''' panels in CreateElements.
    ''' </summary>
    Private Function PressMaxGCpiNeg() As Double
        Return Math.Max(PressCpMin(True), PressCpMax(True))
    End Function

    Private Function PressList() As List(Of Double)
        ' Holds all four Cp and GCpi combinations, so PressMaxOverall and PressMinOverall give the
        ' extremes across both internal pressure signs.
        Return {PressCpMinGCpiNeg.Value, PressCpMinGCpiPos.Value, PressCpMaxGCpiNeg.Value, PressCpMaxGCpiPos.Value}.ToList
    End Function
    Public ReadOnly Property PressMaxOverall As Double
        Get
            Return PressList.Max
        End Get
    End Property
    Public ReadOnly Property PressMinOverall As Double
        Get
            Return PressList.Min
        End Get
    End Property

    Public Sub CreateElements(ByRef WindElems As ClsWindElementCollection)
        If Panels.HasItems Then
            ' Var_Detailed labels the elements, and the standard's minimum pressure is passed
            ' along; a zone with no panels adds nothing to WindElems.
            Panels.Create_Elements(Var_Detailed, PressMaxGCpiPos, PressMaxGCpiNeg, ASCE.Standard.MinimumPressure(True), WindDirection, WindElems, False)
        End If
    End Sub

    Public ReadOnly Property DistStartText As String
        Get
            ' "All" is returned only when both zone bounds are zero within 0.0001, as
            ' SetAll_NormToRidge sets them; otherwise e.g. 12.5 shows as "12.500".
            Return If(Zone_Start.IsZero(0.0001) AndAlso Zone_End.IsZero(0.0001), "All", Format(Dist_Start, "0.000"))
        End Get
    End Property
    Public ReadOnly Property DistEndText As String
        Get
            Return If(Zone_Start.IsZero(0.0001) AndAlso Zone_End.IsZero(0.0001), "All", Format(Dist_End, "0.000"))
        End Get
    End Property
    Public Function Basis() As String
        ' BasisNA takes precedence; otherwise "P" marks parallel-to-ridge and "N" marks
        ' normal-to-ridge.
        Return If(Not BasisNA, If(ParToRidge, "P", "N"), "N/A")
    End Function

#End Region

End Class
