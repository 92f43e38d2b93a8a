''' <summary>
''' Wind pressure along the height of a structure: the speed Vz and the pressure Pz at elevation z.
''' </summary>
Public Interface IWind
    Inherits IStackWindStandard
    Function Prefix() As String
    Function Vz(Optional z As Double = 0) As Units.Velocity
    Function Pz(Optional z As Double = 0) As Units.WindPress
End Interface

''' <summary>
''' A wind standard that also gives the along-wind load at the critical vortex speed Vcr, for lined
''' or unlined stacks.
''' </summary>
Public Interface IWindVortex
    Inherits IWind
    Property Vortex As Boolean
    Property Lined As Boolean
    Property Vcr As Units.Velocity
    Function E1(Optional OverrideE0 As Double = -1, Optional OverrideLined As Object = Nothing) As Parameter
End Interface

''' <summary>
''' Stack wind standard with a modal (dynamic) part: number of modes, height factor K2 and static
''' force Pst.
''' </summary>
Public Interface IStackWind
    Inherits IWindVortex
    Property Modes As Integer
    Property ModesUI As UIEntry
    Function K2(Optional Elev As Double = 0, Optional OverrideTerrain As Integer = -1, Optional OverridesStrucClass As String = Nothing) As Parameter
    Function Pst(Optional z As Double = 0) As Parameter
End Interface

''' <summary>
''' Inputs of the Indian stack wind standards (IS 875 Part 3 with IS 6533).
''' </summary>
Public Interface IStackWindIndian
    Inherits IStackWind
    Property Vb As Units.Velocity
    Property K1 As Units.Dimensionless
    Property K3 As Units.Dimensionless
    Property Terrain As String
    Property TerrainUI As UIDropDown
    Property LOC As String
    Property LOCUI As UIDropDown
    Property UseTable25 As Units.Boolean
End Interface

''' <summary>
''' The ASCE 7 wind values the ASME STS-1 vortex check reads from the wind standard.
''' </summary>
Public Interface IStackWindASCE
    Function Vparam() As Parameter
    Function ImportanceFactor() As Parameter
    Function Amean() As Parameter
    Function Bmean() As Parameter
    Function Clone() As ClsWind_ASCE705
End Interface
