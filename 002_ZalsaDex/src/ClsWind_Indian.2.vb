Partial Public Class ClsWind_Indian

    ''' <summary>
    ''' IS 6533 Table 5: coefficient of dynamic influence ξ1 against ξ0, for lined and unlined stacks.
    ''' </summary>
    Private Shared E1Data As List(Of E1Structure)

    ''' <summary>
    ''' IS 6533 coefficient ν by stack height H (m): V1, V2, V3 at ξ0 = 0.05, 0.1, 0.2.
    ''' </summary>
    Private Shared CoefficientVData As List(Of CoefficientV)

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
