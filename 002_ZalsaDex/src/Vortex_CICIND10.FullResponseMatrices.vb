' Builds cached row vectors and Rows-by-Cols matrices of response coefficients; each is filled on
' its first read and then reused from its backing field. The per-column values C1n, C2n and Kpn
' come from Full_Karn and combine with Un_list and D1 into the Yn matrix. The column holding the
' largest absolute Yn supplies the values that, scaled by the squared angular frequency and
' MM_list, fill Full_Fn. Nothing here clears the caches, so inputs must be set before the first
' read.
Imports MathNet.Numerics.LinearAlgebra.Double
Partial Public Class Vortex_CICIND10
    Inherits VortexBase
    Implements IVortexStandard

    Private Function Gn(jj As Integer, kk As Integer) As Double
        Dim Dn = D_list(jj)
        ' Rows past the end of Un_list get Upn = 0, so Gn returns 0 for them.
        Dim Upn As Double = If(Un_list.Count > jj, Un_list(jj), 0)

        Dim Num = AirDens * Full_V(jj, kk) ^ 2 * Dn * Cln * Upn
        Dim Den = 2 * (Math.PI ^ 0.5 * Full_Bz(jj, 0) * Full_Fs(jj, kk)) ^ 0.5
        ' The exponent peaks at 0 when Full_Fs equals Fn; e.g. Bz = 0.1 and Fs = 1.1·Fn give (1 −
        ' 1/1.1)/0.1 ≈ 0.909, so the factor is exp(−0.413) ≈ 0.66.
        Dim Exponential = -0.5 * ((1 - (Fn / Full_Fs(jj, kk))) / Full_Bz(jj, 0)) ^ 2
        Return (Num / Den) * Math.Exp(Exponential)
    End Function


    Private ReadOnly Property Full_Can As DenseMatrix
        Get
            If _FullCan Is Nothing Then
                _FullCan = New DenseMatrix(1, Cols)
                For kk = 0 To Cols - 1
                    ' Wn is cubed and Integral_Un_Squared is squared in the denominator, so both
                    ' Fn and that integral must be nonzero for finite entries.
                    _FullCan(0, kk) = Lambda() * Full_Integral_Gn(0, kk) / (4 * Wn ^ 3 * AirDens * D1() * Mon * Integral_Un_Squared ^ 2)
                Next
            End If
            Return _FullCan
        End Get
    End Property

    Private ReadOnly Property Full_C1n As DenseMatrix
        Get
            If _FullC1n Is Nothing Then
                _FullC1n = New DenseMatrix(1, Cols)
                For kk = 0 To Cols - 1
                    ' Non-positive Full_Karn forces 0; otherwise C1n turns negative whenever
                    ' Scn/(4π·Karn) exceeds 1.
                    _FullC1n(0, kk) = If(Full_Karn(0, kk) <= 0, 0, 0.5 * Aln ^ 2 * (1 - (Scn / (4 * Math.PI * Full_Karn(0, kk)))))
                Next
            End If
            Return _FullC1n
        End Get
    End Property

    Private ReadOnly Property Full_C2n As DenseMatrix
        Get
            If _FullC2n Is Nothing Then
                _FullC2n = New DenseMatrix(1, Cols)
                For kk = 0 To Cols - 1
                    Dim Output = CDbl(C2nFull(kk))
                    ' Negative C2nFull values are clamped to 0 so the inner square root in Yn
                    ' stays real.
                    _FullC2n(0, kk) = If(Output >= 0, Output, 0)
                Next
            End If
            Return _FullC2n
        End Get
    End Property


    Private _Wn As Double

    Private ReadOnly Property Wn As Double
        Get
            ' The value is recomputed on every read while it is zero, so Fn = 0 leaves Wn at 0.
            If _Wn.IsZero Then _Wn = 2 * Math.PI * Fn
            Return _Wn
        End Get
    End Property

    Public ReadOnly Property Full_Kpn As DenseMatrix
        Get
            If _FullKpn Is Nothing Then
                _FullKpn = New DenseMatrix(1, Cols)
                For kk = 0 To Cols - 1
                    _FullKpn(0, kk) = KpnCalc(kk)
                Next
            End If
            Return _FullKpn
        End Get
    End Property
    ''' <summary>
    ''' Returns 0 for non-positive Karn; otherwise atan of a nonnegative argument keeps the result
    ''' between √2 and about 4.08, e.g. a ratio of 1 gives atan(0.75) ≈ 0.644 and √2·1.772 ≈ 2.51.
    ''' </summary>
    Private Function KpnCalc(kk As Integer) As Double
        Return If(Full_Karn(0, kk) <= 0, 0, 2 ^ 0.5 * (1 + 1.2 * Math.Atan(0.75 * (Scn / (4 * Math.PI * Full_Karn(0, kk))) ^ 4)))
    End Function

    Public ReadOnly Property Full_Yn As DenseMatrix
        Get
            If _FullYn Is Nothing Then
                _FullYn = New DenseMatrix(Rows, Cols)
                For kk = 0 To Cols - 1
                    For jj = 0 To Rows - 1
                        _FullYn(jj, kk) = Yn(jj, kk)
                    Next
                Next
            End If
            Return _FullYn
        End Get
    End Property
    Private Function Yn(jj As Integer, kk As Integer) As Double
        Dim Upn As Double = If(Un_list.Count > jj, Un_list(jj), 0)
        Dim C1n = Full_C1n(0, kk)
        Dim C2n = Full_C2n(0, kk)
        ' Because C2n ≥ 0, √(C1n² + C2n) ≥ |C1n|, so the outer sum is never negative even when C1n
        ' < 0; e.g. C1n = −1 and C2n = 3 give √(−1 + 2) = 1.
        Return Upn * Full_Kpn(0, kk) * D1() * (C1n + (C1n ^ 2 + C2n) ^ 0.5) ^ 0.5
    End Function

    ''' <summary>
    ''' -1 marks "not yet scanned"; any |Yn| ≥ 0 beats it, so after one scan of a nonempty matrix
    ''' all three fields hold real results.
    ''' </summary>
    Private _FullYnMaxVal As Double = -1
    Private _FullYnMaxRow As Integer = -1
    Private _FullYnMaxCol As Integer = -1
    ''' <summary>
    ''' Columns are the outer loop and the test is strict, so on ties the first cell in column-major
    ''' order wins.
    ''' </summary>
    Private Sub Full_Yn_Max()
        For kk = 0 To Cols - 1
            For jj = 0 To Rows - 1
                Dim Output = Math.Abs(Full_Yn(jj, kk))
                If Output > _FullYnMaxVal Then
                    _FullYnMaxVal = Output
                    _FullYnMaxCol = kk
                    _FullYnMaxRow = jj
                End If
            Next
        Next

    End Sub

    Private ReadOnly Property FullYnMaxVal As Double
        Get
            If _FullYnMaxVal = -1 Then
                Full_Yn_Max()
            End If
            Return _FullYnMaxVal
        End Get
    End Property
    Private ReadOnly Property FullYnMaxRow As Integer
        Get
            If _FullYnMaxRow = -1 Then
                Full_Yn_Max()
            End If
            Return _FullYnMaxRow
        End Get
    End Property
    Private ReadOnly Property FullYnMaxCol As Integer
        Get
            If _FullYnMaxCol = -1 Then
                Full_Yn_Max()
            End If
            Return _FullYnMaxCol
        End Get
    End Property
    ''' <summary>
    ''' Returns the row index, not the value, of the largest |Yn| in column kk, taking the first row
    ''' on ties; with zero Rows the loop never runs and the default 0 is returned.
    ''' </summary>
    Public Function Yn_maxCalc(kk As Integer) As Double
        Dim ColMaxVal As Double = -1
        For jj = 0 To Rows - 1
            Dim Output = Math.Abs(Full_Yn(jj, kk))
            If Output > ColMaxVal Then
                ColMaxVal = Output
                Yn_maxCalc = jj
            End If
        Next
    End Function

    Private ReadOnly Property Full_Fn As DenseMatrix
        Get
            ' Each cell depends only on its row, so every column holds the same numbers.
            If _FullFn Is Nothing Then
                _FullFn = New DenseMatrix(Rows, Cols)
                For jj = 0 To Rows - 1
                    For kk = 0 To Cols - 1
                        _FullFn(jj, kk) = FnCalc(jj)
                    Next
                Next
            End If
            Return _FullFn
        End Get
    End Property

    Private Function FnCalc(jj As Integer) As Double
        ' Yn is always read from the column holding the overall peak, so every row follows
        ' whichever column wins in Full_Yn_Max.
        Return (2 * Math.PI * Fn) ^ 2 * MM_list(jj) * Full_Yn(jj, FullYnMaxCol)

    End Function

    Private _Full_V_Range As List(Of Object)
    ''' <summary>
    ''' La funcion retorna un rango de velocidades posibles 
    ''' </summary>
    Public ReadOnly Property Full_V_Range As List(Of Object)
        Get
            If _Full_V_Range Is Nothing Then
                Dim Vfat = Fat_V0()

                _Full_V_Range = New List(Of Object)
                ' Steps of 1 from 0 up to Fat_V0 are stored as boxed Singles; e.g. 3.5 gives 0, 1,
                ' 2, 3, and a negative value gives an empty list.
                For jj As Single = 0 To Vfat
                    _Full_V_Range.Add(jj)
                Next
            End If
            Return _Full_V_Range
        End Get
    End Property

    Private _FullF As DenseMatrix
    Public ReadOnly Property Full_F As DenseMatrix
        Get
            If _FullF Is Nothing Then
                ' Holds twelve fixed factors, so valid column indices are 0 to 11.
                _FullF = New DenseMatrix(1, 12)
                Dim flist = {0.75, 0.85, 0.95, 1, 1.05, 1.1, 1.15, 1.2, 1.4, 1.6, 1.8, 2}
                For kk = 0 To flist.Length - 1
                    _FullF(0, kk) = flist(kk)
                Next
            End If
            Return _FullF
        End Get
    End Property
    Private ReadOnly Property xd(j As Integer) As Double
        Get
            ' Computed on each read rather than cached; j = 3 (factor 1) returns Wind.Calc_Vb(Vcr)
            ' unchanged.
            Return Wind.Calc_Vb(Vcr) * Full_F(0, j)
        End Get
    End Property


End Class
