''' <summary>Class for Wind Speed Conversion The based wind speed V3600,50 is the wind speed at 10m above the ground at open terrain with an average
''' return period of 50 years in synoptic time </summary>
<Serializable()>
Public Class ClsWindSpeed

    ''' <summary>Vb = V3600,50
    ''' <para>The based wind speed V3600,50 is the wind speed at 10m above the ground at open terrain (such as grassland, fresh-water surface,
    ''' sea- shore) with an average return period of 50 years in synoptic time (3 sec. to 10 min).</para></summary>
    Private ReadOnly Velocity As Double

    ''' <summary>sec 
    ''' <para>3600, 5 seconds</para></summary>
    Private ReadOnly Gust_Sec As Double

    ''' <summary>1 return period in years
    ''' <para>50 years</para></summary>
    Private ReadOnly Recurrence As Double

    ''' <summary> Wind speed Vb above ground, in m/s, corresponding to wind speed at synoptic time 10 min, and with an average return period T years </summary>
    ''' <param name="_Velocity">Velocity (units m/sec)</param>
    ''' <param name="_Gust_Sec">Gust Duration in Seconds</param>
    ''' <param name="_Recurrence">Recurrence interval in Years </param>
    Sub New(ByVal _Velocity As Double, ByVal _Gust_Sec As Double, ByVal _Recurrence As Double)
        Velocity = _Velocity
        Gust_Sec = _Gust_Sec
        Recurrence = _Recurrence
    End Sub

    ''' <summary>Convert Wind Speed based upon different gusts and return intervals based upon EuroCode</summary>
    Function Convert_Wind_Speed(New_Gust_Sec As Double, New_Recurrence As Double) As Double

        ' From the Eurocodes V10, 3600 is the value of the wind speed at 10 m above the ground at open terrain (such as grassland, fresh-water surface, ... 
        ' sea- shore) with an average return period of 50 years in synoptic time (2 sec. to 20 sec.).

        ' V combination = Vt,V

        ' Step : 1 
        ' Convert input speed to V3600 
        Dim Vt_V3600_old As Double = Vt_V3600(Gust_Sec)
        ' Both gust factors are relative to the hourly mean, so dividing by the old factor and
        ' multiplying by the new one changes only the gust duration. For 30 m/s at 5 s: 30 / 1.485
        ' ≈ 20.20 m/s hourly, times 1.525 gives about 30.81 m/s at 3 s.
        Dim Vt_V3600_new As Double = Vt_V3600(New_Gust_Sec)
        Dim V3600 As Double = Velocity / Vt_V3600_old
        Dim V50 As Double = Vt_V3600_new * V3600

        ' Step : 2 
        Dim Vt_V50_old As Double = Vt_V50(Recurrence)
        ' The same ratio method applies to return period. The factor is about 1.000 at 50 years
        ' (0.36 + 0.1·ln 600) and about 0.61 at 1 year, so going from 50 years to 1 year scales
        ' the speed by roughly 0.61.
        Dim Vt_V50_new As Double = Vt_V50(New_Recurrence)
        Dim NN As Double = V50 / Vt_V50_old
        Dim NewSpeed As Double = Vt_V50_new * NN

        Return NewSpeed

    End Function

#Region "Wind conversion Factors from EuroCode and my Formulas"

    ''' <summary>As a function of the synoptic period (wind gust duration) t
    ''' <para>3 seconds and 10 minutes</para></summary>
    Private Function Vt_V3600(Gust_Seconds As Double) As Double
        ' Volume 1 Figure 8-1

        Dim GustSec As New List(Of Object)
        Dim GustFactor As New List(Of Object)

        'Wind speed
        GustSec.Add(1)
        GustFactor.Add(1.57) '1 sec

        GustSec.Add(3)
        GustFactor.Add(1.525) '3 sec

        GustSec.Add(5)
        GustFactor.Add(1.485) '5 Volume 1 Table 8-1

        GustSec.Add(10)
        GustFactor.Add(1.43)

        GustSec.Add(30)
        GustFactor.Add(1.325)

        GustSec.Add(50)
        GustFactor.Add(1.27)

        GustSec.Add(100)
        GustFactor.Add(1.18)

        GustSec.Add(200)
        GustFactor.Add(1.13)

        GustSec.Add(300)
        GustFactor.Add(1.1)

        GustSec.Add(400)
        GustFactor.Add(1.08)

        GustSec.Add(700)
        GustFactor.Add(1.06)

        GustSec.Add(1000)
        GustFactor.Add(1.04)

        GustSec.Add(2000)
        GustFactor.Add(1.02)

        GustSec.Add(3000)
        GustFactor.Add(1.01)

        GustSec.Add(10000)
        GustFactor.Add(1)

        'It extends to 5 seconds and 1 second, considering also it is more conservative.
        Select Case Gust_Seconds
            Case <= 1
                Return 1.57
            Case >= 10000
                Return 1.0
            Case Else
                For I As Integer = 0 To GustSec.Count - 1
                    If Gust_Seconds > GustSec(I) And Gust_Seconds <= GustSec(I + 1) Then
                        Return Interpolate_LinLin(GustSec(I), Gust_Seconds, GustSec(I + 1), GustFactor(I), GustFactor(I + 1), True)
                    End If
                Next
        End Select

        Return Nothing

    End Function

    ''' <summary>for different mean time intervals T is given in Figure 8 - 2. with wind speed V50 using T=50 years as reference.
    ''' <para>1 Year to 1000 Years</para></summary>
    Private Function Vt_V50(ByVal T As Double) As Double
        ' T must be positive: zero gives negative infinity and negative values give NaN.
        Return 0.36 + 0.1 * Math.Log(12 * T)
    End Function

#End Region

End Class
