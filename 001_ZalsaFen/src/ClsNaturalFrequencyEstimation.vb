' Estimates a structure's natural frequency in Hz, either typed in by hand or computed from
' dimensions by a formula the user picks. The NFMethod string drives everything: the visibility
' properties show only the inputs the chosen formula reads, the NaturalFrequency getter picks the
' formula, and NaturalFrequencyDesc supplies matching formula text. The setters of NFMethod and
' NaturalFrequency call Validate, which checks only the inputs the current method uses and then
' raises change notifications so the bound UI refreshes. FileIO stores the method, the manual
' frequency and the pole, tower and tank dimensions under keys with a shared prefix.
Imports ZalsaDex

<Serializable()>
Public Class ClsNaturalFrequencyEstimation
    Inherits WPFNotificationsBase
    Implements IUserInput

    Sub New()
        ' The dropdown takes its items from NFMethodList and is bound to NFMethod by name, so
        ' choosing an item goes through the NFMethod setter and runs Validate.
        NFMethodUI = New UIDropDown(Me, NameOf(NFMethod), "Method", "Select the method that is to be used for the estimation of the natural frequency.", "NFMethodUI") With {
            .Description = "Select the Method for Frequency Estimation",
            .BindItemSource = NameOf(NFMethodList)
            }

        ' The entry can be edited only under the manual method, and its description is rebuilt
        ' from NaturalFrequencyDesc, so the formula text follows the selected method.
        NaturalFrequencyUI = New UIEntry(Me, NameOf(NaturalFrequency), PublicConst.UITypes.TypeName, PublicUnits.Unit.Dynamic.Hz, "NF", "Natural Frequency calculated from the selected Method.  If manual method is selected, then the user must manually enter the frequency in this field", "NaturalFrequencyUI") With {
            .SetDescription = Function(x As ClsNaturalFrequencyEstimation) x.NaturalFrequencyDesc,
            .SetEnable = Function(x As ClsNaturalFrequencyEstimation) x.NFMethod.In({"Manually Enter Natural Frequency"})
            }

        ' Each dimension's visibility lambda reads one of the *Visible properties, so only the
        ' inputs used by the selected formula are shown.
        MeanRoofHeight = New Units.Length(Me, "h", "Mean Roof Height", "Enter the mean roof height of the building being estimated.", PublicConst.Sign.NonNegative, NameOf(MeanRoofHeight)) With {
            .SetVisibility = Function(x As ClsNaturalFrequencyEstimation) x.MeanRoofHeightVisible,
            .SetDefaultFeetMeters = True
            }

        PoleHt = New Units.Length(Me, "Ht", "Overall height of the Pole/Mast", "Enter the overall height of the mast or pole, the length from the top of the pole/mast down to the base where it is anchored.", PublicConst.Sign.NonNegative, NameOf(PoleHt)) With {
            .SetVisibility = Function(x As ClsNaturalFrequencyEstimation) x.PoleVisible,
            .SetDefaultFeetMeters = True
            }

        PoleOD = New Units.Length(Me, "OD", "Outer Diameter of the pole/mast", "Enter the outer diameter of the cylindrical mast or pole.", PublicConst.Sign.NonNegative, NameOf(PoleOD)) With {
            .SetVisibility = Function(x As ClsNaturalFrequencyEstimation) x.PoleVisible
            }

        PoleThk = New Units.Length(Me, "Thk", "Thickness of the pole/mast", "Enter the thickness of the pole/mast.", PublicConst.Sign.NonNegative, NameOf(PoleThk)) With {
            .SetVisibility = Function(x As ClsNaturalFrequencyEstimation) x.PoleVisible
            }

        PoleModulus = New Units.Stress(Me, "E", "Modulus of Elasticity of the pole/mast", "Enter the modulus of elasticity of the pole/mast.", PublicConst.Sign.NonNegative, NameOf(PoleModulus)) With {
            .SetVisibility = Function(x As ClsNaturalFrequencyEstimation) x.PoleVisible,
            .SetDefaultKsiMPa = True
            }

        PoleDensity = New Units.Density(Me, "m", "Density of the pole/mast", "Enter the material density for the pole/mast.", PublicConst.Sign.NonNegative, NameOf(PoleDensity)) With {
            .SetVisibility = Function(x As ClsNaturalFrequencyEstimation) x.PoleVisible
            }

        TowerHt = New Units.Length(Me, "Ht", "Overall Tower Height", "Enter the overall height of the tower.", PublicConst.Sign.NonNegative, NameOf(TowerHt)) With {
            .SetVisibility = Function(x As ClsNaturalFrequencyEstimation) x.TowerVisible,
            .SetDefaultFeetMeters = True
            }

        TowerWidth = New Units.Length(Me, "Wid", "Average Width of Tower", "Enter the overall average width of the structure.  If it is a tapered pole, then average the top and bottom width.", PublicConst.Sign.NonNegative, NameOf(TowerWidth)) With {
            .SetVisibility = Function(x As ClsNaturalFrequencyEstimation) x.TowerVisible,
            .SetDefaultFeetMeters = True
            }

        TankHt = New Units.Length(Me, "Ht", "Overall Tank Height", "Enter the overall height of the tank.", PublicConst.Sign.NonNegative, NameOf(TankHt)) With {
            .SetVisibility = Function(x As ClsNaturalFrequencyEstimation) x.TankVisible,
            .SetDefaultFeetMeters = True
            }

        ' The setter runs Validate here, after every input object exists. Because the manual
        ' method is the default, no formula is applied until the user picks another method.
        NFMethod = "Manually Enter Natural Frequency"  'Force the default method to manually enter natural frequency.  We want to do the natural frequency estimation only if the user is switching over.
        DisableValidation = False
        MeanRoofHeight.Feet.Value = 10
        PoleHt.Feet.Value = 100

        PoleOD.Inches.Value = 36
        PoleThk.Inches.Value = 0.25
        PoleModulus.KSI.Value = 29300
        PoleDensity.LbPerCubicFt.Value = 489
        TowerHt.Feet.Value = 100
        TowerWidth.Feet.Value = 5
        TankHt.Feet.Value = 75
    End Sub

