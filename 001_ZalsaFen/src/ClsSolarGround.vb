' Models a ground-mounted solar panel array for wind loading. It holds the panel geometry as
' unit-aware entries, checks them against the applicability limits in Validate, and builds the 3D
' corner points of every panel. The constructor creates the entries, fills the default values and
' only then clears DisableValidation. Validate clears the errors, checks each limit, raises change
' notices and refreshes the 3D view. S is derived from St, Lc and ω rather than stored, and Wg is
' computed on read from Wc, Nc and SL. Panels lays the Nr×Nc grid out through
' Generate_Solar_Panel, with the edge heights taken from Calc_h1 and Calc_h2.
Imports ZalsaDex
Imports System.Windows
Imports ZalsaDex.HelpBuilders
Imports devDept.Geometry

<Serializable>
Public Class ClsSolarGround
    Inherits ClsStructureBase
    Implements IUserInput
    Implements IStructure

#Region "INPUTS"
    ''' <summary>
    ''' Height of the panel's mid point. Calc_h1 and Calc_h2 subtract and add half the panel's
    ''' vertical rise to it, and Validate keeps H/Lc between 0.5 and 0.8.
    ''' </summary>
    Public Property H As Units.Length

    ''' <summary>
    ''' Panel tilt ω. It is read in radians for the cos and sin terms and in degrees for the 60°
    ''' limit in Validate.
    ''' </summary>
    Public Property W As Units.Angular

    ''' <summary>
    ''' Chord along the slope. It feeds S, the row pitch in Panels, both edge heights and most of
    ''' the ratio checks in Validate.
    ''' </summary>
    Public Property Lc As Units.Length

    Public Property Wc As Units.Length

    ''' <summary>
    ''' Rows are stepped along Y in Panels, and Validate requires at least 3.
    ''' </summary>
    Public Property Nr As Units.Integer

    ''' <summary>
    ''' Columns are stepped along X in Panels, and Nc also sets the row length Wg.
    ''' </summary>
    Public Property Nc As Units.Integer

    ''' <summary>
    ''' Horizontal distance between adjacent rows which is the center to center distance between 
    ''' </summary>
    ''' <returns></returns>
    Public Property S As Double
        Get
            ' Returns feet: the open gap St plus the panel's plan depth Lc·cos(ω). For example,
            ' St = 7 ft, Lc = 8 ft and ω = 0° give 7 + 8 = 15 ft.
            Return St.Feet + Lc.Feet * Math.Cos(W.Radians)
        End Get
        Set(value As Double)
            ' Works the getter backwards: S is not stored, so setting it changes St and keeps Lc
            ' and ω. A 15 ft entry with Lc = 8 ft and ω = 0° stores St = 7 ft.
            St.Feet.Value = value - (Lc.Feet * Math.Cos(W.Radians))
            ' Validate reruns so the new St is checked and the S and Wg change notices go out.
            Validate()
        End Set
    End Property
    ''' <summary>
    ''' Shared text appended to both the SUI and St tooltips in the constructor.
    ''' </summary>
    ReadOnly Property SandSt_Tooltip As String
        Get
            Return $"The values of S and {Html.Subscript("S", "T")} are automatically changed if one of the parameters are changed, according to the following relationship: S = {Html.Subscript("S", "T")}-{Html.Subscript("L", "c")}*Cos(ω)"
        End Get
    End Property
    ''' <summary>
    ''' On-screen entry for S, listed in UIEntries. The help criterion St ≤ 2·S prints it in place
    ''' of S.
    ''' </summary>
    Public Property SUI As UIEntry

    ''' <summary>
    ''' The stored spacing value; S is derived from it.
    ''' </summary>
    Public Property St As Units.Length

    ''' <summary>
    ''' Gap between columns. It adds to the column pitch in Panels and appears (Nc−1) times in Wg.
    ''' </summary>
    Public Property SL As Units.Length

    ''' <summary>
    ''' Only checked here, against 0.014·Lc in Validate.
    ''' </summary>
    Public Property Sp As Units.Length

    ''' <summary>
    ''' Validate checks it with AcceptableRange using the bounds 0–100 and 0.5–50.
    ''' </summary>
    Public Property N As Units.Dimensionless

    Public Property Beta As Units.Dimensionless

    ''' <summary>
    ''' Returns 0 for any wind direction; the argument is not read.
    ''' </summary>
    Public Function WidthNormalToWind(WindDirection As String) As Double
        Return 0
    End Function

    Public Function WidthParToWind(WindDirection As String) As Double
        Return 0
    End Function

