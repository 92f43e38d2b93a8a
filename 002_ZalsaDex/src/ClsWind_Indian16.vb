' Computes design wind speed under IS 875 (Part 3): 2016, and holds manually entered pressure rows
' for codes the program does not cover. The Indian16 class gets its inputs (Vb, K1, Terrain, K3,
' K4, modes, LOC, table option) from its constructor defaults or from FileIO. Validate checks
' them, and Vz multiplies them with a K2 value taken from a terrain table at the requested height.
' ClsWind_Manual stores one elevation and pressure pair, and the help text says each pressure acts
' down to the next row. The first manual row is pinned to the global stack height.
Imports System.ComponentModel

''' <summary>
''' Shares its input plumbing with ClsWind_Indian through overrides: titles, K3 and K4 entries,
''' validation, conversion basis, file keys, the K2 lookup and the Vz product.
''' </summary>
<Serializable> Public Class ClsWind_Indian16 : Inherits ClsWind_Indian
    Public Overrides Property Title As String = "Standard: IS 875: Part 3 2016"
    ''' <summary>
    ''' Title is declared before this initializer, so it is already set when TitleUI copies it as
    ''' both value and description.
    ''' </summary>
    Public Overrides Property TitleUI As New UIEntry(Me, NameOf(Title), PublicConst.UITypes.Title, PublicUnits.Unit.String, Title, "Indian IS 875 (Part 3): 2016 'Code of Practice for Design Loads for Buildings and Structures'", "TitleUI") With {.Description = Title}
    '
    '////////////////////////////////////////////////////////////////////////////////////////////////
    '+ DEFAULT/USER INPUT DATA
    '////////////////////////////////////////////////////////////////////////////////////////////////
    '
    Dim TT_K3 As String = MultiLine({"Factor to account for local topographic features such as hills, valleys, cliffs, escarpments,",
        "or ridges which can significantly affect wind speed in their vicinity.  The effect of the ",
        "topography is to accelerate wind near the summits of hills or crests or cliffs, escarpments",
        "or ridges and decelerate  the wind in valleys or near the foot of cliffs, steep escarpments",
        "or ridges.",
        "The effect of topography shall be significant at a site when the upwind slope is more than",
        "about 3 Deg, and below that, the value of k3 may be taken to be equal to 1.0.  The value",
        "of k3 is confined in the range of 1.0 to 1.36 for slopes more than 3 deg.  A method of",
        "evaluating the value of k3 for values more than 1.0 is given in Annex C.  It may be noted",
        "that the value of k3 varies with height above ground level, at a maximum near the ground,",
        "and reducing to 1.0 at higher levels."})
    Public Overrides Property K3 As New Units.Dimensionless(Me, Html.Subscript("K", "3"), $"Topography Factor [IS 875(3) {Ref.Sec}6.3.3]", TT_K3, PublicConst.Sign.Signed, "K3")
    Dim TT_K4 As String = MultiLine({"Importance factor for Cyclonic Region (K4):",
        "The east coast of India is relatively more vulnerable for occurrences of severe cyclones.",
        "On the west coast, Gujarat is vulnerable for severe cyclones.  Studies of wind speed and ",
        "damage to buildings and structures point to the fact that the speeds given in the basic",
        "wind speed map are often exceeded during the cyclones.  The effect of Cyclonic storms is ",
        "largely felt in a belt of approximately 60 km width at the coast.  In order to ensure",
        "better safety of structures in this region (60 km wide on the east coast as well as on the",
        "Gujarat Coast), the following values of k4 (as recommended in IS 15498) are stipulated as",
        "applicable according to the importance of the structure:",
        "",
        "Description" & vbTab & vbTab & vbTab & vbTab & vbTab & "  K4   ",
        "---------------------------------------------" & vbTab & vbTab & "------",
        "Structures important for Post Cyclone Shelters " & vbTab & "1.30 ",
        "  (Hospitals, schools, Communication Towers, etc..)",
        "Industrial Structures" & vbTab & vbTab & vbTab & vbTab & "1.15",
        "All other structures" & vbTab & vbTab & vbTab & vbTab & "1.00"})
    Public Overrides Property K4 As New Units.Dimensionless(Me, Html.Subscript("K", "4"), $"Cyclonic Region Importance Factor [IS 875(3) {Ref.Sec}6.3.4]", TT_K4, PublicConst.Sign.UnSigned, "K4")
    '
    Public Overrides ReadOnly Property UIEntries As IEnumerable(Of IEntry)
        Get
            ' K2 is not listed because it is computed from Terrain and height rather than entered.
            Return New IEntry() {TitleUI, Vb, K1, TerrainUI, K3, K4, ModesUI, LOCUI, UseTable25}
        End Get
    End Property
    '
    Public Overrides Sub Validate()
        ' Returns at once while DisableValidation is set, and sets the flag before any checks run.
        If DisableValidation Then Exit Sub
        DisableValidation = True
        '
        ClearErrorsAll()
        ' Lift analysis skips every wind check below, after the old errors have been cleared.
        If IsLiftAnalysis Then Exit Sub
        '
        MyBase.Validate()
        '
        K4.Places3.ValueMeets(">=", 1.0, "", True, True, 0.01)
        K4.Places3.ValueMeets("<=", 1.3, "", False, True, 0.01)
        '
        Dim MinModes As Integer = If(StackSys.StackHt * 0.3048 >= 80.0, 3, 1)
        ValueMeets("Modes", Modes, ">=", MinModes, PublicUnits.Unit.None.Places0, Header, "", True, True, 0.01)
    End Sub
    '
    '////////////////////////////////////////////////////////////////////////////////////////////////
    '+ CONSTRUCTOR
    '////////////////////////////////////////////////////////////////////////////////////////////////
    '
    Public ReadOnly Overrides Property Basis As ClsWindConversion
        Get
            ' Built anew on each read, so it always reflects the current Vb expressed in mph.
            Return New ClsWindConversion("IS 875 Part 3", Vb.mph, 3, 50, True)
        End Get
    End Property
    ''' <summary>
    ''' The defaults set here match the fallback values passed to LineIO in FileIO, so a new object
    ''' and one loaded without these keys start alike.
    ''' </summary>
    Public Sub New()
        MyBase.New()
        '
        '///////////////////////////////////////////////////////////////////////////
        '+ INITIALIZE USER INPUT DATA
        '///////////////////////////////////////////////////////////////////////////
        '
        Vb.mps.Value = 30.0
        K1.Places3.Value = 1.0
        K3.Places3.Value = 1.0
        K4.Places3.Value = 1.0
        ' Terrain is stored as text, but K2 converts it with CInt to pick a K2Data category from 1
        ' to 4.
        Terrain = "1"
        Modes = 1
        LOC = "A"
        UseTable25.Value = False
        Code_Wind = "Code_Wind_Indian16"
        '
        '///////////////////////////////////////////////////////////////////////////
        '+ INITIALIZE DEFAULT DATA
        '///////////////////////////////////////////////////////////////////////////
        '
        Header = "Wind Indian 2016"
        '
        '///////////////////////////////////////////////////////////////////////////
        '+ MEMBER/JOINT LOADS
        '///////////////////////////////////////////////////////////////////////////
        '
        WindLoadsStatic = New ClsMembJointLoad_Collection
    End Sub
    ''' <summary>
    ''' Shadows rather than overrides, so this copy is made only when called through a
    ''' ClsWind_Indian16 reference. CloneBase then copies the state held by the base class.
    ''' </summary>
    Public Shadows Function Clone() As ClsWind_Indian16
        Dim temp As New ClsWind_Indian16
        temp.Title = Title
        temp.Vb.Value = Vb.Value
        temp.K1.Value = K1.Value
        temp.K3.Value = K3.Value
        temp.K4.Value = K4.Value
        temp.Terrain = Terrain
        temp.Modes = Modes
        temp.LOC = LOC
        temp.UseTable25.Value = UseTable25.Value
        ' Vortex is copied even though this class does not read or write it in FileIO.
        temp.Vortex = Vortex
        '
        CloneBase(temp)
        Return temp
    End Function
    '
    Public Overrides Sub FileIO(prefix As String)
        ' Every key gets the INDIAN16. prefix, so these values stay apart from other wind codes
        ' saved under the same prefix.
        prefix &= "INDIAN16."
        ' Vb is read and written in metres per second, the same unit Vz uses.
        Vb.mps.LineIO(prefix & "V", 30.0)
        K1.Places3.LineIO(prefix & "K1", 1.0)
        K3.Places3.LineIO(prefix & "K3", 1.0)
        K4.Places3.LineIO(prefix & "K4", 1.0)
        ValretroFileIO.LineIO(prefix & "TERRAIN", Terrain, "1")
        ValretroFileIO.LineIO(prefix & "LOC", LOC, "A")
        ValretroFileIO.LineIO(prefix & "MODES", Modes, 1)
        UseTable25.All.LineIO(prefix & "USETABLE25", False)
    End Sub
    '
    '////////////////////////////////////////////////////////////////////////////////////////////////
    '+ COMPUTED SECTION
    '////////////////////////////////////////////////////////////////////////////////////////////////
    '
    '////////////////////////////////////////////////////////////////////////////////////////////////
    '+ K2 DATA
    '////////////////////////////////////////////////////////////////////////////////////////////////
    '
    Private Shared ReadOnly Property K2Data As Dictionary(Of Integer, List(Of (Elev As Double, Val As Double))) = New Dictionary(Of Integer, List(Of (Elev As Double, Val As Double))) From {
        {1, New List(Of (Elev As Double, Val As Double)) From {(10.0, 1.05), (15.0, 1.09), (20.0, 1.12), (30.0, 1.15), (50.0, 1.2), (100.0, 1.26), (150.0, 1.3), (200.0, 1.32), (250.0, 1.34), (300.0, 1.35), (350.0, 1.35), (400.0, 1.35), (450.0, 1.35), (500.0, 1.35)}},
        {2, New List(Of (Elev As Double, Val As Double)) From {(10.0, 1.0), (15.0, 1.05), (20.0, 1.07), (30.0, 1.12), (50.0, 1.17), (100.0, 1.24), (150.0, 1.28), (200.0, 1.3), (250.0, 1.32), (300.0, 1.34), (350.0, 1.35), (400.0, 1.35), (450.0, 1.35), (500.0, 1.35)}},
        {3, New List(Of (Elev As Double, Val As Double)) From {(10.0, 0.91), (15.0, 0.97), (20.0, 1.01), (30.0, 1.06), (50.0, 1.12), (100.0, 1.2), (150.0, 1.24), (200.0, 1.27), (250.0, 1.29), (300.0, 1.31), (350.0, 1.32), (400.0, 1.34), (450.0, 1.35), (500.0, 1.35)}},
        {4, New List(Of (Elev As Double, Val As Double)) From {(10.0, 0.8), (15.0, 0.8), (20.0, 0.8), (30.0, 0.97), (50.0, 1.1), (100.0, 1.2), (150.0, 1.24), (200.0, 1.27), (250.0, 1.28), (300.0, 1.3), (350.0, 1.31), (400.0, 1.32), (450.0, 1.33), (500.0, 1.34)}}
                                               }

    ''' <summary>
    ''' Returns K2 for one terrain category and height by clamping at the ends of the table and
    ''' interpolating linearly between the rows that bracket the height.
    ''' </summary>
    Protected Overrides Function K2(Optional Elev As Double = 0.0, Optional OverrideTerrain As Integer = -1, Optional OverridesStrucClass As String = Nothing) As Parameter
        ' A non-negative override applies to this call only; the stored Terrain is left as it is.
        Dim TerrainPtr As Integer = If(OverrideTerrain > -1, OverrideTerrain, CInt(Terrain))
        ' The dictionary indexer throws KeyNotFoundException for any category other than 1 to 4.
        Dim L As List(Of (Elev As Double, Val As Double)) = K2Data(TerrainPtr)
        Dim FirstBound = L.First : Dim LastBound = L.Last
        Dim Val As Double
        ' Heights below the first row (10) take that row's value. For terrain 4, anything under 10
        ' gives 0.8.
        If Elev < FirstBound.Elev Then
            Val = FirstBound.Val
        ElseIf Elev > LastBound.Elev Then
            ' Heights above the last row (500) take the last row's value.
            Val = LastBound.Val
        Else
            Dim LoEl As (Elev As Double, Val As Double) = Nothing : Dim HiEl As (Elev As Double, Val As Double) = Nothing
            For i As Integer = 0 To L.Count - 2
                ' Finds the row pair with Lo.Elev <= Elev < Hi.Elev.
                If L(i).Elev <= Elev AndAlso L(i + 1).Elev > Elev Then
                    LoEl = L(i) : HiEl = L(i + 1) : Exit For
                End If
            Next
            ' Example for terrain 2 at Elev 40: the bracket is (30, 1.12) to (50, 1.17), giving
            ' 1.12 + (10/20)·0.05 = 1.145.
            Val = Interpolate_LinLin(LoEl.Elev, Elev, HiEl.Elev, LoEl.Val, HiEl.Val, True)
        End If
        '
        Return New Parameter(Html.Subscript("K", "2"), $"Terrain Roughness/Height Factor [IS 875(3) {Ref.Tbl} 2]", Val, PublicUnits.Unit.None.Places3, "ENGLISH")
    End Function
    '
    '////////////////////////////////////////////////////////////////////////////////////////////////
    '+ WIND LOAD SUMMARY
    '////////////////////////////////////////////////////////////////////////////////////////////////
    '
    Public Overrides Function Vz(Optional z As Double = 0) As Units.Velocity
        ' Vb in m/s times K1·K2(z)·K3·K4 gives Vz in m/s. K2(z) is evaluated once for the label
        ' text and once for the value. Example: 30 m/s with K1 = K3 = K4 = 1 on terrain 1 at z =
        ' 10 gives 30·1.05 = 31.5 m/s.
        Dim v = New Units.Velocity(Me, Html.Subscript("V", "z"), $"{Vb}•{K1}•{K2(z)}•{K3}•{K4} [IS 875(3) {Ref.Sec}6.3]", Nothing, PublicConst.Sign.Signed, "Vz") With {.SetDefaultValue = Units.Velocity.From.MeterPerSec(Vb.mps * K1.Places3 * K2(z) * K3.Places3 * K4.Places3)}
        '
        Return v
    End Function