#Region "IUserInput"

    '========== Estimation Method =====================
    Dim _nfMethod As String

    Public Property NFMethod As String
        Get
            Return _nfMethod
        End Get
        Set(value As String)
            _nfMethod = value
            ' Validate runs on every change so that errors, visibility and the computed frequency
            ' follow the new method.
            Validate()
        End Set
    End Property

    ''' <summary>
    ''' These strings must exactly match the Case labels in NaturalFrequency, the visibility
    ''' properties and Validate. A method whose text matches no label falls to Case Else and returns
    ''' the stored manual value.
    ''' </summary>
    Public ReadOnly Property NFMethodList As IEnumerable(Of String) = {"Manually Enter Natural Frequency",
                 "Cantilevered Masts or Poles of Uniform Cross Section",
                 "Free-Standing Lattice Tower",
                 "Storage Tank",
                 "Moment-Resisting-Frame Steel Building",
                 "Moment-Resisting-Frame Concrete Building",
                 "Moment with other lateral-force-resisting system Steel & Concrete"
        }
    Public Property NFMethodUI As UIDropDown




    '========== Natural Frequency ======================
    Dim _NaturalFrequency As Double
    ''' <summary>
    ''' For every formula method the getter computes a fresh value from the current dimensions. It
    ''' returns the stored backing field only for the manual method or an unmatched one.
    ''' </summary>
    Public Property NaturalFrequency As Double
        Get
            Select Case NFMethod
                Case "Moment-Resisting-Frame Steel Building"
                    ' With the default h = 10 ft, 10^0.8 ≈ 6.31, so 22.2 / 6.31 ≈ 3.52 Hz.
                    Return 22.2 / MeanRoofHeight.Feet ^ 0.8
                Case "Moment-Resisting-Frame Concrete Building"
                    ' With h = 10 ft, 10^0.9 ≈ 7.94, so 43.5 / 7.94 ≈ 5.48 Hz.
                    Return 43.5 / MeanRoofHeight.Feet ^ 0.9
                Case "Moment with other lateral-force-resisting system Steel & Concrete"
                    ' With h = 10 ft this gives 7.5 Hz.
                    Return 75 / MeanRoofHeight.Feet
                Case "Cantilevered Masts or Poles of Uniform Cross Section"
                    ' Hollow circular section where the inner diameter is OD − 2·thk. The defaults
                    ' of 36 in and 35.5 in give I ≈ 4486 in^4.
                    Dim I As Double = Math.PI / 64 * (PoleOD.Inches ^ 4 - (PoleOD.Inches - 2 * PoleThk.Inches) ^ 4)  'in^4
                    ' The ring area in in² is divided by 144 to give ft², multiplied by the pcf
                    ' density to give lb/ft, then divided by 12 to give lb/in. The defaults give
                    ' 28.08 in², then 95.3 lb/ft, then 7.95 lb/in.
                    Dim WtPerFt As Double = Math.PI / 4 * (PoleOD.Inches ^ 2 - (PoleOD.Inches - 2 * PoleThk.Inches) ^ 2) / 144 * PoleDensity.LbPerCubicFt * (1 / 12)
                    ' Height is used in inches and squared. With the defaults (E = 29,300,000 psi,
                    ' Ht = 1200 in), the square root is about 2.53e6, and 0.56 / 1200² times that
                    ' is about 0.98 Hz.
                    Return 0.56 / PoleHt.Inches ^ 2 * (PoleModulus.PSI * 386.6 * I / WtPerFt) ^ 0.5
                Case "Free-Standing Lattice Tower"
                    ' Both lengths are converted from feet to meters with 0.3048 first. The
                    ' defaults of 5 ft and 100 ft become 1.524 m and 30.48 m, so 1500 · 1.524 /
                    ' 929 ≈ 2.46 Hz.
                    Return 1500 * (TowerWidth.Feet * 0.3048) / (TowerHt.Feet * 0.3048) ^ 2  'In meters, ASCE 7-22 Eqn 26.11-7.SI
                Case "Storage Tank"
                    ' With the default 75 ft height this gives 1.0 Hz.
                    Return 75 / TankHt.Feet.Value
                Case Else
                    ' The manual method and any unmatched method return the value last stored by
                    ' the setter.
                    Return _NaturalFrequency
            End Select
        End Get
        Set(value As Double)
            ' The value is stored even while a formula method is selected. It only shows through
            ' the getter once the method goes back to manual.
            _NaturalFrequency = value
            Validate()
        End Set
    End Property
    Public ReadOnly Property NaturalFrequencyDesc As String
        Get
            ' Only the three building formulas change their text with UnitsGlobal. Every other
            ' method returns one fixed string.
            Select Case NFMethod
                Case "Manually Enter Natural Frequency"
                    Return "Manually Enter Natural Frequency"
                Case "Moment-Resisting-Frame Steel Building"
                    If UnitsGlobal = "ENGLISH" Then
                        Return "22.2 / h^0.8   [ASCE 7-22 Eqn 26.11-2]"
                    Else
                        Return "8.58 / h^0.8   [ASCE 7-22 Eqn 26.11-2.SI]"
                    End If
                Case "Moment-Resisting-Frame Concrete Building"
                    If UnitsGlobal = "ENGLISH" Then
                        Return "43.5 / h^0.9   [ASCE 7-22 Eqn 26.11-3]"
                    Else
                        Return "14.93 / h^0.9   [ASCE 7-22 Eqn 26.11-3.SI]"
                    End If
                Case "Moment with other lateral-force-resisting system Steel & Concrete"
                    If UnitsGlobal = "ENGLISH" Then
                        Return "75 / h   [ASCE 7-22 Eqn 26.11-4]"
                    Else
                        Return "22.86 / h   [ASCE 7-22 Eqn 26.11-4.SI]"
                    End If
                Case "Concrete or Masonry Shear Wall Building"
                    If UnitsGlobal = "ENGLISH" Then
                        Return "385(Cw)^0.5 / h   [ASCE 7-22 Eqn 26.11-5]"
                    Else
                        Return "117.3(Cw)^0.5 / h   [ASCE 7-22 Eqn 26.11-5.SI]"
                    End If
                Case "Cantilevered Masts or Poles of Uniform Cross Section"
                    Return "0.56/Ht^2 * (E * I / m)^0.5  [Ht inches, E ksi, I in^4, m pcf]"  'Eqn 26.11-9
                Case "Free-Standing Lattice Tower"
                    Return "1500 * Wid / Ht^2    [Wid meters, Ht meters]"  '26.11-7.SI
                Case "Storage Tank"
                    Return "75 / Ht  [Ht feet]"
                Case Else
                    Return "Natural Frequency"
            End Select
        End Get
    End Property
    Public ReadOnly Property NaturalFrequencyEnable As Boolean
        Get
            ' This is the same test as the SetEnable lambda on NaturalFrequencyUI.
            Return NFMethod.In({"Manually Enter Natural Frequency"})
        End Get
    End Property
    Public Property NaturalFrequencyUI As UIEntry


    '============== Mean Roof Height  =========================
    Public ReadOnly Property MeanRoofHeightVisible As Boolean
        Get
            Select Case NFMethod
                ' All three building formulas share the mean roof height input.
                Case "Moment-Resisting-Frame Steel Building", "Moment-Resisting-Frame Concrete Building", "Moment with other lateral-force-resisting system Steel & Concrete"
                    Return True
                Case Else
                    Return False
            End Select
        End Get
    End Property
    Public Property MeanRoofHeight As Units.Length
    '============== Pole Dimensions ================
    Public ReadOnly Property PoleVisible As Boolean
        Get
            Select Case NFMethod
                Case "Cantilevered Masts or Poles of Uniform Cross Section"
                    Return True
                Case Else
                    Return False
            End Select
        End Get
    End Property
    Public Property PoleHt As Units.Length
    Public Property PoleOD As Units.Length
    Public Property PoleThk As Units.Length
    Public Property PoleModulus As Units.Stress
    Public Property PoleDensity As Units.Density

    '=============== Tower Dimensions ==============
    Public ReadOnly Property TowerVisible As Boolean
        Get
            Select Case NFMethod
                Case "Free-Standing Lattice Tower"
                    Return True
                Case Else
                    Return False
            End Select
        End Get
    End Property
    Public Property TowerHt As Units.Length
    Public Property TowerWidth As Units.Length

    '=============== Tank Dimensions ==============
    Public ReadOnly Property TankVisible As Boolean
        Get
            Select Case NFMethod
                Case "Storage Tank"
                    Return True
                Case Else
                    Return False
            End Select
        End Get
    End Property
    Public Property TankHt As Units.Length
    '=====================================================================================================
    Public ReadOnly Property UserInput As IEnumerable(Of IEntry) Implements IUserInput.UserInput
        Get
            ' This order is the order handed to the UI and to the help builder, with the method
            ' choice first and the result last.
            Return {NFMethodUI, MeanRoofHeight,
            PoleHt, PoleOD, PoleThk, PoleModulus, PoleDensity,
            TowerHt, TowerWidth, TankHt, NaturalFrequencyUI}
        End Get
    End Property
    Public ReadOnly Property Help(Optional TOCLevel As Integer = 0, Optional HeaderTextHorizontalAlignment As System.Windows.HorizontalAlignment = System.Windows.HorizontalAlignment.Center) As ClsOutput_Collection Implements IUserInput.Help
        Get
            ' The help is built from the same list as UserInput, so it always covers the same
            ' entries.
            Return HelpBuilders.HelpBuilder.Standard(UserInput, "Natural Frequency Estimation", "Natural Frequency Estimation", "", "", Nothing, TOCLevel, HeaderTextHorizontalAlignment)
        End Get
    End Property

    Public Overrides Sub Validate() Implements IUserInput.Validate
        ' Errors are cleared before any early exit, so no stale errors remain when checks are
        ' skipped.
        MyBase.ClearErrorsAll()
        If DisableValidation Then Exit Sub
        ' Checks run only when the ASCE dynamic type is "Flexible". If ASCE or Settings is
        ' Nothing, the null-conditional yields Nothing, which VB compares as an empty string, so
        ' validation exits.
        If MainMenuGlobal.ASCE?.Settings?.DynType <> "Flexible" Then Exit Sub
        ' The flag stays set for the rest of the method, so any Validate call reached from the
        ' checks or notifications below exits at the guard instead of recursing.
        DisableValidation = True
        Header = "Natural Frequency Estimation"
        Select Case NFMethod
            Case "Manually Enter Natural Frequency"
                ' A manually entered frequency must be greater than zero.
                MyBase.ValueMeets("NaturalFrequency", NaturalFrequency, ">", 0, PublicUnits.Unit.Dynamic.Hz, Header, "", True, False, 0.01)
        End Select

        Select Case NFMethod
            Case "Moment-Resisting-Frame Steel Building", "Moment-Resisting-Frame Concrete Building", "Moment with other lateral-force-resisting system Steel & Concrete"
                ' The building formulas divide by a power of h, so the roof height must be
                ' positive.
                MeanRoofHeight.Feet.ValueMeets(">", 0, "", True, False, 0.01)
        End Select

        Select Case NFMethod
            Case "Cantilevered Masts or Poles of Uniform Cross Section"
                PoleHt.Feet.ValueMeets(">", 0, "", True, False, 0.01)
                PoleOD.Inches.ValueMeets(">", 0, "", True, False, 0.01)
                PoleThk.Inches.ValueMeets(">", 0, "", True, False, 0.01)
                ' The modulus is checked in ksi against outer bounds of 0 to 9E+99 and a typical
                ' band of 20000 to 35000.
                PoleModulus.KSI.AcceptableRange(0, 9E+99, 20000, 35000, ">", "<=", ">=", "<=", True)
                ' The density is checked in pcf against outer bounds of 0 to 1000 and a typical
                ' band of 450 to 550.
                PoleDensity.LbPerCubicFt.AcceptableRange(0, 1000, 450, 550, ">", "<=", ">=", "<=", True)
            Case "Storage Tank"
                TankHt.Feet.ValueMeets(">", 0, "", True, False, 0.01)
            Case "Free-Standing Lattice Tower"
                TowerHt.Feet.ValueMeets(">", 0, "", True, False, 0.01)
                TowerWidth.Feet.ValueMeets(">", 0, "", True, False, 0.01)
        End Select

        ' Notifications are raised after the checks so the UI re-reads the computed frequency, its
        ' description, and the visibility and enable state of every entry.
        NaturalFrequencyUI.RaisePropertyChanged()
        RaisePropertyChanged("NaturalFrequencyDesc")
        RaisePropertyChanged("NaturalFrequency")
        IEntryHelper.RaisePropertyChangedAll(Me)
        ' Validation is switched back on only after all notifications have been raised.
        DisableValidation = False
    End Sub

    Public Overrides Sub FileIO(Variable As String)
        ' The suffix nests every key under this object, so a prefix of X gives keys such as
        ' "X.NFEstimation.PoleHt".
        Variable &= ".NFEstimation"
        ValretroFileIO.LineIO($"{Variable}.NFMethod", NFMethod, "Manually Enter Natural Frequency")
        ' The backing field is used rather than the property, so only the manually entered value
        ' is stored, never a computed one.
        ValretroFileIO.LineIO($"{Variable}.NaturalFrequency", _NaturalFrequency, 0)
        ' Each length, stress and density goes through a fixed unit accessor (feet, inches, ksi,
        ' pcf), so stored numbers do not depend on the display units. The last argument is the
        ' default passed along with each key.
        PoleHt.Feet.LineIO($"{Variable}.PoleHt", 10)
        PoleOD.Inches.LineIO($"{Variable}.PoleOD", 1)
        PoleModulus.KSI.LineIO($"{Variable}.PoleModulus", 29300)
        PoleDensity.LbPerCubicFt.LineIO($"{Variable}.PoleDensity", 489)
        PoleThk.Inches.LineIO($"{Variable}.PoleThk", 0.25)
        TowerHt.Feet.LineIO($"{Variable}.TowerHt", 100)
        TowerWidth.Feet.LineIO($"{Variable}.TowerWidth", 10)
        TankHt.Feet.LineIO($"{Variable}.TankHt", 50)
    End Sub

#End Region

End Class
