''' <summary>The object Class for the storing and parsing data for
''' engineering wind application for "Eurocode 1: EN 1991-1-4 - Wind Actions"
''' The data is interpreted into usable classes</summary>
<Serializable()>
Public Class Wind_EuroBS

#Region "Properties"

    ''' <summary>Active loaded figure curves and their data</summary>
    Public Shared Property Figures As BSFigures

    ''' <summary>Collection of Extremes object</summary>
    Private Shared ReadOnly ExtremesDict As New Dictionary(Of String, BSFigureExtremes)

#End Region

#Region "Constructor"

    ''' <summary>
    ''' Runs once, on first use of the type, so a missing or malformed resource surfaces as a
    ''' TypeInitializationException. The table needs Figure, Curve, Dist and Z columns.
    ''' </summary>
    Shared Sub New()
        '.......................................................................................................
        'XML Source Data
        'Important Note:  the curves in the Figure must be sorted from top to bottom (should be in the correct order in the spreadsheet)
        '.......................................................................................................
        Dim DS As DataSet = XMLResources.GetDataSet(My.Resources.WindEuroBS)
        Dim dt As DataTable = DS.Tables(0)

        'Get the unique figures
        Dim Unique_Figures As List(Of String) = (From row In dt Select row.Field(Of String)("Figure")).Distinct().ToListOfString

        ' Extremes For the Figures

        ExtremesDict.Clear()
        ' Arguments are DistMin, DistMax, Zmin, Zmax. Every point of these figures is clamped into
        ' that range as it is loaded. Figures without an entry, such as NA7AB, keep their raw
        ' points and get Nothing as Extremes.
        ExtremesDict.Add("NA3", New BSFigureExtremes(0.1, 100, 2, 200))
        ExtremesDict.Add("NA4", New BSFigureExtremes(0.1, 20, 2, 200))
        ExtremesDict.Add("NA5", New BSFigureExtremes(0.1, 100, 2, 200))
        ExtremesDict.Add("NA6", New BSFigureExtremes(0.1, 20, 2, 200))
        ExtremesDict.Add("NA7", New BSFigureExtremes(0.1, 100, 2, 200))
        ExtremesDict.Add("NA8", New BSFigureExtremes(0.1, 20, 2, 200))

        Figures = New BSFigures

        'Load all of the figures
        For Each Figure_Name As String In Unique_Figures

            'Get the figures and extremes
            Dim Fe As BSFigureExtremes = If(ExtremesDict.ContainsKey(Figure_Name), ExtremesDict(Figure_Name), Nothing)

            'Load the data table with a single figure
            Dim DT_Figure As DataTable = (From row In dt Where row.Field(Of String)("Figure") = Figure_Name).CopyToDataTable

            'Load the figure data
            'Get the unique curves
            Dim Unique_Curves As IEnumerable(Of String) = (From row In DT_Figure Select row.Field(Of String)("Curve")).Distinct
            ' Curve labels are parsed to Double here, so each must be numeric.
            Dim Curves As List(Of Double) = Unique_Curves.ToListOfDouble

            'New figure
            Dim A_Figure As New BSFigure(Figure_Name, Fe)

            For Each Curve As Double In Curves

                'Get the rows for just the curve
                'Filter the column name and value
                Dim Filtered_Data As List(Of DataRow) = (From DR In DT_Figure.Rows Where Convert.ToDouble(DR("Curve")).IsEqual(Curve, 0.000001)).Cast(Of DataRow).ToList

                'New figure curve
                Dim A_Curve As New BSFigureCurve(Curve)

                ' Rows keep their table order within a curve, and FindZ relies on that order
                ' ascending in Dist.
                For Each DataRow As DataRow In Filtered_Data
                    A_Curve.Add(DataRow("Dist"), DataRow("Z"), Fe)
                Next

                A_Figure.Add(A_Curve)

            Next

            'Find the minimum distance
            Dim D0 As Double = A_Figure.FindDistMin

            'A_Figure.First()(0).Z is used since both the first figure curve and its point(0)
            'are used for the x,y data points to find the maximum Z to set 
            'the range of the vector. When the Z value is at the maxium value
            'then the values no longer "droop"
            If A_Figure.First()(0).Z > A_Figure.Last()(0).Z Then

                'Sort Figures from Bottom to top
                Dim SortedFigures As List(Of BSFigureCurve) = (From x In A_Figure Order By x.Curve Descending).ToList

                A_Figure.Clear()
                A_Figure.AddRange(SortedFigures)

            End If

            'Add to Figures
            Figures.Add(A_Figure)

        Next

    End Sub

#End Region

#Region "Methods"

    ''' <summary>Figures: NA.3</summary>
    ''' <param name="Dist"></param>
    ''' <param name="Z"></param>
    Function Cr(Dist As Double, Z As Double) As Parameter
        Dim Figure_Name As String = "NA3"
        Dim A_Figure As BSFigure = Figures.GetFigure(Figure_Name)
        ' The figure name must match a Figure value in the resource, because GetFigure returns
        ' Nothing otherwise.
        Return New Parameter(Html.Subscript("C", "r0"), "Roughness factor per Figure NA.3", A_Figure.FindValue(Dist, Z), PublicUnits.Unit.None.Places3, "ENGLISH")
    End Function

    ''' <summary>Figures: NA.4</summary>
    ''' <param name="Dist"></param>
    ''' <param name="Z"></param>
    Function Crt(Dist As Double, Z As Double) As Parameter
        Dim Figure_Name As String = "NA4"
        Dim A_Figure As BSFigure = Figures.GetFigure(Figure_Name)
        Return New Parameter(Html.Subscript("C", "rT"), "Correction Factor for Town per Figure NA.4", A_Figure.FindValue(Dist, Z), PublicUnits.Unit.None.Places3, "ENGLISH")
    End Function

    ''' <summary>Figures: NA.5</summary>
    ''' <param name="Dist"></param>
    ''' <param name="Z"></param>
    Function Iv(Dist As Double, Z As Double) As Parameter
        Dim Figure_Name As String = "NA5"
        Dim A_Figure As BSFigure = Figures.GetFigure(Figure_Name)
        ' Heights up to 2.18 return 0.21 without consulting the curves.
        Return New Parameter(Html.Subscript("I", "v"), "Turbulence Factor from Figure NA.5", If(Z <= 2.18, 0.21, A_Figure.FindValue(Dist, Z)), PublicUnits.Unit.None.Places3, "ENGLISH")
    End Function

    ''' <summary>Figures: NA.6</summary>
    ''' <param name="Dist"></param>
    ''' <param name="Z"></param>
    Function Kit(Dist As Double, Z As Double) As Parameter
        Dim Figure_Name As String = "NA6"
        Dim A_Figure As BSFigure = Figures.GetFigure(Figure_Name)
        ' Heights up to 3.31 return 1.8, and distances of 13.45 or more with heights above 20.729
        ' up to 150 return 1.5. Only the remaining cases read the curves.
        Return New Parameter(Html.Subscript("K", "I,T"), "Turbulence Correction factor for Town per Figure NA.6", If(Z <= 3.31, 1.8, If(Dist >= 13.45 AndAlso Z > 20.729 AndAlso Z <= 150, 1.5, A_Figure.FindValue(Dist, Z))), PublicUnits.Unit.None.Places3, "ENGLISH")
    End Function

    ''' <summary>Figures: NA.7</summary>
    ''' <param name="Dist"></param>
    ''' <param name="Z"></param>
    Function Ce(Dist As Double, Z As Double) As Parameter
        Dim Figure_Name As String = "NA7"
        Dim A_Figure As BSFigure = Figures.GetFigure(Figure_Name)
        Return New Parameter(Html.Subscript("C", "e"), "Exposure Factor per Figure NA.7", A_Figure.FindValue(Dist, Z), PublicUnits.Unit.None.Places3, "ENGLISH")
    End Function

    ''' <summary>Figures: NA.7</summary>
    ''' <param name="Dist"></param>
    ''' <param name="Z"></param>
    Function CeAB(Dist As Double, Z As Double) As Units.String
        Dim A_Figure As BSFigure = Figures.GetFigure("NA7AB")
        ' Only the first curve of NA7AB is used as the A/B boundary. Heights above it give "A",
        ' and heights at or below give "B". Below the curve's first distance FindZ returns 0, so
        ' any positive height gives "A".
        Dim Zf As Double = A_Figure(0).FindZ(Dist)
        Dim ABString As New Units.String(Me,
                                 Html.Subscript("C", "eAB"),
                                 "Based upon Distance the Z value for A/B line per Figure NA.7",
                                 Nothing,
                                 "CeAB") With
                                 {.Value = If(Z > Zf, "A", "B")}
        Return ABString
    End Function

    ''' <summary>Figures: NA.8</summary>
    ''' <param name="Dist"></param>
    ''' <param name="Z"></param>
    Function Cet(Dist As Double, Z As Double) As Parameter
        Dim Figure_Name As String = "NA8"
        Dim A_Figure As BSFigure = Figures.GetFigure(Figure_Name)
        Return New Parameter(Html.Subscript("C", "eT"), "Exposure Correction for Town per Figure NA.8", A_Figure.FindValue(Dist, Z), PublicUnits.Unit.None.Places3, "ENGLISH")
    End Function