End Class

''' <summary>
''' One row of a manual wind table: an elevation and the pressure that acts from it down to the next
''' row.
''' </summary>
<Serializable> Public Class ClsWind_Manual : Inherits WPFNotificationsBase : Implements IUserInput, IElevation, ValretroFileIO.IFileIO
    Private _Elevation As Double
    Public Property Elevation As Double Implements IElevation.Elevation
        Get
            ' The first row always reports the global stack height and overwrites the stored value
            ' each time it is read, so it cannot be moved. ElevUi is also disabled for that row.
            If IsFirstItem Then _Elevation = ElevationHelper.StackHtGlobal
            Return _Elevation
        End Get
        Set(Value As Double)
            _Elevation = Value
            ' Each assignment validates at once, including the one made in the constructor and the
            ' one made in Clone.
            Validate()
        End Set
    End Property
    Public Property ElevUi As UIEntry
    Public Property Pressure As Double
    Public Property PressureUi As UIEntry
    '
    Public Shadows Function Clone() As ClsWind_Manual
        Dim temp As New ClsWind_Manual
        ' Reads through the getter, so a clone of the first row receives the stack height rather
        ' than the stored field.
        temp.Elevation = Elevation
        temp.Pressure = Pressure
        Return temp
    End Function
    '
    Public Overrides Sub Validate()
        ClearErrorsAll()
        If IsLiftAnalysis Then Exit Sub
        Header = "Wind Manual"
        ' Checks the elevation under the "Wind Manual" header, then hands off to ValidateParent.
        ValidateElevation("Elevation", Elevation, Header)
        ValidateParent()
    End Sub
    Public ReadOnly Property Help(Optional TOCLevel As Integer = 0, Optional HeaderTextHorizontalAlignment As System.Windows.HorizontalAlignment = System.Windows.HorizontalAlignment.Center) As ClsOutput_Collection Implements IUserInput.Help
        Get
            Return HelpBuilders.HelpBuilder.Standard(UserInput,
                                                     "Wind Code: Manual Pressures ",
                                                     "Manually Entered Wind Pressures", "", $"When a wind code Is being utilized that Is Not contained within ValretroStack, then this manual method can be used To calculate the wind pressures by some other means (Spreadsheet, manual calculation, etc..) And manually entered into this window.", Nothing, TOCLevel, HeaderTextHorizontalAlignment)
        End Get
    End Property
    Public ReadOnly Property UserInput As IEnumerable(Of IEntry) Implements IUserInput.UserInput
        Get
            ' The order here is the order in which the two entries are offered: elevation first,
            ' then pressure.
            Return New IEntry() {ElevUi, PressureUi}
        End Get
    End Property
    Public Sub New()
        ElevUi = New UIEntry(Me, NameOf(Elevation), PublicConst.UITypes.DoubleU, PublicUnits.Unit.Elevation.Flex3, "Elevation", "Enter the Elevation corresponding to the pressure that is being entered.  The elevation shouldn't be above the top of the stack, nor below the bottom of the stack.", "ElevUi") With {.SetEnable = Function(x As ClsWind_Manual) (Not x.IsFirstItem)}
        PressureUi = New UIEntry(Me, NameOf(Pressure), PublicConst.UITypes.DoubleU, PublicUnits.Unit.WindPress.Psf_KPa, "Wind Pressure", "Enter the wind pressure corresponding to the elevation entered.  The pressure will be assumed to act at the elevation corresponding to this row down to the elevation on the next row down.  If there is no other pressure below this row, then the pressure will be acting down to the bottom of the stack.", "PressureUi")
        ' The UI entries are created before this assignment, because the setter runs Validate
        ' straight away.
        Elevation = GetElevation
        Pressure = 40.0
    End Sub
    '
    Public Overrides Sub FileIO(prefix As String) Implements ValretroFileIO.IFileIO.FileIO
        ' The keys are only ELEV and PRESSURE after the caller's prefix, so the caller must give
        ' each row its own prefix.
        ValretroFileIO.LineIO(prefix & "ELEV", Elevation, 0.0)
        ValretroFileIO.LineIO(prefix & "PRESSURE", Pressure, 0.0)
    End Sub
End Class
