' Manages the stack's platforms as one collection that the user edits together, validates as a
' set, saves under one key, draws as 3D entities and reports in weight and wind-area tables. Edit
' hands this collection to a shared ladder-and-platform editor along with the parent's ladders.
' Validate compares every pair of platforms by elevation and then refreshes the save state.
' Entities and the two report methods each read the current items directly, so they reflect
' whatever the editor and validation have left in place.
Imports devDept.Eyeshot

<Serializable> Public Class ClsPlatform_Collection
    Inherits StackAttachRangeDoubleCollection(Of ClsPlatform)
	Implements IUserInputs

    Public Overrides Function Edit() As Boolean
		'Used for activating when getting User Inputs that is a collection
		Dim ThePlatforms As IUserInputs = CType(Parent?.Ladders, IUserInputs)
		Dim Me_IUser As IUserInputs = CType(Me, IUserInputs)
		Return WPFLadderAndPlatForm.Edit(ThePlatforms, Me_IUser, Riser)
	End Function

	Public Sub New()
        Header = "Platform(s)"
		StackAttachLoadType = "Point"
		Layer = "Platform"
		LayerElevations = "Elevations Platforms"
		FileIOKey = "_Platform_"

	End Sub

	Public Overrides Sub FileIO(Prefix As String)
        ' The discrete extraction runs before the collection pass, which keys each item by the
        ' prefix joined to "_Platform_".
        FileIOExtractionDiscrete(Of ClsPlatform)(Me)
		FileIOCollection(Of ClsPlatform)(Me, Prefix & FileIOKey, FileIOCounter)
	End Sub

	Public Overrides Sub Validate()
        ' Each pair found by ValidateListAll is passed to Validate2Items under the "Elevation"
        ' property name, so warnings attach to that field.
        ValidateListAll(Me, "Elevation", AddressOf Validate2Items)
		' Both notifications are raised after validation so the save button and its tooltip
		' re-read the freshly set errors.
		RaisePropertyChanged("SaveEnabled")
		RaisePropertyChanged("SaveToolTips")
	End Sub

	Private Sub Validate2Items(Current As ClsPlatform, Other As ClsPlatform, propertyName As String)
		' A gap of 3 or less is only a warning, not an error; for platforms at 40 and 42.5 the gap
		' is 2.5, so the current one is flagged, while 40 and 43.5 pass.
		If Math.Abs(Current.Elevation - Other.Elevation) <= 3 Then
			Current.AddCollectionError(propertyName, $"This platform is very close to the platform at Elevation {PublicUnits.Unit.Elevation.Flex3.SendStrToForm(Other.Elevation)}", Severity.Warning)
		End If
	End Sub

	Public Overrides Function Entities(Optional Adjust As ClsEntitiesAdjust = Nothing) As EntityList
		Dim en As New EntityList
		Try
            ' Platforms at elevation 0 or below are left out of the drawing entirely.
            For Each platform In Me.Where(Function(x) x.Elevation > 0)
				en.AddRange(platform.Entities())
			Next
			'If areas should be adjusted because the vessel is a section then adjust the elevations
			Adjust?.TranslateOrigin(en)
		Catch ex As Exception
		End Try

		Return en
	End Function

    Protected Overrides Function OutputWeightTable(TOCLevel As Integer) As ClsOutput_Collection
        Dim cTable As New Reports.Add.ClsTableData(Me, TOCLevel, $"{Riser.RiserType}{StackComponent} [{LoadType}]", Nothing, "", True, True, True)
        cTable.Cols.Add(Props.ElevUI, "Total")
        cTable.Cols.Add( _
            {Props.Start_AngUI, Props.End_AngUI, Props.WidthUI, Props.StackODUI})
        cTable.Cols.Add(Props.COGUI, COG)
        cTable.Cols.Add(Props.Weight, Weight)

        Return cTable.Output
    End Function

	Public Overrides Function OutputWindArea(TOCLevel As Integer) As ClsOutput_Collection
		Dim cTable As New Reports.Add.ClsTableData(Me, TOCLevel, $"{Riser.RiserType}Wind Area: {Header}", Nothing, "", False, True, True)
		' Sorting once by top elevation, highest first, and selecting every column from this same
		' list keeps each row's values on the same platform.
		Dim FR = (From x In Me Order By x.TopElev Descending).ToList

		cTable.Cols.AddDouble("Top", "Elevation", PublicUnits.Unit.Elevation.Places3, FR.Select(Function(x) x.TopElev))
		cTable.Cols.AddDouble("Bottom", "Elevation", PublicUnits.Unit.Elevation.Places3, FR.Select(Function(x) x.ElevBot))
		cTable.Cols.AddDouble("Wind", "Area", PublicUnits.Unit.WindArea, FR.Select(Function(x) x.WindAreaUnShaped(GlobalValretroStack.StackSys.Codes.Shape_Fac_LandP(x.Elevation), x.StackOD)))
		cTable.Cols.AddDouble("Shape", "Factor", PublicUnits.Unit.None.Places3, FR.Select(Function(x) GlobalValretroStack.StackSys.Codes.Shape_Fac_LandP(x.Elevation)))
		cTable.Cols.AddDouble("Wind Area", "Factored", PublicUnits.Unit.WindArea, FR.Select(Function(x) x.WindAreaShaped(GlobalValretroStack.StackSys.Codes.Shape_Fac_LandP(x.Elevation), x.StackOD)))
		cTable.Cols.AddDouble("Wind Area", "Total", PublicUnits.Unit.Area.Ft_m_2place, FR.Select(Function(x) x.WindAreaShaped(GlobalValretroStack.StackSys.Codes.Shape_Fac_LandP(x.Elevation), x.StackOD) * 3.5))
		cTable.AddShieldedNote()

		Return cTable.Output
	End Function

End Class
