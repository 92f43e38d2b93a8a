' Builds WRC 537 local stress results for an attachment on a cylinder and checks them against an
' allowable. The class is a list of ClsWRC_Stress entries, each holding one stress type, load
' type, component, figure, location, Y, beta and stress. AddAllLocs fills the list, and
' Consolidate can merge repeated entries. Reading StressMax groups the entries into
' circumferential, longitudinal and shear tables, sums each table per location, and combines the
' three sums into a stress intensity at each of the eight locations. UnityRatio, Result, Output
' and ParameterCol all start from StressMax, so each read rebuilds every table.
Imports ZalsaDex.Reports.Add
Imports ZalsaDex.Units

Namespace NameSpaceWRC

	<Serializable>
	Partial Public Class ClsWRC_Stress_Collection
		Inherits List(Of ClsWRC_Stress)
		Implements IStressCheck

		''' <summary>
		''' Appears in the title of every table that StressMax builds.
		''' </summary>
		Private Description As String = ""
		''' <summary>
		''' Passed to each ClsTableData that StressMax creates. Output overwrites it before it
		''' builds anything.
		''' </summary>
		Private TOCLevel As Integer = 0
		''' <summary>
		''' The divisor of the unity ratio. The constructor with arguments sets it; the
		''' parameterless one leaves it unset.
		''' </summary>
		Public Property StressAllow As Units.Stress

		''' <summary>
		''' Leaves Description empty, TOCLevel at 0 and StressAllow unset. Consolidate uses this
		''' form for its scratch copy.
		''' </summary>
		Public Sub New()
		End Sub

		Public Sub New(_Description As String, _TOCLevel As Integer, _StressAllow As Units.Stress)
			Description = _Description
			TOCLevel = _TOCLevel
			StressAllow = _StressAllow
		End Sub

		''' <summary>
		''' Copies the same Y, beta and stress into one new entry per location in the group. AB and
		''' CD each add four entries (u and l at two points) and All adds eight. A group value with
		''' no Case arm adds nothing.
		''' </summary>
		Public Sub AddAllLocs(stressType As StressTypes, LoadType As LoadTypes, LocationGroup As LocationGroups, Component As Components, Figure As String, Beta As String, Y As Double, Stress As Double)
			' Stress Types - Shear, Longitudinal, Circumferential
			' Loadtype for local stress may be P, Mc, Ml, Mt, Vc, Vl
			' This adds the Component at each Location of the Location Group

			Dim Locs As New List(Of Locations)
			Select Case LocationGroup
				Case LocationGroups.AB
					Locs.Add(Locations.Au)
					Locs.Add(Locations.Al)
					Locs.Add(Locations.Bu)
					Locs.Add(Locations.Bl)
				Case LocationGroups.CD
					Locs.Add(Locations.Cu)
					Locs.Add(Locations.Cl)
					Locs.Add(Locations.Du)
					Locs.Add(Locations.Dl)
				Case LocationGroups.All
					Locs.Add(Locations.Au)
					Locs.Add(Locations.Al)
					Locs.Add(Locations.Bu)
					Locs.Add(Locations.Bl)
					Locs.Add(Locations.Cu)
					Locs.Add(Locations.Cl)
					Locs.Add(Locations.Du)
					Locs.Add(Locations.Dl)
			End Select
			For Each Location In Locs
				Me.Add(New ClsWRC_Stress(stressType, LoadType, Location, Component, Figure, Beta, Y, Stress))
			Next
		End Sub

		''' <summary>
		''' The first entry matching all four keys wins, and its stress is returned through the
		''' function name. If no entry matches, the result is 0, so a missing location reads the
		''' same as a zero stress.
		''' </summary>
		Public Function Stress_at_Loc(LoadType As LoadTypes, StressType As StressTypes, Figure As String, Location As Locations) As Double
			Dim bFind As Boolean = False
			For Each item As ClsWRC_Stress In Me
				With item
					If .StressType = StressType AndAlso .LoadType = LoadType AndAlso .Figure = Figure AndAlso .Location = Location Then
						Stress_at_Loc = .Stress
						bFind = True
						Exit For
					End If
				End With
			Next
			If Not bFind Then Return 0
		End Function
		''' <summary>
		''' Matches on load type, stress type and figure only, so it returns the Y of the first such
		''' entry at whatever location it sits. AddAllLocs gives every location of a group the same
		''' Y. Returns 0 when nothing matches.
		''' </summary>
		Public Function Y_at_Loc(LoadType As LoadTypes, StressType As StressTypes, Figure As String) As Double
			Dim bFind As Boolean = False

			For Each item As ClsWRC_Stress In Me
				With item
					If .StressType = StressType AndAlso .LoadType = LoadType AndAlso .Figure = Figure Then
						Y_at_Loc = .Y
						bFind = True
						Exit For
					End If
				End With
			Next
			If Not bFind Then Return 0
		End Function
		''' <summary>
		''' Matches on component rather than figure and returns the first such entry's beta, or 0
		''' when nothing matches.
		''' </summary>
		Public Function Beta_at_Loc(LoadType As LoadTypes, StressType As StressTypes, Component As Components) As Double
			Dim bFind As Boolean = False
			For Each item As ClsWRC_Stress In Me
				With item
					If .StressType = StressType AndAlso .LoadType = LoadType AndAlso .Component = Component Then
						Beta_at_Loc = .Beta
						bFind = True
						Exit For
					End If
				End With
			Next
			If Not bFind Then Return 0
		End Function
		''' <summary>
		''' Returns the eight location names as strings, in the order A, B, C, D with u before l.
		''' </summary>
		Private Function List_Locs() As List(Of Object)
			Dim IList As New List(Of Object)
			With IList
				.Add(Locations.Au.ToString)
				.Add(Locations.Al.ToString)
				.Add(Locations.Bu.ToString)
				.Add(Locations.Bl.ToString)
				.Add(Locations.Cu.ToString)
				.Add(Locations.Cl.ToString)
				.Add(Locations.Du.ToString)
				.Add(Locations.Dl.ToString)
			End With
			Return IList
		End Function
		''' <summary>
		''' Lists each distinct load type in order of first appearance in the collection. StressMax
		''' splits loadings by position in this list, so the order in which entries were added
		''' decides which loadings count as normal and which count as shear.
		''' </summary>
		Private Function List_Loadings() As List(Of LoadTypes)
			Dim IList As New List(Of LoadTypes)
			For n = 0 To Count - 1
				Dim loadtype = Item(n).LoadType
				If Not IList.Contains(loadtype) Then IList.Add(loadtype)
			Next
			Return IList
		End Function
		''' <summary>
		''' Lists each distinct stress type in order of first appearance.
		''' </summary>
		Private Function List_StressType() As List(Of StressTypes)
			Dim IList As New List(Of StressTypes)
			For n = 0 To Count - 1
				Dim StressType = Item(n).StressType
				If Not IList.Contains(StressType) Then IList.Add(StressType)
			Next
			Return IList
		End Function
		''' <summary>
		''' Lists the distinct figures among the entries that pass the load-type and stress-type
		''' predicate given to Filtered, in first-seen order.
		''' </summary>
		Private Function List_Figures(LoadType As LoadTypes, StressType As StressTypes) As List(Of String)
			Dim IList As New List(Of String)
			For Each item As ClsWRC_Stress In Me.Filtered(Function(x As ClsWRC_Stress) (x.LoadType = LoadType AndAlso x.StressType = StressType))
				Dim Figure = item.Figure
				If Not IList.Contains(Figure) Then IList.Add(Figure)
			Next
			Return IList
		End Function
		''' <summary>
		''' Merges entries that share stress type, component and location. The later entry's stress
		''' is added into the earlier one and its index is marked as a duplicate. Load type and
		''' figure are not compared. For example, matching entries at indices 0, 2 and 5 with 1.5,
		''' 2.0 and -0.5 leave index 0 holding 3.0, and indices 2 and 5 are dropped.
		''' </summary>
		Public Sub Consolidate()
			Dim bDupFound As Boolean = False
			Dim Duplicates As New List(Of Integer)
			For iMe = 0 To Me.Count - 1
				' An index already merged into an earlier entry is never used as a base itself, so
				' each value is counted only once.
				If Duplicates.Contains(iMe) Then Continue For
				Dim myStressA = Me(iMe)
				For iNext = iMe + 1 To Me.Count - 1
					Dim myStressB = Me(iNext)
					If Not Duplicates.Contains(iNext) And myStressA.StressType = myStressB.StressType And myStressA.Component = myStressB.Component And myStressA.Location = myStressB.Location Then
						myStressA.Stress += myStressB.Stress
						Duplicates.Add(iNext)
						bDupFound = True
					End If
				Next
			Next
			' Copies the list aside before Clear, because the duplicate indices refer to positions
			' in the old order. It then re-adds clones of the kept entries in their original
			' order.
			If bDupFound Then
				Dim Temp As New ClsWRC_Stress_Collection
				Temp.AddRange(Me)
				Me.Clear()
				For iTemp = 0 To Temp.Count - 1
					If Not Duplicates.Contains(iTemp) Then
						Me.Add(Temp(iTemp).Clone)
					End If
				Next
			End If
		End Sub

		''' <summary>
		''' Builds one table per stress row, then a combined table, and returns the largest combined
		''' intensity among the eight locations as a ksi value. The tables are attached to the
		''' returned value as OutputPre. Nothing is cached, so every read repeats all of this work.
		''' </summary>
		Public ReadOnly Property StressMax() As Units.Stress
			Get
				' The order matters: index 0 feeds the circumferential totals, 1 the longitudinal
				' totals and 2 the shear totals.
				Dim StressRows As New List(Of String) From {"Circumferential", "Longitudinal", "Shear"}

				Dim LoadingsList = List_Loadings()
				Dim StressTypeList = List_StressType()

				' Each of these lists receives exactly one value, the TOTAL row of its stress row.
				' That is why the combined step reads element 0.
				Dim StressTotal_Cir_AuA As New List(Of Double)
				Dim StressTotal_Cir_AlA As New List(Of Double)
				Dim StressTotal_Cir_BuA As New List(Of Double)
				Dim StressTotal_Cir_BlA As New List(Of Double)
				Dim StressTotal_Cir_CuA As New List(Of Double)
				Dim StressTotal_Cir_ClA As New List(Of Double)
				Dim StressTotal_Cir_DuA As New List(Of Double)
				Dim StressTotal_Cir_DlA As New List(Of Double)

				Dim StressTotal_Long_AuA As New List(Of Double)
				Dim StressTotal_Long_AlA As New List(Of Double)
				Dim StressTotal_Long_BuA As New List(Of Double)
				Dim StressTotal_Long_BlA As New List(Of Double)
				Dim StressTotal_Long_CuA As New List(Of Double)
				Dim StressTotal_Long_ClA As New List(Of Double)
				Dim StressTotal_Long_DuA As New List(Of Double)
				Dim StressTotal_Long_DlA As New List(Of Double)

				Dim StressTotal_Shear_AuA As New List(Of Double)
				Dim StressTotal_Shear_AlA As New List(Of Double)
				Dim StressTotal_Shear_BuA As New List(Of Double)
				Dim StressTotal_Shear_BlA As New List(Of Double)
				Dim StressTotal_Shear_CuA As New List(Of Double)
				Dim StressTotal_Shear_ClA As New List(Of Double)
				Dim StressTotal_Shear_DuA As New List(Of Double)
				Dim StressTotal_Shear_DlA As New List(Of Double)

				' Collects every table built below. It is handed to the result through OutputPre.
				Dim oP As New ClsOutput_Collection

				' Legend entries for the table notes. Only the shear and longitudinal tables print
				' them.
				Dim pCir As Parameter = New Parameter(Components.Np.ToString1, "Circumferential Membrane")
				Dim pLong As Parameter = New Parameter(Components.Nx.ToString1, "Longitudinal Membrane")
				Dim pCircB As Parameter = New Parameter(Components.Mp.ToString1, "Circumferential Bending")
				Dim pLongB As Parameter = New Parameter(Components.Mx.ToString1, "Longitudinal Bending")
				Dim pShearB As Parameter = New Parameter(Components.Txp.ToString1, "Shear Stress")
				Dim pP As Parameter = New Parameter(LoadTypes.P.ToString1, "Axial Load")
				Dim pMc As Parameter = New Parameter(LoadTypes.Mc.ToString1, "Circumferential Moment")
				Dim pMl As Parameter = New Parameter(LoadTypes.Ml.ToString1, "Longitudinal Moment")
				Dim pMt As Parameter = New Parameter(LoadTypes.Mt.ToString1, "Torsion")
				Dim pVc As Parameter = New Parameter(LoadTypes.Vc.ToString1, "Circumferential Shear")
				Dim pVl As Parameter = New Parameter(LoadTypes.Vl.ToString1, "Longitudinal Shear")
				Dim pAB As Parameter = New Parameter("A & B", "Attachment to Cyl Longitudinal Intersection")
				Dim pCD As Parameter = New Parameter("C & D", "Attachment to Cyl Circumferential Intersection")
				Dim plU As Parameter = New Parameter("u", "Subscript denoting Outside of Cylinder")
				Dim plL As Parameter = New Parameter("l", "Subscript denoting Inside of Cylinder")
				Dim pY As Parameter = New Parameter("Y", "Value obtained from Figure with Factors")
				Dim pFigure As Parameter = New Parameter("Figure", "Figure from WRC 537")
				Dim pBeta As Parameter = New Parameter("β", $"Geometric Parameter per WRC 537 {Ref.Sec}4.2")

				For StressTypeIndex = 0 To StressRows.Count - 1
					Dim StressName = StressRows(StressTypeIndex)
					Dim PrintList = New List(Of Object)
					Dim StressNameList = New List(Of Object)
					Dim FigurerList = New List(Of Object)
					Dim TypeList = New List(Of Object)
					Dim YList = New List(Of Object)
					Dim BetaList = New List(Of Object)
					Dim StressList_A1 = New List(Of Double)
					Dim StressList_A2 = New List(Of Double)
					Dim StressList_B1 = New List(Of Double)
					Dim StressList_B2 = New List(Of Double)
					Dim StressList_C1 = New List(Of Double)
					Dim StressList_C2 = New List(Of Double)
					Dim StressList_D1 = New List(Of Double)
					Dim StressList_D2 = New List(Of Double)

					' Each row name is tested against its upper-case form, so "Shear" and
					' "Longitudinal" select the column and note layout.
					Dim bShear As Boolean = UCase(StressName).Contains("SHEAR")
					Dim bLongitudial As Boolean = UCase(StressName).Contains("LONGITUDINAL")

					' Normal rows read loadings at positions 0 to 2, and the shear row reads from
					' position 3 to the end. LoadingsList therefore needs at least three distinct
					' load types, or indexing position 2 fails.
					Dim StartValue, StopValue As Integer
					If bShear Then
						StartValue = 3                  '  Shear stresses come from the loadings after the first three
						StopValue = LoadingsList.Count - 1
					Else
						StartValue = 0
						StopValue = 2                   '  Normal stresses come from the first three loadings
					End If

					For LoadingsIndex = StartValue To StopValue
						Dim LoadingName = LoadingsList(LoadingsIndex)

						For StressTypeIndex2 = 0 To StressTypeList.Count - 1
							Dim theStressType = StressTypeList(StressTypeIndex2)

							' Each figure found for this loading and stress type becomes one table
							' row.
							For Each Figure In List_Figures(LoadingName, theStressType)
								' A match always exists, because the figure came from the same
								' load-type and stress-type filter. The row's component is taken
								' from the first such entry.
								Dim Component = System.Linq.Enumerable.FirstOrDefault(Me, Function(x As ClsWRC_Stress) (x.LoadType = LoadingName AndAlso x.StressType = theStressType AndAlso x.Figure = Figure)).Component

								' A stress type joins this row's table only when its name contains
								' the row name, ignoring case.
								If UCase(theStressType.ToString).Contains(UCase(StressName)) Then

									PrintList.Add(LoadingName.ToString1)
									FigurerList.Add(Figure)
									BetaList.Add(Beta_at_Loc(LoadingName, theStressType, Component))
									TypeList.Add(Component.ToString1)
									YList.Add(Y_at_Loc(LoadingName, theStressType, Figure))

									' Each row reads the stress at all eight locations. A location
									' with no entry contributes 0.
									StressList_A1.Add(Stress_at_Loc(LoadingName, theStressType, Figure, Locations.Au))
									StressList_A2.Add(Stress_at_Loc(LoadingName, theStressType, Figure, Locations.Al))
									StressList_B1.Add(Stress_at_Loc(LoadingName, theStressType, Figure, Locations.Bu))
									StressList_B2.Add(Stress_at_Loc(LoadingName, theStressType, Figure, Locations.Bl))
									StressList_C1.Add(Stress_at_Loc(LoadingName, theStressType, Figure, Locations.Cu))
									StressList_C2.Add(Stress_at_Loc(LoadingName, theStressType, Figure, Locations.Cl))
									StressList_D1.Add(Stress_at_Loc(LoadingName, theStressType, Figure, Locations.Du))
									StressList_D2.Add(Stress_at_Loc(LoadingName, theStressType, Figure, Locations.Dl))
								End If
							Next
						Next
					Next
					' Appends the TOTAL row. Each location list gets the sum of the rows above it,
					' and BetaList gets a blank cell for it.
					PrintList.Add("TOTAL")
					StressNameList.Add(StressName)
					BetaList.Add("")
					StressList_A1.Add(StressList_A1.Sum)
					StressList_A2.Add(StressList_A2.Sum)
					StressList_B1.Add(StressList_B1.Sum)
					StressList_B2.Add(StressList_B2.Sum)
					StressList_C1.Add(StressList_C1.Sum)
					StressList_C2.Add(StressList_C2.Sum)
					StressList_D1.Add(StressList_D1.Sum)
					StressList_D2.Add(StressList_D2.Sum)

					' Saves the just-added TOTAL value of each location into the total lists of
					' this stress row.
					If StressTypeIndex = 0 Then
						StressTotal_Cir_AuA.Add(StressList_A1(StressList_A1.Count - 1))
						StressTotal_Cir_AlA.Add(StressList_A2(StressList_A2.Count - 1))
						StressTotal_Cir_BuA.Add(StressList_B1(StressList_B1.Count - 1))
						StressTotal_Cir_BlA.Add(StressList_B2(StressList_B2.Count - 1))
						StressTotal_Cir_CuA.Add(StressList_C1(StressList_C1.Count - 1))
						StressTotal_Cir_ClA.Add(StressList_C2(StressList_C2.Count - 1))
						StressTotal_Cir_DuA.Add(StressList_D1(StressList_D1.Count - 1))
						StressTotal_Cir_DlA.Add(StressList_D2(StressList_D2.Count - 1))
					ElseIf StressTypeIndex = 1 Then
						StressTotal_Long_AuA.Add(StressList_A1(StressList_A1.Count - 1))
						StressTotal_Long_AlA.Add(StressList_A2(StressList_A2.Count - 1))
						StressTotal_Long_BuA.Add(StressList_B1(StressList_B1.Count - 1))
						StressTotal_Long_BlA.Add(StressList_B2(StressList_B2.Count - 1))
						StressTotal_Long_CuA.Add(StressList_C1(StressList_C1.Count - 1))
						StressTotal_Long_ClA.Add(StressList_C2(StressList_C2.Count - 1))
						StressTotal_Long_DuA.Add(StressList_D1(StressList_D1.Count - 1))
						StressTotal_Long_DlA.Add(StressList_D2(StressList_D2.Count - 1))
					Else
						StressTotal_Shear_AuA.Add(StressList_A1(StressList_A1.Count - 1))
						StressTotal_Shear_AlA.Add(StressList_A2(StressList_A2.Count - 1))
						StressTotal_Shear_BuA.Add(StressList_B1(StressList_B1.Count - 1))
						StressTotal_Shear_BlA.Add(StressList_B2(StressList_B2.Count - 1))
						StressTotal_Shear_CuA.Add(StressList_C1(StressList_C1.Count - 1))
						StressTotal_Shear_ClA.Add(StressList_C2(StressList_C2.Count - 1))
						StressTotal_Shear_DuA.Add(StressList_D1(StressList_D1.Count - 1))
						StressTotal_Shear_DlA.Add(StressList_D2(StressList_D2.Count - 1))
					End If

					' The Figure column and the Y and β columns are left out of the shear table.
					' Load, Type and the eight stress columns always appear.
					With New ClsTableData(Me, TOCLevel, $"Local Stress per WRC 537: {Description} - {StressName} Stress", Nothing, "", True, True, True)

						.Cols.AddCol("Load", "", Unit.String, 1, 1, PrintList)
						If bShear = False Then
							.Cols.AddCol("Figure", "", Unit.String, 1, 0, FigurerList)
						End If
						.Cols.AddCol("Type", "", Unit.String, 1, 0, TypeList)
						.Cols.AddDivider(PrintList.Count)

						If bShear = False Then
							.Cols.AddCol("Y", "", Unit.None.Places4, 2, 1, YList)
							.Cols.AddCol("β", "", Unit.None.Places4, 2, 1, BetaList)
							.Cols.AddDivider(PrintList.Count)
						End If

						.Cols.AddDouble(Loc_Au, "", Unit.Stress.Ksi_Mpa.Places2, StressList_A1)
						.Cols.AddDouble(Loc_Al, "", Unit.Stress.Ksi_Mpa.Places2, StressList_A2)
						.Cols.AddDouble(Loc_Bu, "", Unit.Stress.Ksi_Mpa.Places2, StressList_B1)
						.Cols.AddDouble(Loc_Bl, "", Unit.Stress.Ksi_Mpa.Places2, StressList_B2)
						.Cols.AddDivider(PrintList.Count)
						.Cols.AddDouble(Loc_Cu, "", Unit.Stress.Ksi_Mpa.Places2, StressList_C1)
						.Cols.AddDouble(Loc_Cl, "", Unit.Stress.Ksi_Mpa.Places2, StressList_C2)
						.Cols.AddDouble(Loc_Du, "", Unit.Stress.Ksi_Mpa.Places2, StressList_D1)
						.Cols.AddDouble(Loc_Dl, "", Unit.Stress.Ksi_Mpa.Places2, StressList_D2)
						' The shear table gets the shear legend and the longitudinal table gets
						' the full legend. The circumferential table has no notes.
						If bShear Then
							.Notes.Add2Col(pShearB, pVc, pVl, pMt)
						ElseIf bLongitudial Then
							.Notes.Add2Col(pFigure, pY, pCir, pCircB, pLong, pLongB, pP, pMc, pMl, pBeta, pAB, pCD, plU, plL)
						End If

						oP.Add(.Output(Nothing, True))
					End With
				Next

				' Each list ends up with four rows in TotalList order: circumferential,
				' longitudinal, shear and combined intensity.
				Dim StressCombined_AuA As New List(Of Double)
				Dim StressCombined_AlA As New List(Of Double)
				Dim StressCombined_BuA As New List(Of Double)
				Dim StressCombined_BlA As New List(Of Double)
				Dim StressCombined_CuA As New List(Of Double)
				Dim StressCombined_ClA As New List(Of Double)
				Dim StressCombined_DuA As New List(Of Double)
				Dim StressCombined_DlA As New List(Of Double)

				Dim sCir = Html.Subscript("S", "c")
				Dim sLong = Html.Subscript("S", "l")
				Dim sShear = Html.Subscript("S", "s")

				Dim TotalList = New List(Of Object) From {$"Total Circumferential ({sCir})"}
				StressCombined_AuA.Add(StressTotal_Cir_AuA(0))
				StressCombined_AlA.Add(StressTotal_Cir_AlA(0))
				StressCombined_BuA.Add(StressTotal_Cir_BuA(0))
				StressCombined_BlA.Add(StressTotal_Cir_BlA(0))
				StressCombined_CuA.Add(StressTotal_Cir_CuA(0))
				StressCombined_ClA.Add(StressTotal_Cir_ClA(0))
				StressCombined_DuA.Add(StressTotal_Cir_DuA(0))
				StressCombined_DlA.Add(StressTotal_Cir_DlA(0))

				TotalList.Add($"Total Longitudinal ({sLong})")
				StressCombined_AuA.Add(StressTotal_Long_AuA(0))
				StressCombined_AlA.Add(StressTotal_Long_AlA(0))
				StressCombined_BuA.Add(StressTotal_Long_BuA(0))
				StressCombined_BlA.Add(StressTotal_Long_BlA(0))
				StressCombined_CuA.Add(StressTotal_Long_CuA(0))
				StressCombined_ClA.Add(StressTotal_Long_ClA(0))
				StressCombined_DuA.Add(StressTotal_Long_DuA(0))
				StressCombined_DlA.Add(StressTotal_Long_DlA(0))

				TotalList.Add($"Total Shear ({sShear})")
				StressCombined_AuA.Add(StressTotal_Shear_AuA(0))
				StressCombined_AlA.Add(StressTotal_Shear_AlA(0))
				StressCombined_BuA.Add(StressTotal_Shear_BuA(0))
				StressCombined_BlA.Add(StressTotal_Shear_BlA(0))
				StressCombined_CuA.Add(StressTotal_Shear_CuA(0))
				StressCombined_ClA.Add(StressTotal_Shear_ClA(0))
				StressCombined_DuA.Add(StressTotal_Shear_DuA(0))
				StressCombined_DlA.Add(StressTotal_Shear_DlA(0))

				' The fourth row combines the three totals at each location through
				' Combined_Stress_Intensity.
				TotalList.Add("Combined Intensity")
				StressCombined_AuA.Add(Combined_Stress_Intensity(StressTotal_Cir_AuA(0), StressTotal_Long_AuA(0), StressTotal_Shear_AuA(0)))
				StressCombined_AlA.Add(Combined_Stress_Intensity(StressTotal_Cir_AlA(0), StressTotal_Long_AlA(0), StressTotal_Shear_AlA(0)))
				StressCombined_BuA.Add(Combined_Stress_Intensity(StressTotal_Cir_BuA(0), StressTotal_Long_BuA(0), StressTotal_Shear_BuA(0)))
				StressCombined_BlA.Add(Combined_Stress_Intensity(StressTotal_Cir_BlA(0), StressTotal_Long_BlA(0), StressTotal_Shear_BlA(0)))
				StressCombined_CuA.Add(Combined_Stress_Intensity(StressTotal_Cir_CuA(0), StressTotal_Long_CuA(0), StressTotal_Shear_CuA(0)))
				StressCombined_ClA.Add(Combined_Stress_Intensity(StressTotal_Cir_ClA(0), StressTotal_Long_ClA(0), StressTotal_Shear_ClA(0)))
				StressCombined_DuA.Add(Combined_Stress_Intensity(StressTotal_Cir_DuA(0), StressTotal_Long_DuA(0), StressTotal_Shear_DuA(0)))
				StressCombined_DlA.Add(Combined_Stress_Intensity(StressTotal_Cir_DlA(0), StressTotal_Long_DlA(0), StressTotal_Shear_DlA(0)))

				With New ClsTableData(Me, TOCLevel, $"Local Stress per WRC 537: {Description} - Combined Stress Intensity", Nothing, "", True, True, True)
					.Cols.AddCol("Description", "", Unit.String, 0, 1, TotalList)
					.Cols.AddDouble(Loc_Au, "", Unit.Stress.Ksi_Mpa.Places2, StressCombined_AuA)
					.Cols.AddDouble(Loc_Al, "", Unit.Stress.Ksi_Mpa.Places2, StressCombined_AlA)
					.Cols.AddDouble(Loc_Bu, "", Unit.Stress.Ksi_Mpa.Places2, StressCombined_BuA)
					.Cols.AddDouble(Loc_Bl, "", Unit.Stress.Ksi_Mpa.Places2, StressCombined_BlA)
					.Cols.AddDouble(Loc_Cu, "", Unit.Stress.Ksi_Mpa.Places2, StressCombined_CuA)
					.Cols.AddDouble(Loc_Cl, "", Unit.Stress.Ksi_Mpa.Places2, StressCombined_ClA)
					.Cols.AddDouble(Loc_Du, "", Unit.Stress.Ksi_Mpa.Places2, StressCombined_DuA)
					.Cols.AddDouble(Loc_Dl, "", Unit.Stress.Ksi_Mpa.Places2, StressCombined_DlA)

					' These notes print the formula that Combined_Stress_Intensity evaluates, in
					' HTML with subscripts.
					.Notes.AddLine($"{sCir} & {sLong} Same sign: S = 0.5•[{sCir}+{sLong}+/-(({sCir}-{sLong})" & Squared("") & $"+4•{Squared(sShear)}){SquareRoot("")}] -OR- [({sCir}-{sLong})" & Squared("") & $"+4•{Squared(sShear)}]{SquareRoot("")}")
					.Notes.AddLine($"{sShear}=0: S = Max(|{sCir}|, |{sLong}| or |{sCir}-{sLong}|)")
					.Notes.AddLine($"{sCir} & {sLong} Different Signs: S = [({sCir}-{sLong})" & Squared("") & $"+4•{Squared(sShear)}]{SquareRoot("")}")
					'S = .5•[Sc + Sl +/-((Sc-Sl)^2+4•Ss^2)^.5] -OR- [(Sc-Sl)^2+4•Ss^2]^.5
					oP.Add(.Output(Nothing, True))
				End With

				' Takes the last row, the combined intensity, of every location. The index comes
				' from the Au list, and all eight lists hold four items.
				Dim StressCombined_MaxList As New List(Of Double) From {
				   StressCombined_AuA(StressCombined_AuA.Count - 1),
				   StressCombined_AlA(StressCombined_AuA.Count - 1),
				   StressCombined_BuA(StressCombined_AuA.Count - 1),
				   StressCombined_BlA(StressCombined_AuA.Count - 1),
				   StressCombined_CuA(StressCombined_AuA.Count - 1),
				   StressCombined_ClA(StressCombined_AuA.Count - 1),
				   StressCombined_DuA(StressCombined_AuA.Count - 1),
				   StressCombined_DlA(StressCombined_AuA.Count - 1)
				}
				' Picks the largest of the eight signed intensities. Combined_Stress_Intensity
				' returns only absolute values, so none is negative.
				Dim StressCombined_MaxForce As Double = StressCombined_MaxList.Max

				' The double is wrapped as ksi through Stress.From.KSI. The tables built above are
				' carried along through OutputPre.
				Dim StressMaxValue As New Stress(Me, Html.Subscript("σ", "max"), "Max Combined Stress Intensity", Nothing, Sign.Signed, "StressMax")
				StressMaxValue.SetDefaultValue = Stress.From.KSI(StressCombined_MaxForce)
				StressMaxValue.OutputPre = oP
				Return StressMaxValue
			End Get
		End Property
		''' <summary>
		''' Returns the largest absolute value among the principal-stress combinations of the
		''' circumferential stress Sp, the longitudinal stress Sx and the shear stress t.
		''' </summary>
		Private Function Combined_Stress_Intensity(ByVal Sp As Double, ByVal Sx As Double, ByVal t As Double) As Double

			' When IsZero treats the shear as zero within 0.0001, the result is max(|Sp|, |Sx|,
			' |Sp−Sx|). For example, Sp=10 and Sx=−4 give max(10, 4, 14) = 14.
			If t.IsZero(0.0001) Then
				Dim TempA As Double = Math.Abs(Sp)
				Dim TempB As Double = Math.Abs(Sx)
				Dim TempC As Double = Math.Abs(Sp - Sx)
				Return {TempA, TempB, TempC}.Max
			Else
				' Temp2 is sqrt((Sp−Sx)²+4t²). For Sp=10, Sx=4 and t=4 it is sqrt(36+64) = 10.
				' TempA is 0.5·(14+10) = 12, TempB is 0.5·(14−10) = 2 and TempC is 10, so the
				' result is 12.
				Dim Temp2 As Double = (((Sp - Sx) ^ 2 + (4 * (t ^ 2))) ^ (1 / 2))
				Dim TempA As Double = Math.Abs(0.5 * (Sp + Sx + Temp2))
				Dim TempB As Double = Math.Abs(0.5 * (Sp + Sx - Temp2))
				Dim TempC As Double = Math.Abs(((Sp - Sx) ^ 2 + (4 * (t ^ 2))) ^ (1 / 2))
				Return {TempA, TempB, TempC}.Max
			End If

		End Function
		''' <summary>
		''' Divides StressMax by StressAllow, both in psi, and rounds through Places3. StressMax is
		''' read twice here, once for the description text and once for the value, so the tables are
		''' rebuilt twice.
		''' </summary>
		Public ReadOnly Property UnityRatio() As Unity Implements IStressCheck.UnityRatio
			Get
				Dim UnityValue As New Unity(Me, Html.Subscript("UR", "wrc"), $"Unity Stress Ratio: {StressMax}/{StressAllow}", Nothing, Sign.Signed, "UnityRatio")
				UnityValue.SetDefaultValue = Unity.From.Places3(StressMax.PSI / StressAllow.PSI)
				Return UnityValue
			End Get
		End Property
		''' <summary>
		''' A ratio of exactly 1 passes; only values above 1 fail.
		''' </summary>
		Public Function Result() As String Implements IStressCheck.Result
			If UnityRatio.Value > 1 Then Return "FAIL" Else Return "PASS"
		End Function
		''' <summary>
		''' TOCLevel is set first so the tables built by StressMax use the new level. The output
		''' order is maximum stress, then allowable, then unity ratio.
		''' </summary>
		Public Function Output(_TOCLevel As Integer) As ClsOutput_Collection Implements IStressCheck.Output
			TOCLevel = _TOCLevel
			With New ClsOutput_Collection
				.Add(StressMax())
				.Add(StressAllow())
				.Add(UnityRatio())
				Return .With()
			End With
		End Function
		''' <summary>
		''' Lists the maximum stress and the unity ratio. Each call to it rebuilds all the stress
		''' tables.
		''' </summary>
		Public Function ParameterCol() As Entries Implements IStressCheck.ParameterCol
			Dim MyList As New Entries
			MyList.Add(StressMax)
			MyList.Add(UnityRatio)
			Return MyList
		End Function
		Public ReadOnly Property Title() As String Implements IStressCheck.Title
		Public ReadOnly Property TOC() As String Implements IStressCheck.TOC
		Public Property Load() As ClsPtLoad Implements IStressCheck.Load
		Public Sub SetLoad(SetLoad As ClsPtLoad) Implements IStressCheck.SetLoad
			Load = SetLoad
		End Sub
		''' <summary>
		''' The stresses are not editable, so this always returns False.
		''' </summary>
		Public Function Edit() As Boolean Implements IStressCheck.Edit
			Return False
		End Function
	End Class
End Namespace
