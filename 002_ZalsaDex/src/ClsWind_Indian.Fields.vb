Partial Public Class ClsWind_Indian

    ''' <summary>
    ''' IS 6533 Table 5: coefficient of dynamic influence ξ1 against ξ0, for lined and unlined stacks.
    ''' </summary>
    Private Shared E1Data As List(Of E1Structure)

    ''' <summary>
    ''' IS 6533 coefficient ν by stack height H (m): V1, V2, V3 at ξ0 = 0.05, 0.1, 0.2.
    ''' </summary>
    Private Shared CoefficientVData As List(Of CoefficientV)

    Private TT_K1 As String
    Private TT_Text As String
    Private TT_Modes As String
    Private TT_Mk As String
    Private tt_25 As String

    ''' <summary>
    ''' True until the designer has been asked once whether to raise the number of modes for a stack
    ''' of 80 m or more.
    ''' </summary>
    Private DisplayIncreaseModes As Boolean

    ''' <summary>
    ''' IS 875(3) Table 2 K2 factors: terrain category 1-4, structure class A/B/C, elevation band 1-14.
    ''' </summary>
    Private K2Data As Dictionary(Of Integer, Dictionary(Of String, Dictionary(Of Integer, Double)))

    ''' <summary>
    ''' Symbols of the IS 6533 static and dynamic force tables.
    ''' </summary>
    Private A As Parameter
    Private H As Parameter
    Private mz As Parameter
    Private phi As Parameter
    Private den As Parameter
    Private num As Parameter
    Private n As Parameter
    Private Pdyn As Parameter

    Private _PressuresStatic As GenericCollection(Of PressureStatic)
    Private PressuresDynamicAllModes As List(Of GenericCollection(Of PressureDynamic))

    ''' <summary>
    ''' First mode index taken into the dynamic along-wind loads.
    ''' </summary>
    Private MinMode As Integer

    Private Structure E1Structure
        Public E0 As Double
        Public Lined As Double
        Public UnLined As Double
    End Structure

    Private Structure CoefficientV
        Public H As Double
        Public V1 As Double
        Public V2 As Double
        Public V3 As Double
    End Structure

End Class
