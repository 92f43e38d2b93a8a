<Serializable> Public Class ClsActual_AISC360_16
	Property ElBot As Double = 0
	Property Shear As Double = 0
	Property Mr As Double = 0										'This is flexural
	Property Pr As Double = 0										'This is axial
	Property Pc As Double											'Pallow (combine the r and c in the prior version)
	Property Pcc As Double
	Property Pct As Double
	Property Mc As Double											'Mallow
	Property UR As Double = 0	  									'Unity ratio
	Property LoadNum As Integer

	'Methods----------------------------------------------------------------------------------------------
	Public Function WorstRatio(Optional ByRef Controlling_Case As String = Nothing) As Double
		Dim ratio As Double = Me.UR
		' This always matches because ratio is UR. The label is written only when the caller
		' passes a non-Nothing string.
		Select Case ratio
			Case Me.UR : If Controlling_Case IsNot Nothing Then Controlling_Case = "Bending and Axial"
		End Select
		Return ratio
	End Function
	Public Function Controlling_Case() As String
		' Starts as "" rather than Nothing so WorstRatio fills in the label. Passing Nothing
		' would return Nothing.
		Dim bubba As String = ""
		Dim myDoub As Double = Me.WorstRatio(bubba)
		Return bubba
	End Function
	Public Function Result() As String
		' Nothing tells WorstRatio to skip the label, since only the ratio is needed here.
		Dim bubba As String = Nothing
		Dim myDouble As Double = Me.WorstRatio(bubba)
		' A ratio of exactly 1 still passes. Only values above 1 fail.
		If myDouble > 1 Then
			Return "FAIL"
		Else
			Return "PASS"
		End If

	End Function


End Class

<Serializable> Public Class ClsActual_AISC360_16_Collection
	Inherits List(Of ClsActual_AISC360_16)

	Sub CreateBlanks(NumEntries As Integer)
		' Any earlier entries are discarded. A NumEntries of zero or less leaves the list
		' empty.
		Me.Clear()
		For i = 0 To NumEntries - 1
			Dim myActStress360_16 As New ClsActual_AISC360_16
			Me.Add(myActStress360_16)
		Next
	End Sub
	Sub SetItem(ActStress As ClsActual_AISC360_16, Index As Integer)
		' Index must already exist, so call CreateBlanks first. Otherwise this throws
		' ArgumentOutOfRangeException.
		Me(Index) = ActStress
	End Sub

	Function List_fa(RisElems As ClsRisElem_Collection, Corroded As Boolean) As List(Of Double)
		Dim fa As New List(Of Double)
		For i = 0 To Me.Count - 1
			' RisElems must hold at least Count elements in the same elevation order. A zero
			' area gives Infinity or NaN, not an exception.
			fa.Add(Me.Item(i).Pr / RisElems(i).Area(Corroded))
		Next
		Return fa
	End Function
	Function List_fb(RisElems As ClsRisElem_Collection, Corroded As Boolean) As List(Of Double)
		Dim fb As New List(Of Double)
		For i = 0 To Me.Count - 1
			' Same index pairing as List_fa. A zero section modulus gives Infinity or NaN.
			fb.Add(Me.Item(i).Mr / RisElems(i).SecMod(Corroded))
		Next
		Return fb
	End Function

	Function Result() As String
		Dim List As List(Of String) = Me.Select(Function(x) x.Result()).ToListOfString()
		Return List.ToResult()
	End Function
End Class

<Serializable> Public Class ClsAllow_AISC360_16
	Property Dt As Double
	Property EFy11 As Double
	Property EFy45 As Double
	Property EFy07 As Double
	Property EFy31 As Double
	Property Pnc As Double
	Property Pcc As Double
	Property Ae As Double
	Property Ag As Double
	Property Eqn_Comp As String
	Property Fe As Double
	Property Fcr As Double
	Property Fb_allow As Double
	Property Fa_allow As Double
	Property Mn_Yield As Double
	Property Mn_Local As Double
	Property Mn As Double
	Property Mc As Double
	Property Pnt As Double
	Property Pct As Double
	Property Pc As Double
	Property Classification As String
	Property Fcrb As Double
	Property Lc As Double
	Property Lcor As Double

End Class
<Serializable> Public Class ClsAllow_AISC360_16_Collection
	Inherits List(Of ClsAllow_AISC360_16)


End Class


<Serializable> Public Class ClsAllow_CICIND10
	Property AlphaN As Double
	Property AlphaB As Double
	Property Scr As Double
	Property Fk As Double
	Property Fyld As Double

