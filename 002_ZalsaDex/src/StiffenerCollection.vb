''' <summary>
''' A collection of Stiffener items shown as stiffening rings, with file input and output, a report
''' echo, and a derived "virtual" collection that also includes rings from reinforced breaches.
''' FileIO picks its direction from the global ReadOrWrite. Reading clears the collection and
''' rebuilds it. Writing either saves every ring or, during a lift extraction, saves clones cut to
''' the lift's elevation window and measured from its bottom. InputEcho builds its tables from the
''' virtual collection, and Edit opens a grid editor over the stored rings.
''' </summary>
<Serializable()> Public Class StiffenerCollection
	Inherits WPFNotificationsCollectionBase(Of Stiffener)
	Implements IUserInputs

	''' <summary>
	''' Used as button text, so it shows the current number of rings.
	''' </summary>
	Public ReadOnly Property ButtonText As String
		Get
			Return $"Quantity = {Count}"
		End Get
	End Property
	Property EntitiesChanged As Boolean = False
	Property Visible As Boolean = True

#Region "Methods"
#Region "FileIO"

	''' <summary>
	''' The keys are prefix_StiffRing_Count and prefix_StiffRing_{I}_ for each ring, so reading and
	''' writing must use the same prefix. Reading clears the collection first, so rings already held
	''' are not duplicated.
	''' </summary>
	Public Sub FileIO(ByVal prefix As String)
		If ReadOrWrite = "READ" Then
			Me.Clear()
		End If

		Dim s As String = prefix & "_"
		' Records which collection was actually written, so the viewport block at the end uses the
		' same indices as the ring blocks. During an extraction it becomes the trimmed list.
		Dim ViewportCol As StiffenerCollection = Me
		If ReadOrWrite = "WRITE" And LiftExtraction.Extract = False Then
			LineIO(s & "StiffRing_Count", Count)
			For I As Integer = 0 To Count - 1
				Dim item As Stiffener = Me(I)
				item.FileIO(prefix & $"_StiffRing_{I}_")
			Next
		ElseIf ReadOrWrite = "WRITE" And LiftExtraction.Extract = True Then
			Dim NewListStiff As New StiffenerCollection
			For Each stiff In Me
				Dim newList As New List(Of Double)

				For P As Integer = 0 To stiff.Elevations.Elevations.Count - 1
					Dim elevValue = stiff.Elevations.Elevations(P).Elevation
					' Elevations that ElevMatch pairs with Top or Bottom are moved onto that bound
					' before the inclusive range test.
					If ElevMatch(elevValue, LiftExtraction.Top) = True Then
						elevValue = LiftExtraction.Top
					End If
					If ElevMatch(elevValue, LiftExtraction.Bottom) = True Then
						elevValue = LiftExtraction.Bottom
					End If

					' With Bottom 10 and Top 30, an elevation of 25 is saved as 15 and an
					' elevation of 35 is dropped.
					If elevValue >= LiftExtraction.Bottom And elevValue <= LiftExtraction.Top Then
						newList.Add(elevValue - LiftExtraction.Bottom)
					End If
				Next
				' A ring with no elevation inside the window is left out entirely, so the count
				' and indices that follow refer to the trimmed list.
				If newList.HasItems Then
					Dim newStiff = stiff.Clone
					newStiff.ElevationsList = newList

					NewListStiff.Add(newStiff)
				End If
			Next

			LineIO(s & "StiffRing_Count", NewListStiff.Count)
			ViewportCol = NewListStiff
			For I As Integer = 0 To NewListStiff.Count - 1
				Dim item As Stiffener = NewListStiff(I)
				item.FileIO(prefix & $"_StiffRing_{I}_")
			Next
		Else
			Dim c As Integer
			LineIO(s & "StiffRing_Count", c)
			For I As Integer = 0 To c - 1
				' Each ring read from file starts with StiffenerApplication set to "Stiffening
				' Ring", and its own FileIO then fills it in.
				Dim Stiff As New Stiffener With {.StiffenerApplication = "Stiffening Ring"}
				Stiff.FileIO(prefix & $"_StiffRing_{I}_")
				Me.Add(Stiff)
			Next
		End If
		' Viewport changes are handled after all rings, keyed as prefix_StiffRing_{I}_ENTITYCHG_,
		' and this runs for both reading and writing.
		For I As Integer = 0 To ViewportCol.Count - 1
			Dim item As Stiffener = ViewportCol(I)
			item.ChgViewport.FileIO(s & $"StiffRing_{I}_ENTITYCHG_")
		Next
	End Sub

