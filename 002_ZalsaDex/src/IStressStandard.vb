Imports ZalsaDex.Reports
''' <summary>
''' IStressStandard adds two members to the base contract: FileIO, which takes a string prefix, and
''' generation of standard load combinations.
''' </summary>
Public Interface IStressStandard
    Inherits IStressStandardBase
    Sub FileIO(prefix As String)
    ''' <summary>
    ''' Combos is passed ByRef, so an implementation may swap the caller's collection object as well
    ''' as change its contents.
    ''' </summary>
    Sub StdLoadCombinations(ByRef Combos As ClsLoadCombo_Collection, IsGuyed As Boolean, IsHot As Boolean)

End Interface

''' <summary>
''' IStressStandardBase holds read-only descriptions and input echo, flange bolt-spacing settings,
''' the stress checks and helpers for allowable values.
''' </summary>
Public Interface IStressStandardBase
    Inherits IUserInput
    Property CodeDesc As String
    Property Code_Stress As String
    ''' <summary>
    ''' IsDetailedOutput is read-only and DisableFlangeMaxBoltSpacing is settable; both use
    ''' Units.Boolean, not the language Boolean.
    ''' </summary>
    ReadOnly Property IsDetailedOutput As Units.Boolean
    Property DisableFlangeMaxBoltSpacing As Units.Boolean
    ReadOnly Property DescriptionShort As String
    ReadOnly Property DescriptionLong As String
    ReadOnly Property DescriptionBasis As String
    ReadOnly Property InputEcho() As ClsOutput_Collection
    ''' <summary>
    ''' Both the multiple and the spacing are settable, and nothing here keeps them consistent.
    ''' </summary>
    Property FlangeMaxBoltSpacingMultiple As Double
    Property FlangeMaxBoltSpacing As Double

    ''' <summary>
    ''' Each report check takes a single TOCLevel integer as its only argument.
    ''' </summary>
    Function MinimumThicknessAndStiffeners(TOCLevel As Integer) As OutputResult
    Function StiffeningRingStatic(TOCLevel As Integer) As OutputResult
    ''' <summary>
    ''' Three checks return OutputResult, but AllowableStresses returns a plain output collection.
    ''' </summary>
    Function AllowableStresses(TOCLevel As Integer) As ClsOutput_Collection
    Function ActualStresses(TOCLevel As Integer) As OutputResult

    ''' <summary>
    ''' OverrideStressFac defaults to 0 when the caller leaves it out.
    ''' </summary>
    Function StressFactor(Optional OverrideStressFac As Double = 0) As Units.Dimensionless
    ''' <summary>
    ''' The allowable helpers take a strength in psi as Double, an ASD flag and a Double stress
    ''' factor, and return a Units.Stress; the optional string defaults to a short symbol.
    ''' </summary>
    Function PlateWeakBendingAllow(PlateYieldStressPsi As Double, ASD As Boolean, StressFac As Double, Optional Parameter As String = "Fbwp") As Units.Stress
    Function PlateStrongBendingAllow(PlateYieldStressPsi As Double, ASD As Boolean, StressFac As Double, Optional Parameter As String = "Fbsp") As Units.Stress
    ''' <summary>
    ''' This helper also needs the actual shear stress in psi, and has a second optional string that
    ''' defaults to frv.
    ''' </summary>
    Function BoltCombinedTensionShearAllow(BoltUltimateTensilePsi As Double, ActualShearStressPSI As Double, ASD As Boolean, StressFac As Double, Optional Parameter As String = "Fntp", Optional ParameterShear As String = "frv") As Units.Stress
    Function BoltShearAllow(BoltUltimateTensilePsi As Double, ASD As Boolean, StressFac As Double, Optional Parameter As String = "Fv") As Units.Stress
    Function FilletWeldAllow(WeldUltimateStressPsi As Double, ASD As Boolean, StressFac As Double, Optional Parameter As String = "Sw", Optional ParameterUltStress As String = "Fuw") As Units.Stress
    ''' <summary>
    ''' _WorstRisStresses is ByRef, so the implementation may replace the caller's collection; the
    ''' other arguments pass by value.
    ''' </summary>
    Sub UpdateSupportingInfo(_RiserName As String, _FEA As ClsRisFEA, _IsLiftAnal As Boolean,
                             _PrimaryLoads As ClsLoadPrimary_Collection,
                             _ComboLoads As ClsLoadCombo_Collection,
                             _WindPress As List(Of Double),
                             _TreatConesAsStiffeners As Boolean,
                             ByRef _WorstRisStresses As ClsWorstRisStress_Collection)
End Interface
