' Holds a list of elevation and orography factor pairs, entered from the top of the stack
' downward, and looks up the factor for a given height. Each ClsOrography pair exposes two UI
' entries, re-validates on every change and reads or writes itself under prefixed keys.
' ClsOrographyCollection starts with one pair at stack height with factor 1 and checks that
' elevations descend. Calc_Co first keeps the first item aligned with the stack height, then looks
' the height up in parallel elevation and factor lists.
Imports HtmlTags
Imports System.Windows
Imports ZalsaDex.Ref

''' <summary>
''' Class for EURO orography factor input
''' per EN 1991-1-4:2005 4.3.2
''' </summary>
<Serializable> Public Class ClsOrography : Inherits WPFNotificationsBaseRiser : Implements IUserInput, IElevation

	''' <summary>
	''' Elevation above grade for orography factor.
	''' </summary>
	''' <remarks>Typically this would be enetered first.  Then the next values gets entered.</remarks>
	Public Property Elevation As Double Implements IElevation.Elevation
		Get
			' For the first item the stored elevation is overwritten with the current stack height
			' on every read, or with 0 when no stack system exists, so a value assigned to it does
			' not persist.
			If IsFirstItem Then _elevation = If(GlobalValretroStack.StackSys IsNot Nothing, GlobalValretroStack.StackSys.StackHt(), 0)
			Return _elevation
		End Get
		Set(value As Double)
			_elevation = value
			' Every assignment re-runs Validate, so the error list always reflects the latest
			' value.
			Validate()
		End Set
	End Property : Private _elevation As Double
	''' <summary>
	''' The elevation UI
	''' </summary>
	Public Property ElevUI As UIEntry
	''' <summary>
	''' Orography factor, Co
	''' </summary>
	Public Property Co As Double
		Get
			Return _co
		End Get
		Set(value As Double)
			_co = value
			Validate()
		End Set
	End Property : Private _co As Double
	''' <summary>
	''' The Orography factor UI
	''' </summary>
	Public Property CoUI As UIEntry

	Sub New()
		' The elevation entry is enabled only for items that are not first, because the first
		' item's elevation follows the stack height.
		ElevUI = New UIEntry(Me, NameOf(Elevation), PublicConst.UITypes.DoubleU, PublicUnits.Unit.Elevation.Flex3, "Elevation", "Enter elevation that corresponds to orography factor.  The elevations should be entered in descending order from top of stack to bottom.  An orography factor is applied from the current stack until a different value is entered for the next lower elevation.  If no other elevations are below this elevation, then this factor applies from this elevation to the bottom of the stack.", NameOf(ElevUI)) With {.SetEnable = Function(x As ClsOrography) x.IsNotFirstItem}
		CoUI = New UIEntry(Me, NameOf(Co), PublicConst.UITypes.DoubleU, PublicUnits.Unit.None.Places3, "Orography Factor", "Enter the orography factor from this elevation until the next elevation entered.  If no other elevations are entered this this factor applies for the remainder of the stack down to the bottom of the stack.  A typical value is 1.0", NameOf(CoUI))
	End Sub
	''' <summary>
	''' The UI entries are built before the values are assigned, and each assignment goes through
	''' its property setter, so Validate runs twice during construction.
	''' </summary>
	Sub New(_Elev As Double, _Co As Double)
		ElevUI = New UIEntry(Me, NameOf(Elevation), PublicConst.UITypes.DoubleU, PublicUnits.Unit.Elevation.Flex3, "Elevation", "Enter elevation that corresponds to orography factor.  The elevations should be entered in descending order from top of stack to bottom.  An orography factor is applied from the current stack until a different value is entered for the next lower elevation.  If no other elevations are below this elevation, then this factor applies from this elevation to the bottom of the stack.", NameOf(ElevUI)) With {.SetEnable = Function(x As ClsOrography) x.IsNotFirstItem}
		CoUI = New UIEntry(Me, NameOf(Co), PublicConst.UITypes.DoubleU, PublicUnits.Unit.None.Places3, "Orography Factor", "Enter the orography factor from this elevation until the next elevation entered.  If no other elevations are entered this this factor applies for the remainder of the stack down to the bottom of the stack.  A typical value is 1.0", NameOf(CoUI))
		Elevation = _Elev
		Co = _Co
	End Sub

	''' <summary>
	''' Returns enumerable of all UI entries
	''' </summary>
	Public ReadOnly Property UserInput As IEnumerable(Of IEntry) Implements IUserInput.UserInput
		Get
			' The order of this array sets the order in which the entries reach the help builder
			' and any consumer of UserInput.
			Return {ElevUI, CoUI}
		End Get
	End Property

	''' <summary>
	''' Help for Orography
	''' </summary>
	Public ReadOnly Property Help(Optional TOCLevel As Integer = 0,
								  Optional HeaderTextHorizontalAlignment As HorizontalAlignment = HorizontalAlignment.Center) As ClsOutput_Collection Implements IUserInput.Help
		Get
			Dim RetHelp As New ClsOutput_Collection
			RetHelp.AddLineMulti("Per EN 1991-1-4 the orography factor shall be taken as 1.0 unless otherwise specified in Section 4.3.3.", , , , , 105)
			RetHelp.AddBlank()
			RetHelp.AddLine("Section 4.3.3 - Terrain Orography")
			RetHelp.AddLineMulti("1) Where orography (i.e. hills, cliffs etc.) increases wind velocities by more than 5% the effects should be taken into account using the orography factor Co. ", , , , , 105)
			RetHelp.AddLineMulti("Note: The procedure to be used for determining Co may be given in the National Annex.  The recommended procedure is given in A.3", , , , , 105)
			RetHelp.AddBlank()
			RetHelp.AddLineMulti("2) The effects of orography may be neglected when the average slope of the upwind terrain is less than 3 Deg.  The upwind terrain may be considered up to a distance of 10 times the height of the isolated orographic feature.", , , , , 105)

			' The help lines and the UI entries are combined by the standard builder, with the
			' table-of-contents level and header alignment passed through unchanged.
			Return HelpBuilders.HelpBuilder.Standard(UserInput, "Orography Help", "Orography Factor Help", "", "For more detail on the orography factor please refer to the Euro standard", RetHelp, TOCLevel, HeaderTextHorizontalAlignment)
		End Get
	End Property

	Public Overrides Sub FileIO(prefix As String)
		' Keys are the prefix plus "Elev" and "OF", paired with stack height and 1, the same pair
		' the collection constructor adds.
		ValretroFileIO.LineIO(prefix & "Elev", Elevation, GlobalValretroStack.StackSys.StackHt())
		ValretroFileIO.LineIO(prefix & "OF", Co, 1)
	End Sub

	''' <summary>
	''' Validates the elevation and the orography factor
	''' </summary>
	Public Overrides Sub Validate()
		' Errors are cleared first so that a corrected value leaves no stale messages.
		ClearErrorsAll()
		Header = "Euro Wind Orography"

		' The backing field is checked rather than the property, so the first-item stack-height
		' override in the getter is not applied here.
		ValidateElevation(NameOf(Elevation), _elevation, Header)
		' A factor of 0 or below is rejected, so 0 gives an error while 0.5 passes.
		If Co <= 0 Then AddError(NameOf(Co), "The Co should be > 0", Header)

		ValidateParent()
	End Sub