#End Region

#Region "InputEcho"

	''' <summary>
	''' The first table has one row per ring, labelled by Letter(I). Its rows come from the virtual
	''' collection, so rings taken from breaches are listed too.
	''' </summary>
	Public Function InputEcho(ByVal TOClevel As Integer, ByVal Unique_Prefix As String, ByVal Breach_Col As ClsBreach_Collection) As ClsOutput_Collection

		Dim output As New ClsOutput_Collection

		Dim GlobalNotesList As New List(Of Object)
		Dim CountryList As New List(Of Object)
		Dim ShapeList As New List(Of Object)
		Dim DescList As New List(Of Object)
		Dim ConfigList As New List(Of Object)
		Dim MaterialList As New List(Of Object)
		Dim InsideStackList As New List(Of Object)
		Dim LetterList As New List(Of Object)

		Dim VirtualCol = Virtual_Stiffener_Collection(Breach_Col)

		For I = 0 To VirtualCol.Count - 1
			Dim Stiff = VirtualCol(I)
			LetterList.Add(Letter(I))

			CountryList.Add(Stiff.Country)
			ShapeList.Add(Stiff.Shape)
			DescList.Add(Stiff.Description)
			ConfigList.Add(Stiff.Config)
			MaterialList.Add(Stiff.Material)
			If Stiff.IsInside Then
				InsideStackList.Add("Yes")
			Else
				InsideStackList.Add("No")
			End If
		Next

		Dim TableData As New Reports.Add.ClsTableData(Me, Nothing, "Stiffening Rings", "Stiffening Rings:", "", False, True)
		TableData.Cols.AddCol("ID", "", Unit.String, 1, 0, LetterList)
		TableData.Cols.AddCol("Country", "", Unit.String,,, CountryList)
		TableData.Cols.AddCol("Shape", "", Unit.String,,, ShapeList)
		TableData.Cols.AddCol("Size", "", Unit.String,,, DescList)
		TableData.Cols.AddCol("Config", "", Unit.String,,, ConfigList)
		TableData.Cols.AddCol("Material", "", Unit.String,,, MaterialList)
		TableData.Cols.AddCol("Inside Stack?", "", Unit.String, 1, 1, InsideStackList)
		TableData.Notes.AddLine("The material properties for the shell/ring section are based upon the shell.")
		TableData.Notes.AddLine("Software does not evaluate any problems that could arise if the riser is a ")
		TableData.Notes.AddLine("different material than the stiffening rings.")
		For I = 0 To GlobalNotesList.Count - 1
			TableData.Notes.AddLine(GlobalNotesList(I).ToString)
		Next

		output.Add(TableData.Output)
		TableData = Nothing


		' Elevations of zero or below are skipped. Once a row's text reaches 60 characters and
		' more elevations remain, the row is emitted and a new row starts under the same letter,
		' so a long list wraps over several rows.
		If VirtualCol.Count > 0 Then
			Dim StiffIDList As New List(Of Object)
			Dim ElevsList As New List(Of Object)
			For I = 0 To VirtualCol.Count - 1
				Dim Stiff = VirtualCol(I)
				StiffIDList.Add(Letter(I))


				Dim ElevString = ""
				If Stiff.ElevationsList Is Nothing Then Stiff.ElevationsList = New List(Of Double)
				List_RemoveZeros(Stiff.ElevationsList)
				For J = 0 To Stiff.ElevationsList.Count - 1
					If Val(Stiff.ElevationsList(J)) > 0 Then
						Dim temp = Unit.Elevation.Flex3.SendStrToForm(Val(Stiff.ElevationsList(J)), UnitsGlobal, False, True)
						If J > 0 And temp <> "" Then temp = ", " & temp
						ElevString += temp
						If ElevString.Length >= 60 And J < Stiff.ElevationsList.Count - 1 Then
							ElevsList.Add(ElevString)
							StiffIDList.Add(Letter(I))
							ElevString = ""
						End If
					End If
				Next
				ElevsList.Add(ElevString)

			Next

			Dim TableData2 As New Reports.Add.ClsTableData(Me)
			TableData2.Cols.AddCol("Stiff", "ID", Unit.String,,, StiffIDList)
			TableData2.Cols.AddCol("Elevations", Unit.Elevation.Flex3.UnitParenthesis, Unit.String,,, ElevsList, "ENGLISH", UnitsGlobal)
			output.Add(TableData2.Output)
			TableData2 = Nothing
		End If

		' Rings of the Custom type echo their own input. This loop runs over the stored rings, not
		' the virtual collection, so rings from breaches are not echoed here.
		For Each oneStiff In Me
			If oneStiff.StiffType = "Custom" Then
				output.Add(oneStiff.InputEcho(TOClevel, False))
			End If
		Next

		Return output
	End Function

