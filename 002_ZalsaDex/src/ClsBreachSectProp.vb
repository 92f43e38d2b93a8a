' Describes one breach opening in a stack shell and decides whether a given elevation falls within
' its vertical extent. The opening is stored as centerline elevation, height, width, count, area,
' orientation, tilt, projection and thickness. Private helpers derive its top and bottom
' elevations from the centerline, half the height and the tilt. Elev_In_Breech checks an elevation
' against those bounds. Help_Output builds a formatted collection of explanatory notes about the
' breach inputs and the analysis.
Imports ZalsaDex.ClsOutput_Collection
Imports System.Windows
Imports System.Windows.Media
Imports Eyeshot
Imports ZalsaDex.Overlap_Dwgs
Imports MigraDoc.Rendering
Imports Eyeshot.Control

<Serializable()> Public Class ClsBreachSectProp
    Public Property Elev As Double
    Public Property Ht As Double
    Public Property Wid As Double
    Public Property Qty As Integer
    Public Property Area As Double
    Public Property Orien As Double
    ''' <summary>
    ''' Tilt is in degrees; Elev_Top and Elev_Bot convert it to radians with π/180 before taking the
    ''' cosine.
    ''' </summary>
    Public Property Tilt As Double
    Public Property Proj As Double
    Public Property Thk As Double
    Public Property StackOD As Double
    Public Sub New()
    End Sub

    ''' <summary>
    ''' Sets every property except StackOD, which keeps its default value of zero.
    ''' </summary>
    Public Sub New(_Elev As Double, _Ht As Double, _Wid As Double, _Qty As Integer, _Area As Double, _Orien As Double, _Tilt As Double, _Proj As Double, _Thk As Double)
        Elev = _Elev
        Ht = _Ht
        Wid = _Wid
        Qty = _Qty
        Area = _Area
        Orien = _Orien
        Tilt = _Tilt
        Proj = _Proj
        Thk = _Thk
    End Sub

    ''' <summary>
    ''' Half the height is divided by cos(tilt), so a tilted opening covers a taller band. For
    ''' example, Elev=10, Ht=2 and Tilt=60 give 10 + 1/0.5 = 12.
    ''' </summary>
    Private Function Elev_Top() As Double
        Return Elev + (Ht * 0.5 / Math.Cos((Tilt * Math.PI / 180)))
    End Function

    ''' <summary>
    ''' Mirrors Elev_Top below the centerline, so the same example gives 10 − 2 = 8.
    ''' </summary>
    Private Function Elev_Bot() As Double
        Return Elev - (Ht * 0.5 / Math.Cos((Tilt * Math.PI / 180)))
    End Function

    ''' <summary>
    ''' The parameter Elev shadows the Elev property here, but Elev_Top and Elev_Bot still read the
    ''' property.
    ''' </summary>
    Public Function Elev_In_Breech(Elev As Double) As Boolean
        ' When ElevMatch pairs the input with a bound, the input is replaced by that exact bound,
        ' so the comparison below is not thrown off by small differences. The top is checked
        ' first.
        If ElevMatch(Elev, Elev_Top) Then Elev = Elev_Top
        If ElevMatch(Elev, Elev_Bot) Then Elev = Elev_Bot
        ' The range is open at the bottom and closed at the top. With the example bounds, 12
        ' counts as inside and 8 does not. The non-short-circuit And evaluates both comparisons.
        Return Elev <= Elev_Top() And Elev > Elev_Bot()
    End Function

	''' <summary>
	''' Emits a level-0 centred title, two blank lines, then a level-1 header followed by numbered
	''' input notes. A blank line separates these from a block of method notes. Every line uses size
	''' 12, in bold for headers and regular for body text.
	''' </summary>
	Private Function Help_Output() As ClsOutput_Collection
		Dim output As New ClsOutput_Collection
		output.AddHdr(0, "Breach", "Breach", "", "NEUTRAL", Windows.HorizontalAlignment.Center, Nothing, 12, General.HTMLFontStyle.Bold)
		output.AddBlank()
		output.AddBlank()
		output.AddHdr(1, "Method-1", "Method-1", "", "NEUTRAL", Windows.HorizontalAlignment.Left, Nothing, 12, General.HTMLFontStyle.Bold)
		output.AddLine("1) Elevation Is the elevation from base of stack to centerline of nozzle.", Nothing, Windows.HorizontalAlignment.Left, 12, General.HTMLFontStyle.Regular)
		output.AddLine("2) Analysis assumes Rectangular opening, for a circular opening enter Diameter in Height And Width.", Nothing, Windows.HorizontalAlignment.Left, 12, General.HTMLFontStyle.Regular)
		output.AddLine("3) Analysis assumes breech cutouts are at least two stack diameters apart longitudinally.", Nothing, Windows.HorizontalAlignment.Left, 12, General.HTMLFontStyle.Regular)
		output.AddLine("4) For more complicated inlets, a finite element analysis Is recommended.", Nothing, Windows.HorizontalAlignment.Left, 12, General.HTMLFontStyle.Regular)
		output.AddLine("5) When 2 openings are specified, they are assumed to be 180 Degrees apart.", Nothing, Windows.HorizontalAlignment.Left, 12, General.HTMLFontStyle.Regular)
		output.AddLine("6) The height Of the opening can Not be greater than 2 x width, otherwise a stability analysis Is required.", Nothing, Windows.HorizontalAlignment.Left, 12, General.HTMLFontStyle.Regular)
		output.AddLine("7) Tilt Is relative to horizontal (0 Is horizontal).  If tilt Is entered, then the height Is adjusted accordinglyy in the calculations.", Nothing, Windows.HorizontalAlignment.Left, 12, General.HTMLFontStyle.Regular)
		output.AddLine("8) Projection = The distance from OD Of stack To End Of nozzle (Along Centerline).", Nothing, Windows.HorizontalAlignment.Left, 12, General.HTMLFontStyle.Regular)
		output.AddBlank()
		output.AddLine("Breech analysis is performed by calculating the red-uced properties of the cylindrical shell with the opening due to the cutout/breech.", Nothing, Windows.HorizontalAlignment.Left, 12, General.HTMLFontStyle.Regular)
		output.AddLine("The nozzle neck Is Not considered In the analysis, to do so would require a finite element analysis. ", Nothing, Windows.HorizontalAlignment.Left, 12, General.HTMLFontStyle.Regular)
		output.AddLine("The section properties are calculated With the breech, And any stiffener area that Is entered Is also considered.", Nothing, Windows.HorizontalAlignment.Left, 12, General.HTMLFontStyle.Regular)
		output.AddLine("The stiffener Is referring To a vertical stiffener Or repad On Each side Of the opening.", Nothing, Windows.HorizontalAlignment.Left, 12, General.HTMLFontStyle.Regular)
		output.AddLine("Full Or Partial stiffening rings are also often recommended, refer To CICIND Commentary 5 For more guidance.", Nothing, Windows.HorizontalAlignment.Left, 12, General.HTMLFontStyle.Regular)
		output.AddLine("If the vertical stiffener Is a beam (Angle, I beam, Channel, flat bar, etc..) Then enter the cross sectional area Of one stiffener On one side only.", Nothing, Windows.HorizontalAlignment.Left, 12, General.HTMLFontStyle.Regular)
		output.AddLine("If a reinforcement pad Is used, then the cross sectional area of the repad on one side of opening Is used.", Nothing, Windows.HorizontalAlignment.Left, 12, General.HTMLFontStyle.Regular)
		' The collection is returned through its With method, not directly.
		Return output.With()
	End Function


End Class