#End Region
#Region "CALCULATED"

    ''' <summary>
    ''' The length of the shortest row, but since the software assumes a rectangular array all rows are the same length.  This is automatically calculated
    ''' based upon: Wg = Wc*Nc + SL(Nc-1)
    ''' </summary>
    ''' <returns></returns>
    Public Property Wg As Units.Length
#End Region
#Region "IUserInput Implementation"
    ''' <summary>
    ''' This array is also handed to HelpBuilder.Standard in Help, so the help lists the same
    ''' entries in the same order, including the computed Wg.
    ''' </summary>
    Public Overrides ReadOnly Property UIEntries As IEnumerable(Of IEntry)
        Get
            Return {HelpButtonUI, H, Lc, Wc, W, Nr, Nc, SUI, Sp, St, SL, Wg, N, Beta}
        End Get
    End Property

#End Region

#Region "INITIALIZATION"
    ''' <summary>
    ''' Returns the help system.
    ''' </summary>
    ''' <returns></returns>
    Public Overrides ReadOnly Property Help(
            Optional TOCLevel As Integer = 0,
            Optional HeaderTextHorizontalAlignment As HorizontalAlignment = HorizontalAlignment.Center
            ) As ClsOutput_Collection
        Get
            ' Collects the applicability criteria shown ahead of the standard entry help.
            Dim Output As New ClsOutput_Collection

            Output.AddLineMulti("ASCE 7 has a method for calculating wind loads on a solar panel array that is ground mounted.  The parameters are specified for the panels. " &
                                "This method is based upon the following criteria being met:",, HorizontalAlignment.Left, 12, TextIndent:=105)
            Output.AddBlank()
            Output.AddVideo("5OYZZD63XVo")
            Output.AddBlank()
            ' Each criterion line here mirrors a check made in Validate.
            Output.AddLine($"6 ft [1.8 m] {CharsW.LEQ} {Lc} {CharsW.LEQ} 14 ft [4.4 m]")
            Output.AddLine($"{Wg.Feet}/{Lc} {CharsW.GEQ} 7")
            Output.AddLine($"0° {CharsW.LEQ} ω {CharsW.LEQ} 60°")
            Output.AddLine($"0.5 {CharsW.LEQ} h/{Lc} {CharsW.LEQ} 0.8")
            Output.AddLine($"0.2 {CharsW.LEQ} {Lc}/S {CharsW.LEQ} 0.6")
            Output.AddLine($"{Sp} {CharsW.LEQ} 0.014•{Lc}")
            Output.AddLine($"{SL} {CharsW.LEQ} 0.25•{Lc}")
            ' Corresponds to the St ≤ 2·S check in Validate, with SUI printed for S.
            Output.AddLine($"{St} {CharsW.LEQ} 2•{SUI}")

            Output.AddBlank()
            Output.AddLineMulti("The force and moment for each panel are then calculated for Zone 1 and 2.  For a reference of which zone to use for a given panel, " & _
                                "refer to the figure below.",, HorizontalAlignment.Left, 12, TextIndent:=105)

            Output.AddBlank()

            Output.AddImage("A722_Fig29_4_9", 550, HorizontalAlignment.Center)
            Output.AddBlank()

            ' Combines the entry list with the criteria text gathered in Output.
            Return HelpBuilder.Standard(
                    UIEntries,
                    "Solar Panels on Ground",
                    "Solar Panels on Ground",
                    "",
                    "",
                    Output.[With](),
                    TOCLevel,
                    HeaderTextHorizontalAlignment)
        End Get
    End Property
    Public Overrides Sub Validate()
        ' The flag stays set for the whole run and is cleared at the end, so a call made while a
        ' run is in progress returns at once.
        If DisableValidation = True Then Exit Sub
        DisableValidation = True
        Me.ClearErrorsAll 'Clear all errors
        '--------Check for Special Conditions----------
        '   ASCE 7-16   29.4.3
        Lc.Feet.AcceptableRange(6, 14, 6, 14, ">=", "<=", ">=", "<=", True)

        '   ASCE 7-16   29.4.2
        Dim Lcoef As String = $"The following must be met: {Wg.Feet}/{Lc} {CharsW.GEQ} 7"
        ' When the ratio fails, both sides are flagged: Wg must reach 7·Lc and Lc must not exceed
        ' Wg/7. With the defaults, Wg = 59 ft and Lc = 8 ft give 7.375, so the check passes.
        If Wg.Feet / Lc.Feet < 7 Then
            Wg.Feet.ValueMeets(">=", 7 * Lc.Feet, Lcoef, False, True, 0.01)
            Lc.Feet.ValueMeets("<=", Wg.Feet / 7, Lcoef, False, True, 0.01)
        End If

        '   ASCE 7-16   29.4.2   
        W.Degrees.ValueMeets("<=", 60, "", True, False, 0.01)

        Dim hLc As String = $"The following must be met:  0.5 {CharsW.LEQ} h/{Lc} {CharsW.LEQ} 0.8"
        ' Below 0.5, both H and Lc are flagged. For example, Lc = 8 ft needs H ≥ 4 ft.
        If H.Feet / Lc.Feet < 0.5 Then
            H.Feet.ValueMeets(">=", 0.5 * Lc.Feet, hLc, True, True, 0.01)
            Lc.Feet.ValueMeets("<=", H.Feet / 0.5, hLc, False, True, 0.01)
        End If

        '   ASCE 7-16   29.4.3
        If H.Feet / Lc.Feet > 0.8 Then
            H.Feet.ValueMeets("<=", 0.8 * Lc.Feet, hLc, False, True, 0.01)
            Lc.Feet.ValueMeets(">=", H.Feet / 0.8, hLc, False, True, 0.01)
        End If

        '   ASCE 7-16   29.4.3
        Dim L_S As String = $"The following must be met:  0.2 {CharsW.LEQ} {Lc}/S {CharsW.LEQ} 0.6"
        ' S is a plain Double, not an entry, so it goes through the class-level ValueMeets with
        ' its own name and unit. For example, S = 50 ft and Lc = 8 ft give 0.16, which is below
        ' 0.2.
        If Lc.Feet / S < 0.2 Then
            Lc.Feet.ValueMeets(">=", 0.2 * S, L_S, False, True, 0.01)
            ValueMeets("S", S, "<=", Lc.Feet / 0.2, Unit.Length.Ft_m_3places, Header, L_S, False, True, 0.01)
        End If

        '   ASCE 7-16   29.4.3
        If Lc.Feet / S > 0.6 Then
            ' S = 12 ft and Lc = 8 ft give 0.667. That asks for Lc ≤ 7.2 ft or S ≥ 13.33 ft.
            Lc.Feet.ValueMeets("<=", 0.6 * S, L_S, False, True, 0.01)
            ValueMeets("S", S, ">=", Lc.Feet / 0.6, Unit.Length.Ft_m_3places, Header, L_S, False, True, 0.01)
        End If

        '   ASCE 7-16   29.4.3
        Sp.Feet.ValueMeets("<=", 0.014 * Lc.Feet, $"{Sp} {CharsW.LEQ} 0.014•{Lc.Feet}", True, True, 0.01)
        SL.Feet.ValueMeets("<=", 0.25 * Lc.Feet, $"{SL} {CharsW.LEQ} 0.25•{Lc.Feet}", True, True, 0.01)
        ' S already includes St, so this bound follows from St ≤ 2·(St + Lc·cos ω).
        St.Feet.ValueMeets("<=", 2 * S, $"{St} {CharsW.LEQ} 2•S", True, False, 0.01)

        '   ASCE 7-16   29.4.4
        Nr.All.ValueMeets(">=", 3, "", True, False, 0.01)
        ' Columns need only 1, while rows need 3 above.
        Nc.All.ValueMeets(">=", 1, "", True, False, 0.01)

        '--------Check for General Conditions----------
        St.Feet.ValueMeets(">=", 0, "", False, False, 0.01)

        '   ASCE 7-16   29.4.2   
        ValueMeets("S", S, ">=", Lc.Feet * Math.Cos(W.Radians), Unit.Length.Ft_m_3places, Header, "", False, False, 0.01)

        '   ASCE 7-16   29.4.2   
        SL.Feet.ValueMeets(">=", 0, "", False, False, 0.01)

        '   ASCE 7-16   C29.4.5
        N.Places2.AcceptableRange(0, 100, 0.5, 50, ">", "<=", ">=", "<=", True)
        Beta.Places3.AcceptableRange(0, 0.05, 0.002, 0.05, ">", "<=", ">=", "<=", True)

        '-------Raise Properties Changed------
        If MainMenuGlobal.ASCE IsNot Nothing Then
            ' The global settings are revalidated only when the ASCE object exists.
            MainMenuGlobal.ASCE.Settings.ValidateCriteria()
        End If
        ' S and Wg are computed, so their notices are raised by name before the general notice.
        RaisePropertyChanged(NameOf(S))
        RaisePropertyChanged(NameOf(Wg))
        RaisePropertyChangedAll()
        ' The 3D view is redrawn after every value has been checked.
        EyeShotWind1.UpdateEyeshot()
        ' Cleared last, so the next edit can validate again.
        DisableValidation = False
    End Sub


    ''' <summary>
    ''' Area in square inches, recomputed on each read. A 5 ft × 8 ft panel gives 60 × 96 = 5760
    ''' in².
    ''' </summary>
    Public Function Area() As Units.Area
        Area = New Units.Area(Me, "A", $"Area of Panel: {Wc}•{Lc}") With {.BaseOverrideGet = Function(x) x.Wc.Inches * x.Lc.Inches}
    End Function


    ''' <summary>
    ''' The entries must exist before the defaults below write into them and before Validate is
    ''' allowed to run.
    ''' </summary>
    Sub New()

        H = New Units.Length(Me, "h", "Mean height of panel", "Mean height of panel, which is the Height from ground surface to mid point of solar panel", PublicConst.Sign.Positive, "H") With {.SetDefaultFeetMeters = True}

        W = New Units.Angular(Me, "ω", "Solar Panel Angle to Ground Surface", "The Angle that the solar panel makes with the ground surface.", Nothing, "W")

        Lc = New Units.Length(Me, Html.Subscript("L", "c"), "Panel Chord Length in Slope", "The solar panel chord length in the direction of the slope", PublicConst.Sign.Positive, "Lc") With {.SetDefaultFeetMeters = True}

        Wc = New Units.Length(Me, Html.Subscript("W", "c"), "Panel Chord Width", "The solar panel chord width perpendicular to the direction of slope.", PublicConst.Sign.Positive, "Wc") With {.SetDefaultFeetMeters = True}

        Nr = New Units.Integer(Me, Html.Subscript("N", "r"), "Number of Rows", "The number of rows of panels in the direction perpendicular to the panel slope.  Enter 1 if only a single solar panel is being modeled.", PublicConst.Sign.Positive, "Nr")

        Nc = New Units.Integer(Me, Html.Subscript("N", "c"), "Number of Columns", "Enter the number of Columns of panels, in the direction parallel with the panel slope.  Enter 1 if only a single solar panel is being modeled.", PublicConst.Sign.Positive, "Nc")


        SUI = New UIEntry(Me, "S", PublicConst.UITypes.Length, Unit.Length.Ft_m_3places, "S",
                          $"The Center-to-center spacing of rows, which is the distance from the center of one panel to the center of a panel on the adjacent row. {SandSt_Tooltip}", "SUI") With {.Description = "Center-to-center row spacing"}
        St = New Units.Length(Me, Html.Subscript("S", "T"), "Distance between Panel Rows", $"Horizontal distance in transverse direction of open area between adjacent rows. {SandSt_Tooltip}", PublicConst.Sign.Positive, "St")

        SL = New Units.Length(Me, Html.Subscript("S", "L"), "Gap between panel columns", "Horizontal distance in longitudinal direction of open area within a single row.", PublicConst.Sign.Positive, "SL") With {.SetDefaultFeetMeters = True}

        Sp = New Units.Length(Me, Html.Subscript("S", "p"), "Gap between adjacent panels.", "Gap between adjacent panels in both directions", PublicConst.Sign.Positive, "Sp") With {.SetDefaultFeetMeters = True}


        N = New Units.Dimensionless(Me, "n", "", $"Lowest natural frequency of the mode of interest. The Commentary in ASCE 7-22 C29.4.5 provides the following guidance for determining natural frequency....A practical approach to obtain these dynamic properties for ground-mounted fixed-tilt solar panel systems is to conduct field measurements on representative full-scale systems. As discussed in Section C26.11, most computer software used in the analysis of structures would provide estimates of the natural frequencies of the structure being analyzed.", PublicConst.Sign.Positive, "N") With {.SetDefaultPlaces2 = True}

        Beta = New Units.Dimensionless(Me, "β", "Damping Ratio", "Damping ratio for system. The Commentary in ASCE 7-22 C29.4.5 provides the following guidance for determining natural frequency....A practical approach to obtain these dynamic properties for ground-mounted fixed-tilt solar panel systems is to conduct field measurements on representative full-scale systems. General guidance on damping ratios for various types of structures is also provided in Section C26.11. The damping ratio used in Figure 29.4-11 should be the structural damping, rather than the total damping including aerodynamic damping. Aerodynamic damping may be experienced by a structure oscillating in air. The aerodynamic damping can be positive, adding to the structural damping, or negative, which can lead to unstable oscillations.", PublicConst.Sign.Positive, "Beta")

        ' Wg is computed in inches on each read. With the defaults, 60·10 + 12·9 = 708 in, which
        ' is 59 ft.
        Wg = New Units.Length(Me, Html.Subscript("W", "g"), "Row Length", "The length of the shortest row, but since the software assumes a rectangular array all rows are the same length.  This is automatically calculated based upon: Wg = Wc•Nc + SL•(Nc-1)", PublicConst.Sign.Positive, "Wg") With {
                                 .BaseOverrideGet = Function(x As ClsSolarGround) x.Wc.Inches * x.Nc.All + x.SL.Inches * (x.Nc.All - 1)}

        ' Defaults for the stored values; H and W are not set here. With ω = 0 these give S = 7 +
        ' 8 = 15 ft.
        Lc.Feet.Value = 8
        Wc.Feet.Value = 5
        SL.Feet.Value = 1
        St.Feet.Value = 7
        Sp.Feet.Value = 0
        Nr.All.Value = 3
        Nc.All.Value = 10
        N.Places2.Value = 1
        Beta.Places3.Value = 0.01

        ' Name serves as the header, the grid item text and the help title key.
        Name = "Solar Panels on Ground"
        TTip = MultiLine({"A solar panel Or an array of solar panels mounted on the Ground."})
        GridSelectItem = New GridSelectImageSettings() With {.Text = Name, .ToolTip = TTip, .ImageSource = "/Resources/General/Wizard/Structures/SolarGround.png"}
        Header = Name

        UpdateHelp(Name)

        ' Validation is enabled only after every entry and default is in place.
        DisableValidation = False
    End Sub

    Public Overrides Function GetLayers() As String()
        Return {"Dimensions", "Solar"}
    End Function


    ''' <summary>
    ''' Each value is read or written under a key that starts with the "SolarGround." prefix, and
    ''' each call is given its own numeric value. S and Wg are derived, so they need no key.
    ''' </summary>
    Public Sub FileIO(prefix As String) Implements IStructure.FileIO
        prefix &= "SolarGround."
        Lc.Feet.LineIO(prefix & "Lp", 10)
        Wc.Feet.LineIO(prefix & "Wp", 5)
        H.Feet.LineIO(prefix & "h", 3)
        Sp.Feet.LineIO(prefix & "Sp", 0)
        St.Feet.LineIO(prefix & "ST", 1)
        SL.Feet.LineIO(prefix & "SL", 1)
        Nr.All.LineIO(prefix & "Nr", 1)
        Nc.All.LineIO(prefix & "Nc", 1)
        N.Places2.LineIO(prefix & "N", 1)
        Beta.Places3.LineIO(prefix & "Beta", 0.01)
    End Sub

    ''' <summary>
    ''' Delegates to InputEchoBuilder.Standard for this structure's entries.
    ''' </summary>
    Function InputEcho() As ClsOutput_Collection Implements IStructure.InputEcho
        Return InputEchoBuilder.Standard(Me, 0, "Solar Panel on Ground Inputs", "Solar Panel on Ground Inputs:")

    End Function