#End Region

	''' <summary>
	''' Starts from a clone and then handles each reinforced breach whose ring shape is not NONE. If
	''' a ring with the same Description already exists, the breach's top plus CStiff_Above_Opening
	''' and its bottom minus CStiff_Below_Opening are added to it. Otherwise a clone of the breach
	''' ring carrying those two elevations is appended. For example, Eltop 50 with 1 above and Elbot
	''' 40 with 1 below give 51 and 39. Breaches with the same ring description therefore merge into
	''' one entry. When Breach_Col is Nothing, the result is just the clone.
	''' </summary>
	Public Function Virtual_Stiffener_Collection(ByVal Breach_Col As ClsBreach_Collection) As StiffenerCollection
		Dim VirtualCol = CType(Me.Clone, StiffenerCollection)

		If Breach_Col IsNot Nothing Then
			For I As Integer = 0 To Breach_Col.Count - 1
				Dim Breach = Breach_Col(I)
				If Breach.IsReinf And Breach.CStiff.Shape <> "NONE" Then
					Dim CurrStiff As Stiffener = Breach.CStiff
					Dim WriteStiffOnce As Boolean = False
					For Each Stiff In VirtualCol
						If Stiff.Description = CurrStiff.Description Then
							WriteStiffOnce = True
							If List_Found_Elem(Stiff.ElevationsList, Breach.Eltop.Feet) = False Then
								List_Add_Unique_Object(Stiff.ElevationsList, Breach.Eltop.Feet + Breach.CStiff_Above_Opening.Feet)
							End If
							If List_Found_Elem(Stiff.ElevationsList, Breach.Elbot.Feet) = False Then
								List_Add_Unique_Object(Stiff.ElevationsList, Breach.Elbot.Feet - Breach.CStiff_Below_Opening.Feet)
							End If
						End If
					Next
					If WriteStiffOnce = False Then
						Dim NewStiffList = Breach.CStiff.Clone
						List_Add_Unique_Object(NewStiffList.ElevationsList, Breach.Eltop.Feet + Breach.CStiff_Above_Opening.Feet)
						List_Add_Unique_Object(NewStiffList.ElevationsList, Breach.Elbot.Feet - Breach.CStiff_Below_Opening.Feet)

						VirtualCol.Add(NewStiffList.Clone)
					End If
				End If
			Next
		End If

		Return VirtualCol
	End Function


#Region "Edit"

	''' <summary>
	''' Opens the grid editor at 500 by 450 and returns its result.
	''' </summary>
	Public Overrides Function Edit() As Boolean
		Return WPFUserInputDG.Edit(Me, "Stiffening Rings", 500, 450)
	End Function

#End Region

#End Region

End Class
