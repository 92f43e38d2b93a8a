Imports MathNet.Numerics.LinearAlgebra

Public Module Evd

    ''' <summary>
    ''' Keeps only real modes with a positive frequency whose vector is led by its first and third
    ''' components over the second, and returns one row per kept mode holding its frequency and
    ''' eigenvector.
    ''' </summary>
    Public Function BuildEvdDataTable(ByVal eigen As Factorization.Evd(Of Double)) As DataTable
        Dim num_Of_Roots As Integer = eigen.EigenValues.Count
        Dim Datatable_Eigen As New DataTable()
        Datatable_Eigen.Columns.Add("Frequency", GetType(Double))
        Datatable_Eigen.Columns.Add("Vector", GetType([Double].DenseVector))
        For i As Integer = 0 To num_Of_Roots - 1
            Dim eigenValue As System.Numerics.Complex = eigen.EigenValues(i)
            ' Frequency is sqrt(1/λ)/(2π), so λ = 0.0001 gives 100/(2π) ≈ 15.9; a negative λ gives
            ' NaN and is rejected below.
            Dim frequency As Double = (0.5 / Math.PI) * Math.Pow(1.0 / eigenValue.Real, 0.5)
            Dim eigenVector As Vector(Of Double) = eigen.EigenVectors.Column(i)

            ' make sure the mode is real only, and not complex
            Dim imaginary As Double = eigenValue.Imaginary
            Dim component0 As Double = Math.Abs(eigenVector(0))
            Dim component1 As Double = Math.Abs(eigenVector(1))
            Dim component2 As Double = Math.Abs(eigenVector(2))
            ' The vector must have at least three entries. For example, components 3, 1 and 4 give
            ' alpha = sqrt(9+16)/1 = 5, so the mode is kept; 0/0 gives NaN, which is dropped.
            Dim alpha As Double = Math.Pow(Math.Pow(component0, 2) + Math.Pow(component2, 2), 0.5) / component1
            If imaginary <> 0 Then Continue For     ' skip complex results
            If Double.IsNaN(frequency) = True OrElse frequency <= 0 Then Continue For
            If Double.IsNaN(alpha) = True OrElse alpha < 1 Then Continue For
            If component0 < 0.0001 And component2 < 0.0001 Then Continue For
            Datatable_Eigen.Rows.Add(frequency, eigenVector)
        Next
        Return Datatable_Eigen
    End Function

End Module