End Class

<Serializable> Public Class ClsOrographyCollection : Inherits WPFNotificationsCollectionBaseRiser(Of ClsOrography) : Implements IUserInputs, ValretroFileIO.IFileIO

	Sub New()
		' The collection is never empty after construction, and OneItemRequired is set alongside
		' the initial pair.
		Add(StackHt(), 1)
		OneItemRequired = True
	End Sub
	Overloads Sub Add(Elev As Double, Co As Double)
		MyBase.Add(New ClsOrography(Elev, Co))
	End Sub

	Public Overrides Sub Validate()
		' After checking that elevations descend item by item, the save-state properties are
		' raised so that bound controls refresh.
		ElevationHelper.ValidateElevationsDescending(Of ClsOrography)(Me, "Elevation")
		RaisePropertyChanged(NameOf(SaveEnabled))
		RaisePropertyChanged(NameOf(SaveToolTips))
	End Sub

	Public ReadOnly Property List_Elev As List(Of Double)
		Get
			' Collection order is kept, so index i here pairs with index i of List_Co during the
			' lookup.
			Return (From Oro In Me Select Oro.Elevation).ToList
		End Get
	End Property
	Public ReadOnly Property List_Co As List(Of Double)
		Get
			Return (From Oro In Me Select Oro.Co).ToList
		End Get
	End Property

	Public Sub FileIO(prefix As String) Implements ValretroFileIO.IFileIO.FileIO
		' Items are stored under the prefix plus "OROGRAPHY.", with a "Count" key and "_" as the
		' separator.
		ValretroFileIO.FileIOCollection(Of ClsOrography)(Me, $"{prefix}OROGRAPHY.", "Count", "_", 0)
	End Sub

	Function Calc_Co(Z As Parameter) As Parameter

		' An empty list receives a pair at the stack height scaled by the same constant used for
		' Z, with factor 1.
		If List_Elev.Count = 0 Then
			Add(GlobalValretroStack.StackSys.StackHt() * 3.280829131138021, 1)
		ElseIf Not ValretroFunctions.IsMatch(GlobalValretroStack.StackSys.StackHt(), Item(0).Elevation, 0.01) Then
			Item(0).Elevation = GlobalValretroStack.StackSys.StackHt()
		End If

		' Z is scaled by the constant before the lookup, and Val converts the returned value to a
		' Double.
		Dim RetVal = Val(ValretroFunctions.List_Lookup(List_Elev, List_Co, Z * 3.280829131138021, False, True))
		' A result within 0.0001 of zero is replaced by 1, so a failed lookup returning 0 gives Co
		' = 1.
		If RetVal.IsZero(0.0001) Then RetVal = 1
		' When Z is given, the label takes it in parentheses, for example Co(Z); with no Z the
		' label stays plain.
		Dim ZStr = If(Z Is Nothing, "", $"({Z})")
		Return New Parameter($"{Html.Subscript("C", "o")}{ZStr}", $"Orography factor [{Ref.Eqn} E.3]", RetVal, PublicUnits.Unit.None.Places3, "METRIC")
	End Function

End Class