#End Region

End Class

<Serializable()>
Public Class BSFigureCurveData
    Public Dist As Double
    Public Z As Double

    Sub New()

    End Sub

    Sub New(_Dist As Double, _Z As Double)
        Dist = _Dist
        Z = _Z
    End Sub
End Class

<Serializable()>
Public Class BSFigureCurve
    Inherits List(Of BSFigureCurveData)

    Public Property Curve As Double

    Sub New()

    End Sub

    Sub New(_Curve)
        Curve = _Curve
    End Sub

    ''' <summary>Add a data point to the list</summary>
    ''' <param name="Dist"> Distance (x)</param>
    ''' <param name="Z">Elevation (y)</param>
    ''' <param name="Extremes">Boundary limits</param>
    Public Overloads Sub Add(Dist As Double, Z As Double, Extremes As BSFigureExtremes)

        'Use valves with limits (Extremes)
        If Extremes Is Nothing Then
            MyBase.Add(New BSFigureCurveData(Dist, Z))
        Else
            ' Values outside the extremes are replaced by the nearest bound, so distinct source
            ' points can collapse onto the same clamped point. The base List.Add is still callable
            ' and bypasses this clamping.
            Dim x As Double = If(Dist > Extremes.DistMax, Extremes.DistMax, If(Dist < Extremes.DistMin, Extremes.DistMin, Dist))
            Dim y As Double = If(Z > Extremes.Zmax, Extremes.Zmax, If(Z < Extremes.Zmin, Extremes.Zmin, Z))
            MyBase.Add(New BSFigureCurveData(x, y))
        End If

    End Sub

    ''' <summary>Distance minimum for this curve</summary>
    Function DistMin() As Double
        ' Min and Max throw on an empty curve.
        Return (From CurveData In Me Select CurveData.Dist).Min
    End Function

    ''' <summary>Distance maximum for this curve</summary>
    Function DistMax() As Double
        Return (From CurveData In Me Select CurveData.Dist).Max
    End Function

    ''' <summary>Find Z for a Dist along the curve</summary>
    ''' <param name="Dist">Distance</param>
    ''' <returns>Z is the Vertical distance above sea level (Above MSL)</returns>
    Function FindZ(Dist As Double) As Double

        'Get the Z value based upon a value of Dist
        If Dist.IsEqual(DistMin, 0.01) Then Return Me(0).Z
        ' A distance within 0.01 of the smallest distance returns the first point's Z, which
        ' assumes ascending Dist order. Below that, 0 means no value; FindValue tests for zero to
        ' tell that a distance lies outside a curve.
        If Dist < DistMin() Then Return 0.0
        ' Past the largest distance, the Z at that distance is held constant.
        If Dist > DistMax() Then
            For Each CurveData In (From CurveData1 In Me Where CurveData1.Dist.IsEqual(DistMax, 0.01))
                Return CurveData.Z
            Next
            Return 0.0
        End If

        ' Segments are tested in stored order with a 0.01 tolerance, so the first matching segment
        ' wins at shared ends.
        For i = 0 To Count - 2

            Dim CurveDate1 As BSFigureCurveData = Item(i)
            Dim CurveDate2 As BSFigureCurveData = Item(i + 1)

            If Dist.IsGreaterThanOrEqual(CurveDate1.Dist, 0.01) AndAlso
                Dist.IsLessThanOrEqual(CurveDate2.Dist, 0.01) Then
                Return Interpolate_LinLin(CurveDate1.Dist, Dist, CurveDate2.Dist, CurveDate1.Z, CurveDate2.Z, True)
            End If

        Next

        Return 0.0

    End Function

End Class

<Serializable()>
Public Class BSFigure
    Inherits List(Of BSFigureCurve)

    Public Name As String
    Private ReadOnly Extremes As BSFigureExtremes

    Sub New()

    End Sub

    Sub New(_Name As String, _Extremes As BSFigureExtremes)
        Name = _Name
        Extremes = _Extremes
    End Sub

    Function FindDistMin() As Double
        Return (From Curve In Me Select Curve.DistMin).ToList().Min
    End Function

    Function FindDistMax() As Double
        Return (From Curve In Me Select Curve.DistMax).ToList().Max
    End Function

    Function FindValue(Dist As Double, Z As Double) As Double

        ' ZValues are computed with the caller's distance, before the clamping below. Each is one
        ' curve's height at that distance, or 0 where the distance is outside that curve.
        Dim ZValues As List(Of Double) = (From Curve In Me Select Curve.FindZ(Dist)).ToList
        Dim DistMin As Double = Me.FindDistMin()
        Dim DistMax As Double = Me.FindDistMax()

        'Check the computed distance is within the limit of the curves.
        If Dist < DistMin Then Dist = DistMin
        If Dist > DistMax Then Dist = DistMax

        ' The largest number represents the largest figure for example, curve 1, 2 etc. 
        ' Figure Die curve #1 is a description of the detail of the "figure", which is a plot of data points based on 
        ' the detail of the "figure".  The figure is curve #0 (which is not always the largest number).
        ' BUT SOMETOMES IT IS OUT OF ORDER and NEEDS TO BE CHECKED
        Dim BottomToTop As Boolean = Me.First.Curve > Me.Last.Curve

        'Check the very first reading on the curve
        If Me(0).DistMin <= Dist AndAlso Z <= Me(0).FindZ(Dist) Then
            Return Me(0).Curve
        End If

        ' A zero first height means the distance lies short of the first curve. The value then
        ' comes from the next curve that starts at or before the distance and reaches the height.
        If (ZValues(0).IsZero(0.0001)) Then
            For i = 0 To Count - 2
                If (Not (Me(i).DistMin >= Dist AndAlso
                    Me(i + 1).DistMin <= Dist AndAlso
                    Me(i + 1).FindZ(Dist).IsGreaterThanOrEqual(Z, 0.01))) Then Continue For
                Return Me(i + 1).Curve

            Next
        End If

        If BottomToTop Then

            ' Is Distance smaller that the MAX DISTANCE FROM THE LAST CURVE OF THE FIGURE
            If Dist <= Me.Last.DistMax AndAlso Z >= Me.Last.FindZ(Dist) AndAlso Me.Last.FindZ(Dist).IsNotZero() Then
                Return Me.Last.Curve
            End If

        Else
            ' Is Distance smaller that the MAX DISTANCE FROM THE LAST CURVE OF THE FIGURE

            If Dist <= Me.Last.DistMax AndAlso Z >= Me.Last.FindZ(Dist) Then
                Return Me.Last.Curve
            End If

        End If

        'Is the maximum Z greater than the Z point Z not bounded by curves
        If ZValues.Last.IsZero(0.0001) Or ZValues.Max < Z Then

            If BottomToTop Then

                ' Is Distance smaller that the MAX DISTANCE FROM THE LAST CURVE OF THE FIGURE
                For i = Count - 1 To 2 Step -1

                    If (Dist >= Me(i).DistMax) AndAlso
                        (Dist <= Me(i - 1).DistMax Or Dist.IsEqual(Me(i - 1).DistMax, 0.5)) AndAlso
                        Z >= Me(i - 1).FindZ(Dist) Then
                        Return Me(i - 1).Curve
                    End If

                Next

            Else

                For i = Count - 1 To 2 Step -1

                    If (Dist >= Me(i).DistMax) AndAlso
                            (Dist <= Me(i - 1).DistMax Or Dist.IsEqual(Me(i - 1).DistMax, 0.5)) AndAlso
                        Z >= Me(i - 1).FindZ(Dist) Then
                        Return Me(i).Curve
                    End If

                Next

            End If

        End If

        ' Extremes must be set here, and only figures listed in ExtremesDict have one. Heights at
        ' or above Zmax are resolved by distance alone.
        If (Z.IsEqual(Extremes.Zmax, 0.01) Or Z > Extremes.Zmax) Then

            If BottomToTop Then

                For i = Count - 1 To 2 Step -1

                    If Dist.IsEqual(Me(i).DistMax, 0.5) AndAlso Me(i - 1).DistMax < Dist Then
                        Return Me(i).Curve
                    End If

                    If Dist <= Me(i).DistMax And Dist >= Me(i - 1).DistMax Then
                        Return Me(i).Curve
                    End If

                    If Dist <= Me(i - 1).DistMax Then
                        Return Me(i - 1).Curve
                    End If

                Next

            Else

                For i = Count - 1 To 2 Step -1

                    If Dist.IsEqual(Me(i - 1).DistMax, 0.5) AndAlso Me(i).DistMax < Dist Then
                        Return Me(i).Curve
                    End If

                    If Dist.IsGreaterThanOrEqual(Me(i).DistMax, 0.01) And Dist.IsLessThanOrEqual(Me(i - 1).DistMax, 0.01) Then
                        Return Me(i).Curve
                    End If

                    If Dist <= Me(i).DistMax Then
                        Return Me(i).Curve
                    End If

                Next

            End If

        End If

        'Value: NA.2.1

        For i = 0 To ZValues.Count - 2

            ' This is log-log interpolation between the two curves whose heights bracket Z. Zeros
            ' are skipped because they mark out-of-range curves and have no logarithm. The bracket
            ' test assumes heights ascend with list index.
            If ZValues(i).IsNotZero AndAlso ZValues(i + 1).IsNotZero Then
                If Z >= ZValues(i) AndAlso
                   Z <= ZValues(i + 1) Then
                    Return Interpolate_LogLog(ZValues(i), Z, ZValues(i + 1), Item(i).Curve, Item(i + 1).Curve)
                End If
            End If

        Next

        ' Returns 0 when no pair of curves brackets the point.
        Return 0.0

    End Function

End Class

<Serializable()>
Public Class BSFigures
    Inherits List(Of BSFigure)

    Public Function GetFigure(FigureName As String) As BSFigure
        ' Returns Nothing when no figure has that name.
        Return (From Fig In Me Where Fig.Name = FigureName).FirstOrDefault
    End Function

End Class

<Serializable()>
Public Class BSFigureExtremes
    Public DistMin As Double
    Public DistMax As Double
    Public Zmin As Double
    Public Zmax As Double

    Sub New(_DistMin As Double, _DistMax As Double, _Zmin As Double, _Zmax As Double)
        DistMin = _DistMin
        DistMax = _DistMax
        Zmin = _Zmin
        Zmax = _Zmax
    End Sub

End Class