#End Region 'Initialization

#Region "ROUTINES"

    ''' <summary>
    ''' Calculates the distance from the ground surface to the lower edge of the panel.  The lesser of the extreme value will be taken
    ''' when based upon multiple panels.
    ''' </summary>
    ''' <returns></returns>
    Public Function Calc_h1(Optional Output As ClsOutput_Collection = Nothing) As Double

        ' Lower edge height is H minus half the vertical rise. With H = 5 ft, Lc = 8 ft and ω =
        ' 30°, h1 = 5 − 2 = 3 ft.
        Dim h1 As Double = H.Feet - (0.5 * Lc.Feet * Math.Sin(W.Radians))

        ' With no Output, nothing is recorded and only the value is returned.
        Output?.Add("h1", "Dist from Ground Surface to Lower Panel Edge: Min(hny, hnp)", h1, UnitSystem.Eng, Unit.Length.Ft_m_3places)

        Return h1
    End Function

    ''' <summary>
    ''' Calculates the distance from the ground surface to the upper edge of the panel.  The greater of the extreme value will be taken
    ''' when based upon multiple panels.
    ''' </summary>
    ''' <returns></returns>
    Public Function Calc_h2(Optional Output As ClsOutput_Collection = Nothing) As Double

        ' Upper edge height. The same inputs give h2 = 5 + 2 = 7 ft.
        Dim h2 As Double = H.Feet + (0.5 * Lc.Feet * Math.Sin(W.Radians))

        Output?.Add("h2", "Dist from Ground Surface to Upper Panel Edge: Max(hny, hnp)", h2, UnitSystem.Eng, Unit.Length.Ft_m_3places)

        Return h2
    End Function
    ''' <summary>
    ''' Returns the height of the upper panel edge above the ground surface.
    ''' </summary>
    Public Overrides Function Ht(Optional Output As ClsOutput_Collection = Nothing) As Double
        ' The upper edge height is the structure's height and the only elevation in
        ' Struc_Elev_List.
        Return Calc_h2(Nothing) 'Returns the greater of the heights.
    End Function


    Public Function Panels() As ClsPanel_Collection Implements IStructure.Panels


        ' Grid origin; the first panel's lower-left corner sits here.
        Dim X As Double = 0
        Dim Y As Double = 0

        Panels = New ClsPanel_Collection

        For Col As Double = 1 To Nc.All.Value
            For Row As Double = 1 To Nr.All.Value

                'Calculate the starting position
                Dim X1 As Double = X + (Col - 1) * (SL.Feet + Wc.Feet)
                ' Row pitch equals S. With St = 7, Lc = 8 and ω = 0, the rows start at Y = 0, 15,
                ' 30.
                Dim Y1 As Double = St.Feet + (Lc.Feet * Math.Cos(W.Radians))
                Dim Y2 As Double = Y + (Row - 1) * Y1
                ' Generate_Solar_Panel returns a collection holding one panel, and it is added
                ' here.
                Panels.Add(Generate_Solar_Panel(X1, Y2, Row, Col))
            Next
        Next

    End Function
    ''' <summary>
    ''' Given the X and Y location of the left front corner, create a single panel.
    ''' </summary>
    ''' <param name="X"></param>
    ''' <param name="Y"></param>
    ''' <returns></returns>
    Private Function Generate_Solar_Panel(X As Double, Y As Double, RowNum As Integer, ColNum As Integer) As ClsPanel_Collection


        'Calculations for Y1/Y2
        Dim Y1 As Double = Y
        ' The plan depth Lc·cos ω puts the upper edge further along +Y than the lower edge.
        Dim Y2 As Double = Y + (Lc.Feet * Math.Cos(W.Radians))

        ' Base offsets are zero, so the corner heights come wholly from Calc_h1 and Calc_h2.
        Dim Z1 As Double = 0
        Dim Z2 As Double = 0

        ' Lower corners sit at h1 on Y1 and upper corners at h2 on Y2, so every panel rises toward
        ' +Y. Desc records its row and column as "row-col".
        Dim NewPanel As New ClsPanel() With {
                .PtLwrLeft = New Point3D(X, Y1, Z1 + Calc_h1()),
                .PtLwrRight = New Point3D(X + Wc.Feet, Y1, Z1 + Calc_h1()),
                .PtUprLeft = New Point3D(X, Y2, Z2 + Calc_h2()),
                .PtUprRight = New Point3D(X + Wc.Feet, Y2, Z2 + Calc_h2()),
                .Shape = "Trapezoid",
                .Location = "Solar Panels on Ground",
                .Desc = $"{RowNum}-{ColNum}"
        }

        Generate_Solar_Panel = New ClsPanel_Collection
        Generate_Solar_Panel.Add(NewPanel)

    End Function

    ''' <summary>
    ''' Return a list of the height above the ground surface.  Used for each Z case is evaluated.
    ''' </summary>
    ''' <returns></returns>
    Public Function Struc_Elev_List() As IEnumerable(Of Double) Implements IStructure.Struc_Elev_List
        ' A single elevation, the upper edge height from Ht.
        Return {Ht()}
    End Function

#End Region

End Class