End Class
<Serializable> Public Class ClsAllow_CICIND10_Collection
	Inherits List(Of ClsAllow_CICIND10)


End Class

'Original Stress definitions used in this class

'Stress Cases Equations---------------------------------------
'            Fa = Pu / Aoc								'fa = Pr / Area
'Case 1) ElBot=34.8-23.7-(20.7/2)          				'Carry Capacity Check: Moment of Inertia Method
'            ( Fb ) <= ( 0.6 * Fyld )								Fb = ((Mr / Rb) + Pr / Area) <= (0.6 * Fyld)
'Case 2) ElBot=34.8-23.7-(20.7/2)          				'Stability Check
'            ( Sqrt[ Fa^2 + Fb^2 ] ) <= ( S1 * Mu * Fyld )						S1 * Fk
'Case 3) ElBot=34.8-23.7-(20.7/2)          				'Biaxial Stress Check
'            ( Fx/(0.9*Fyld) ) + ( Fy/(0.9*Fyld) ) <= 1								(Tx+Tb)**2 + Ty**2 <= 0.9*Fyld

<Serializable> Public Class ClsActual_CICIND10
	'Methods------------------------------------------------------
	Function WorstRatio() As Double													'Thought: Look at flipping this algorithm.  This may make sense for CIC due to different failure modes tied to cases and actual stresses.  The same would not hold true for AASHTO.  Therefore, I would not need an AASHTO Cis Class, however,I would need an AASHTO All Class since the equations change.
		' Case1 to Case3 are already stored as ratios, so the largest one is the governing
		' check.
		Dim myList As New List(Of Double) From {Case1, Case2, Case3}					'Flipped the logic so I can simply load these values in as ratios.
		Dim worst = myList.Max()
		Return worst
	End Function
	Function Controlling_Case() As String
		Dim ratio As Double = Me.WorstRatio()
		' Exact Double equality works here because the ratio is one of these three values. On
		' a tie, the first listed case wins, so Carry Capacity outranks the others.
		Select Case ratio
			Case Case1 : Return "Carry Capacity"
			Case Case2 : Return "Stability"
			Case Case3 : Return "Biaxial Stress"
			Case Else : Return "Error"
		End Select
		Return "Error"
	End Function


	'Properties------------------------------------------------------
	Property ElBot As Double
	Property Shear As Double
	Property Moment As Double
	Property Vertical As Double
	Property Fn As Double							'OLD: Fa = Pu / Aoc						CICIND NEW: Fn = Pr / Area
	Property Fb As Double							'OLD: Fb = My * c / Ix or Mx * c / Iy	CICIND NEW: Fb = Mx * c / Iy + Pr / Area
	Property Fo As Double
	Property Fx As Double
	Property Fy As Double
	Property Tau As Double
	Property Alpha As Double
	Property Lambda As Double
	Property Sk As Double
	Property Case1 As Double                        'Stress Case 1) Carry Capacity Check
	Property Case2 As Double                        'Stress Case 2) Deflection Stability Check
	Property Case3 As Double                        'Stress Case 3) Biaxial Stress Check

End Class


<Serializable> Public Class ClsActual_CICIND10_Collection
	Inherits List(Of ClsActual_CICIND10)

	'Methods----------------------------------------------------------------

	Sub CreateBlanks(NumEntries As Integer)
		Me.Clear()
		For i = 0 To NumEntries - 1
			Dim myActStress As New ClsActual_CICIND10
			Me.Add(myActStress)
		Next
	End Sub
	Sub SetItem(ActStress As ClsActual_CICIND10, Index As Integer)
		' Index must already exist, so call CreateBlanks first.
		Me(Index) = ActStress
	End Sub
	Function List_fa() As List(Of Double)
		Dim fa As New List(Of Double)
		For i = 0 To Me.Count - 1
			Dim item = Me.Item(i)
			fa.Add(item.Fn)
		Next
		Return fa
	End Function
	Function List_fb() As List(Of Double)
		Dim fb As New List(Of Double)
		For i = 0 To Me.Count - 1
			Dim item = Me.Item(i)
			fb.Add(item.Fb)
		Next
		Return fb
	End Function

	Function Result() As String
		' The worst ratio of each entry is passed on, not a per-entry PASS or FAIL string as
		' in the AISC collection.
		Dim List As List(Of Double) = Me.Select(Function(x) x.WorstRatio()).ToListOfDouble()
		Return List.ToResult()
	End Function
End Class
