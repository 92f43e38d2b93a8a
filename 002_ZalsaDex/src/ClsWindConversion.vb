' Converts a wind speed from one gust averaging time and recurrence interval to another; the
' report cites ASCE 7-10 Figure 26.5-1. The speed is divided by the tabulated gust factor of its
' own duration and multiplied by that of the target duration. It is then scaled by the ratio of
' the logarithmic recurrence factors. Vortex_Convert_Wind_Speed does the same between two basis
' objects, and when they differ it writes a header, an explanation and a comparison table to an
' output collection. The collection class builds bases from raw values.
Imports System.Windows
Imports System.Windows.Controls

<Serializable()> Public Class ClsWindConversion
    Public Property Description As String
    Public Property Velocity As Double
    Public Property Gust_Sec As Double
    Public Property Recurrence As Double
    Public Property ASD As Boolean
    Public Property Output As New ClsOutput_Collection
    Public Sub New()

    End Sub
    Public Sub New(_Description As String, _Velocity As Double, _Gust_Sec As Double, _Recurrence As Double, _ASD As Boolean)
        Description = _Description
        Velocity = _Velocity
        Gust_Sec = _Gust_Sec
        Recurrence = _Recurrence
        ASD = _ASD
    End Sub
    ''' <summary>
    ''' The net result is Velocity × Vt(new gust)/Vt(old gust) × F(new T)/F(old T). For example, 90
    ''' at 3 s converted to 10 s with an unchanged recurrence gives 90 × 1.43/1.525 ≈ 84.4.
    ''' </summary>
    Public Function Convert_Wind_Speed(New_Gust_Sec As Double, New_Recurrence As Double) As Double
        Dim V3600 As Double = Vt_V3600(Gust_Sec)
        Dim Vi3600 As Double = Vt_V3600(New_Gust_Sec)
        Dim VFactor As Double = Velocity / V3600
        Dim Vs3600 As Double = Vi3600 * VFactor
        Dim V50 As Double = Vt_V50(Recurrence)
        Dim Vs50 As Double = Vt_V50(New_Recurrence)
        Dim VsFactor As Double = Vs3600 / V50
        Dim Vs As Double = Vs50 * VsFactor
        Return Vs
    End Function
    ''' <summary>
    ''' Runs the same arithmetic as Convert_Wind_Speed, but takes velocity, gust and recurrence from
    ''' Basis_Orig and the target gust and recurrence from Basis_New. The converted speed is
    ''' returned whether or not a report is written.
    ''' </summary>
    Function Vortex_Convert_Wind_Speed(Basis_Orig As ClsWindConversion, Basis_New As ClsWindConversion, Units_Input As String, Units_Output As String, Optional Output As ClsOutput_Collection = Nothing, Optional TOCLevel As Integer = 0, Optional TOCOverride As String = "Vortex Shedding Wind Conversion") As Double
        Dim V3600 As Double = Vt_V3600(Basis_Orig.Gust_Sec)
        Dim Vi3600 As Double = Vt_V3600(Basis_New.Gust_Sec)
        Dim VFactor As Double = Basis_Orig.Velocity / V3600
        Dim Vs3600 As Double = Vi3600 * VFactor
        Dim V50 As Double = Vt_V50(Basis_Orig.Recurrence)
        Dim Vs50 As Double = Vt_V50(Basis_New.Recurrence)
        Dim VsFactor As Double = Vs3600 / V50
        Dim Vs As Double = Vs50 * VsFactor
        Dim BasisMatch As Boolean = False
        ' The bases match only when descriptions and gust times are equal, recurrences pass
        ' IsMatch with 0.01 and velocities pass ElevMatch; the report is written only when they do
        ' not match.
        If Basis_Orig.Description = Basis_New.Description And Basis_Orig.Gust_Sec = Basis_New.Gust_Sec And IsMatch(Basis_Orig.Recurrence, Basis_New.Recurrence, 0.01) And ElevMatch(Basis_Orig.Velocity, Basis_New.Velocity) Then BasisMatch = True
        If Not BasisMatch Then

            ' Every write goes through ?., so passing no collection skips the report but still
            ' returns Vs.
            Output?.AddHdr(TOCLevel, TOCOverride, TOCOverride, "", "NEUTRAL", HorizontalAlignment.Center, Nothing, 12, General.HTMLFontStyle.Bold)
            Output?.AddLine("Vortex shedding analysis has a different wind basis than the wind criteria selected", Nothing, HorizontalAlignment.Center, 12, General.HTMLFontStyle.Regular)
            Output?.AddLine("so convert the wind into a basis which is consistent with the Vortex Shedding Criteria", Nothing, HorizontalAlignment.Center, 12, General.HTMLFontStyle.Regular)

            Output?.AddLine("Convert Wind Speed Basis per ASCE 7-10 Figure 26.5-1", Nothing, HorizontalAlignment.Center, 12, General.HTMLFontStyle.Regular)


            Output?.AddBlank()

            ' Parallel column lists, one entry per table row: row 0 is the original basis, row 1
            ' the converted one.
            Dim Description As New List(Of Object), Code As New List(Of Object), Velocity As New List(Of Double), Gust As New List(Of Double), Recurrence As New List(Of Double)

            Description.Add("Original Wind")
            With Basis_Orig
                Code.Add(.Description)
                Velocity.Add(.Velocity)
                Gust.Add(.Gust_Sec)
                Recurrence.Add(.Recurrence)
            End With

            Description.Add("Converted Wind")
            With Basis_New
                Code.Add(.Description)
                ' The converted row shows the computed Vs, not Basis_New.Velocity.
                Velocity.Add(Vs)
                Gust.Add(.Gust_Sec)
                Recurrence.Add(.Recurrence)
            End With

            Dim data As New Reports.Add.ClsTableData(Me, 0, "", Nothing, "", False, True, True)
            data.Cols.AddCol("Description", "", Unit.String, 0, 1, Description, Units_Input, Units_Output)
            data.Cols.AddCol("Code", "", Unit.String, 0, 1, Code, Units_Input, Units_Output)
            ' Numeric columns declare "ENGLISH" as their input units regardless of Units_Input,
            ' which only the text columns receive.
            data.Cols.AddDouble("Velocity", "", Unit.Velocity.Mph_mPers, Velocity, "ENGLISH", Units_Output)
            data.Cols.AddDouble("Gust", "", Unit.Time.Seconds, Gust, "ENGLISH", Units_Output)
            data.Cols.AddDouble("Recurrence", "", Unit.Time.Years, Recurrence, "ENGLISH", Units_Output)
            Output?.Add(data.Output(Nothing, True))
            data = Nothing
        End If
        Return Vs
    End Function
    ''' <summary>
    ''' Builds a one-line "V = …, Recurrence = …, Gust = …" summary with each value formatted by its
    ''' unit, the gust as a dynamic period.
    ''' </summary>
    Private Function Vstr(Velocity As Double, Recurance As Double, Gust As Double) As String
        Dim X As String
        X = "V = " + Unit.Velocity.Mph_mPers.SendStrToForm(Velocity, True, False)
        X += ", Recurrence = " + Unit.Time.Years.SendStrToForm(Recurance, True, False)
        X += ", Gust = " + Unit.Dynamic.Period.SendStrToForm(Gust, True, False)
        Return X
    End Function
    Private Function Vstr1(Description As String, Units As String, Velocity As Double, Recurance As Double, Gust As Double) As String
        Dim X As String = Description + ", "
        X += "V = " + Unit.Velocity.Mph_mPers.SendStrToForm(Velocity, Units, True, False, "", False)
        X += ", Recurrence = " + Unit.Time.Years.SendStrToForm(Recurance, Units, True, False, "", False)
        X += ", Gust = " + Unit.Dynamic.Period.SendStrToForm(Gust, Units, True, False, "", False)
        Return X
    End Function
    ''' <summary>
    ''' Gust factor table falling from 1.57 at 1 s to 1 at 10000 s, clamped outside that range.
    ''' Between breakpoints the value is interpolated from the bracketing pair; 20 s, for instance,
    ''' falls between 10 s (1.43) and 30 s (1.325).
    ''' </summary>
    Private Function Vt_V3600(Gust_Seconds As Double) As Double
        Dim Gust As New List(Of Object), Vt As New List(Of Object)
        Gust.Add(1) : Vt.Add(1.57)
        Gust.Add(3) : Vt.Add(1.525)
        Gust.Add(5) : Vt.Add(1.485)
        Gust.Add(10) : Vt.Add(1.43)
        Gust.Add(30) : Vt.Add(1.325)
        Gust.Add(50) : Vt.Add(1.27)
        Gust.Add(100) : Vt.Add(1.18)
        Gust.Add(200) : Vt.Add(1.13)
        Gust.Add(300) : Vt.Add(1.1)
        Gust.Add(400) : Vt.Add(1.08)
        Gust.Add(700) : Vt.Add(1.06)
        Gust.Add(1000) : Vt.Add(1.04)
        Gust.Add(2000) : Vt.Add(1.02)
        Gust.Add(3000) : Vt.Add(1.01)
        Gust.Add(10000) : Vt.Add(1)
        If Gust_Seconds <= 1 Then
            Return 1.57
        ElseIf Gust_Seconds >= 10000 Then
            Return 1
        Else
            ' Brackets are half-open (Gust(i), Gust(i+1)], so a duration exactly on a breakpoint
            ' uses the segment ending there and gets that breakpoint's factor.
            For i As Integer = 0 To Gust.Count - 1
                If Gust_Seconds > Gust(i) And Gust_Seconds <= Gust(i + 1) Then
                    Return Interpolate_LinLin(Gust(i), Gust_Seconds, Gust(i + 1), Vt(i), Vt(i + 1), True)
                End If
            Next
        End If
        Return Nothing
    End Function
    ''' <summary>
    ''' F(T) = 0.36 + 0.1·ln(12T), about 1.0 at T = 50 and about 0.93 at T = 25, so converting 50 to
    ''' 25 years scales the speed by about 0.93. T must be positive for the logarithm.
    ''' </summary>
    Private Function Vt_V50(T As Double) As Double
        Return 0.36 + 0.1 * Math.Log(12 * T)
    End Function
End Class
<Serializable()> Public Class ClsWindConversion_Collection
    Inherits List(Of ClsWindConversion)
    Sub New()

    End Sub
    ''' <summary>
    ''' Shadows List.Add so a basis can be appended straight from its five values.
    ''' </summary>
    Public Overloads Sub Add(Description As String, Velocity As Double, Gust_Sec As Double, Recurrence As Double, ASD As Boolean)
        MyBase.Add(New ClsWindConversion(Description, Velocity, Gust_Sec, Recurrence, ASD))
    End Sub
End Class
