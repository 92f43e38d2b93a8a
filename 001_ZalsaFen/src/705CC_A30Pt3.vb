' Builds the components-and-cladding chapter parts for the A705 set and wires them into one
' analysis class. Each part class fills its inherited Figures list and sets a Method whose
' criteria decide which structure, building type and height it applies to. The CC705 module holds
' one shared instance of each part. ClsA705_CC_Anal reads the Method of those instances in a fixed
' order and returns the same instances through its properties. It hands overhang and parapet
' tables to the CC716 part. ClsStructureTypesA705 registers the eight structure types these
' criteria name.
Imports devDept.Geometry
Imports ZalsaDex

''' <summary>Ch30 Pt 3a "Special High-Rise Buildings"</summary>
<Serializable()> Public Class A705_CC_Ch30Pt3a

	Inherits CC_Ch30Pt3aBase

	''' <summary>
	''' Each figure property has a matching Pt3a subclass below. The constructor fills all of them
	''' and also adds them to the inherited Figures list, so the property and the list entry are the
	''' same object.
	''' </summary>
	Public Property Fig6_11A_Pt3a As A705_CC_Fig6_11A_Pt3a
	Public Property Fig6_11b_Pt3a As A705_CC_Fig6_11B_Pt3a
	Public Property Fig6_11b_OH_Pt3a As A705_CC_Fig6_11B_OH_Pt3a
	Public Property Fig6_11c_Pt3a As A705_CC_Fig6_11C_Pt3a
	Public Property Fig6_11c_OH_Pt3a As A705_CC_Fig6_11C_OH_Pt3a
	Public Property Fig6_11d_Pt3a As A705_CC_Fig6_11D_Pt3a
	Public Property Fig6_11d_OH_Pt3a As A705_CC_Fig6_11D_OH_Pt3a
	Public Property Fig6_12_Pt3a As A705_CC_Fig6_12_Pt3a
	Public Property Fig6_13_10to30Deg_Pt3a As A705_CC_Fig6_13_10to30Deg_Pt3a
	Public Property Fig6_13_30to45Deg_Pt3a As A705_CC_Fig6_13_30to45Deg_Pt3a
	Public Property Fig6_14a_Pt3a As A705_CC_Fig6_14a_Pt3a
	Public Property Fig6_14a_LessThan3Deg_Pt3a As A705_CC_Fig6_14a_LessThan3Deg_Pt3a
	Public Property Fig6_14b_Pt3a As A705_CC_Fig6_14b_Pt3a
	Public Property Fig6_15_Pt3a As A705_CC_Fig6_15_Pt3a
	Public Property Fig6_16_Pt3a As A705_CC_Fig6_16_Pt3a

	Public Sub New()

		Fig6_11A_Pt3a = New A705_CC_Fig6_11A_Pt3a
		Fig6_11b_Pt3a = New A705_CC_Fig6_11B_Pt3a
		Fig6_11b_OH_Pt3a = New A705_CC_Fig6_11B_OH_Pt3a
		Fig6_11c_Pt3a = New A705_CC_Fig6_11C_Pt3a
		Fig6_11c_OH_Pt3a = New A705_CC_Fig6_11C_OH_Pt3a
		Fig6_11d_Pt3a = New A705_CC_Fig6_11D_Pt3a
		Fig6_11d_OH_Pt3a = New A705_CC_Fig6_11D_OH_Pt3a
		Fig6_12_Pt3a = New A705_CC_Fig6_12_Pt3a
		Fig6_13_10to30Deg_Pt3a = New A705_CC_Fig6_13_10to30Deg_Pt3a
		Fig6_13_30to45Deg_Pt3a = New A705_CC_Fig6_13_30to45Deg_Pt3a
		Fig6_14a_Pt3a = New A705_CC_Fig6_14a_Pt3a
		Fig6_14a_LessThan3Deg_Pt3a = New A705_CC_Fig6_14a_LessThan3Deg_Pt3a
		Fig6_14b_Pt3a = New A705_CC_Fig6_14b_Pt3a
		Fig6_15_Pt3a = New A705_CC_Fig6_15_Pt3a
		Fig6_16_Pt3a = New A705_CC_Fig6_16_Pt3a

		' Figures keeps the order of these Add calls, so anything that walks the list sees the
		' figures in this sequence.
		Figures.Add(Fig6_11A_Pt3a)
		Figures.Add(Fig6_11b_Pt3a)
		Figures.Add(Fig6_11b_OH_Pt3a)
		Figures.Add(Fig6_11c_Pt3a)
		Figures.Add(Fig6_11c_OH_Pt3a)
		Figures.Add(Fig6_11d_Pt3a)
		Figures.Add(Fig6_11d_OH_Pt3a)
		Figures.Add(Fig6_12_Pt3a)
		Figures.Add(Fig6_13_10to30Deg_Pt3a)
		Figures.Add(Fig6_13_30to45Deg_Pt3a)
		Figures.Add(Fig6_14a_Pt3a)
		Figures.Add(Fig6_14a_LessThan3Deg_Pt3a)
		Figures.Add(Fig6_14b_Pt3a)
		Figures.Add(Fig6_15_Pt3a)
		Figures.Add(Fig6_16_Pt3a)

		' All three height criteria are listed together. A height of 75 passes the first two,
		' while exactly 60 fails the strict ">" test. The third entry compares against the least
		' horizontal dimension, and its numeric 0 is passed as given. Custom roofs are excluded.
		Dim MethodCriteria1 As ClsMethodCriteria = New ClsMethodCriteria With {
			.ValidStructureTypes = {"Building"},
			.ValidBuildingTypes = {"Enclosed", "Partially Enclosed", "L Shaped"},
			.HtCriteria = New ClsValueCriteriaCollection From {
				New ClsValueCriteria(">", 60),
				New ClsValueCriteria("<", 90),
				New ClsValueCriteria("<= Least Horizontal Dimension", 0)
			},
			.MustNotBeCustomRoof = True
		}

		' The Method carries a single criteria set, so a structure must satisfy every rule in
		' MethodCriteria1 to qualify for "Alternative".
		Method = New ClsMethod With {
			.Name = "Alternative",
			.ToolTip = "Applies to a special class of buildings designated as enclosed and partially enclosed with h<= 60 ft [18.3 m], h/W <= 1 and h/L <= 1",
			.MethodCriteriaCol = New ClsMethodCriteriaCollection From {MethodCriteria1}
		}

	End Sub
End Class

<Serializable()> Public Class A705_CC_Fig6_11A_Pt3a

	Inherits A705_CC_Fig6_11A

	''' <summary>
	''' Each Pt3a subclass differs from its base figure only by this call. VB runs the base
	''' parameterless constructor first, so Pt3a_NewConstructor acts on an already constructed base
	''' figure.
	''' </summary>
	Public Sub New()
		Pt3a_NewConstructor()
	End Sub

End Class

<Serializable()> Public Class A705_CC_Fig6_11B_Pt3a

	Inherits A705_CC_Fig6_11B

	Public Sub New()
		Pt3a_NewConstructor()
	End Sub

End Class

<Serializable()> Public Class A705_CC_Fig6_11B_OH_Pt3a

	Inherits A705_CC_Fig6_11B_OH

	Public Sub New()
		Pt3a_NewConstructor()
	End Sub

End Class

<Serializable()> Public Class A705_CC_Fig6_11C_Pt3a

	Inherits A705_CC_Fig6_11C

	Public Sub New()
		Pt3a_NewConstructor()
	End Sub

End Class

<Serializable()> Public Class A705_CC_Fig6_11C_OH_Pt3a

	Inherits A705_CC_Fig6_11C_OH

	Public Sub New()
		Pt3a_NewConstructor()
	End Sub

End Class

<Serializable()> Public Class A705_CC_Fig6_11D_Pt3a

	Inherits A705_CC_Fig6_11D

	Public Sub New()
		Pt3a_NewConstructor()
	End Sub

End Class

<Serializable()> Public Class A705_CC_Fig6_11D_OH_Pt3a

	Inherits A705_CC_Fig6_11D_OH

	Public Sub New()
		Pt3a_NewConstructor()
	End Sub

End Class

<Serializable()> Public Class A705_CC_Fig6_12_Pt3a

	Inherits A705_CC_Fig6_12

	Public Sub New()
		Pt3a_NewConstructor()
	End Sub

End Class

<Serializable()> Public Class A705_CC_Fig6_13_10to30Deg_Pt3a

	Inherits A705_CC_Fig6_13_10to30Deg

	Public Sub New()
		Pt3a_NewConstructor()
	End Sub

End Class

<Serializable()> Public Class A705_CC_Fig6_13_30to45Deg_Pt3a

	Inherits A705_CC_Fig6_13_30to45Deg

	Public Sub New()
		Pt3a_NewConstructor()
	End Sub

End Class

<Serializable()> Public Class A705_CC_Fig6_14a_Pt3a

	Inherits A705_CC_Fig6_14a

	Public Sub New()
		Pt3a_NewConstructor()
	End Sub

End Class

<Serializable()> Public Class A705_CC_Fig6_14a_LessThan3Deg_Pt3a

	Inherits A705_CC_Fig6_14a_LessThan3Deg

	Public Sub New()
		Pt3a_NewConstructor()
	End Sub

End Class

<Serializable()> Public Class A705_CC_Fig6_14b_Pt3a

	Inherits A705_CC_Fig6_14b

	Public Sub New()
		Pt3a_NewConstructor()
	End Sub

End Class

<Serializable()> Public Class A705_CC_Fig6_15_Pt3a

	Inherits A705_CC_Fig6_15

	Public Sub New()
		Pt3a_NewConstructor()
	End Sub

End Class

<Serializable()> Public Class A705_CC_Fig6_16_Pt3a

	Inherits A705_CC_Fig6_16

	Public Sub New()
		Pt3a_NewConstructor()
	End Sub

End Class

''' <summary>(Same as A716 IBC 2015)</summary>
<Serializable()> Public Class A705_CC_Ch30Pt5

	Inherits CC_Ch30Pt5Base

	''' <summary>
	''' These reuse the A716 figure classes directly. Field initializers run before the constructor
	''' body, so the three figures exist when they are added to Figures.
	''' </summary>
	Private Fig6_19A As New A716_CC_Fig30_7_1
	Private Fig6_19B As New A716_CC_Fig30_7_2
	Private Fig6_19C As New A716_CC_Fig30_7_3

	Public Sub New()
		Figures.Add(Fig6_19A)
		Figures.Add(Fig6_19B)
		Figures.Add(Fig6_19C)

		' Only structure type and building type are checked, with no height criteria, so an "Open"
		' building of any height matches this part.
		Dim MethodCriteria1 As ClsMethodCriteria = New ClsMethodCriteria With {
			.ValidStructureTypes = {"Building"},
			.ValidBuildingTypes = {"Open"}
		}

		Method = New ClsMethod With {
			.Name = "Open",
				.ToolTip = "Applies to a special class of buildings designated as open buildings.",
				.MethodCriteriaCol = New ClsMethodCriteriaCollection From {MethodCriteria1}
		}
	End Sub

	''' <summary>
	''' The zone list is fixed at three entries whatever the roof type, even though CC_Image picks a
	''' different picture per roof.
	''' </summary>
	Public Overrides Function GetZones() As IEnumerable(Of String)
		Return {"1", "2", "3"}
	End Function

	''' <summary>
	''' Only the names "Troughed" and "Pitched" get their own image. Every other roof type name
	''' falls through to the first image.
	''' </summary>
	Public Overrides Function CC_Image() As System.Drawing.Image
		Select Case ASCE.Standard.Building.CurrentRoofType.RoofTypeName
			Case "Troughed"
				Return My.Resources.A710_Fig30_8_3
			Case "Pitched"
				Return My.Resources.A710_Fig30_8_2
			Case Else
				Return My.Resources.A710_Fig30_8_1
		End Select
	End Function

End Class

''' <summary>Chapter 6.7</summary>
<Serializable()> Public Class A705_CC_Ch30Pt6

	Inherits CC_Ch30Pt6Base

	''' <summary>Custom Cast for Appurtenances</summary>
	Public Overrides ReadOnly Property AppurtenanceFigures As CC_PartFigureBase
		Get
			' The comparison is strict. A height of 60 returns the Part 1 instance and 61 returns
			' Part 3, both being the shared module instances.
			If ASCE.Building.Ht > 60 Then
				Return CC705.A705Ch30Pt3
			Else
				Return CC705.A705Ch30Pt1
			End If
		End Get
	End Property

End Class

''' <summary>Chapter 6.2.8 and 6.2.10</summary>
<Serializable()> Public Class A705_CC_Ch30Pt7

	Inherits CC_Ch30Pt7Base

	Public Sub New()
		' Only structure types are listed, with no building-type or height criteria. These seven
		' names are the non-building entries registered in ClsStructureTypesA705.
		Dim MethodCriteria1 As ClsMethodCriteria = New ClsMethodCriteria With {
			.ValidStructureTypes = {
			"Chimney",
			"Open Sign",
			"Rooftop Equipment",
			"Single Plane Open Frame",
			"Solid Sign",
			"Trussed Tower",
			"Freestanding Wall"}
		}

		Method = New ClsMethod With {
			.Name = "Other",
			.ToolTip = "Applies to Other structures that are not considered to be buildings.",
			.MethodCriteriaCol = New ClsMethodCriteriaCollection From {MethodCriteria1}
		}
	End Sub

End Class

''' <summary>CC705 Main Class This class is the Figure, Method, and Criteria for each chapter part from CC705</summary>
<Serializable()> Public Class A705CC

	Inherits A7CCBase

	''' <summary>
	''' Passes Nothing as the override, so the zones are named "1". The result is copied into a
	''' fresh collection rather than returned directly.
	''' </summary>
	Public Shared Function Gabled2BZone1(CCFigure As CCFigureBase) As ClsZoneGeometryCollection

		Dim ReturnZoneGeometryCol = New ClsZoneGeometryCollection

		ReturnZoneGeometryCol.AddRange(GabledZone1(CCFigure, Nothing))

		Return ReturnZoneGeometryCol
	End Function

	Public Shared Function GabledZone1(CCFigure As CCFigureBase, Optional ZoneOverride As String = Nothing) As ClsZoneGeometryCollection

		' Stores the figure in the shared CCFig before Xroof, Yroof and a are read below. The
		' value stays set after the call returns.
		CCFig = CCFigure

		Dim ReturnZoneGeometryCol = New ClsZoneGeometryCollection

		Dim ZoneName = If(ZoneOverride, "1")

		' The zone is Xroof - 2a wide and Yroof/2 - a tall, placed relative to RoofCenter offset
		' by (Xroof/2 - a, -Yroof/2). For example, Xroof = 100, Yroof = 60 and a = 10 give an 80
		' by 20 zone referenced at RoofCenter + (40, -30).
		ReturnZoneGeometryCol.Add(ZoneName, Xroof - a * 2, Yroof / 2 - a, CCFigure.RoofCenter + New Point2D(Xroof / 2 - a, -Yroof / 2), ReferencePointTypes.BottomRight, False, True)

		' Adds a mirrored copy of the first zone, so the returned collection holds two zones under
		' the same name.
		ReturnZoneGeometryCol.Add(ReturnZoneGeometryCol.First.MirrorAboutX(0))
		Return ReturnZoneGeometryCol
	End Function

End Class

''' <summary>MWFRS Chapter 6.3 Part 1 Solid Signs</summary>
<Serializable()> Public Class A705_MWFRS_SolidSign
	Inherits ClsMWFRSSolidSignBase

	Public Sub New()

		MyBase.New()

	End Sub

	''' <summary>
	''' Returns immediately, so the ByRef Cf_AB keeps whatever the caller passed in and nothing is
	''' written to Output.
	''' </summary>
	Protected Overrides Sub ProcessDoubleFaced(SolidSign As ClsSolidSign,
																		 ByRef Cf_AB As Double,
																		 Output As ClsOutput_Collection)
		Exit Sub 'A705 Code doesn't specify anything about solid signs double faced
	End Sub

	''' <summary>
	''' The value is constant, so the sign's dimensions and Output play no part in the result.
	''' </summary>
	Protected Overrides Function CaseB_eccentricity(SolidSign As ClsSolidSign, Optional Output As ClsOutput_Collection = Nothing) As Double
		Return 0.2 'per ASCE 7-05 Figure 6-20 Note 1
	End Function

End Class

''' <summary>(CC705 Instance) This class contains "CC Chapters" for CC705 and will be shared and populated when ASCE7-05 is selected</summary>
Public Module CC705

	''' <summary>
	''' Each property is created once and shared by every caller. Chapter parts and ClsA705_CC_Anal
	''' therefore hand out these same instances rather than new ones.
	''' </summary>
	Public Property A705Ch30Pt1 As New A705_CC_Ch30Pt1
	Public Property A705Ch30Pt2 As New A705_CC_Ch30Pt2
	Public Property A705Ch30Pt3 As New A705_CC_Ch30Pt3
	Public Property A705Ch30Pt3A As New A705_CC_Ch30Pt3a
	Public Property A705Ch30Pt5 As New A705_CC_Ch30Pt5
	Public Property A705Ch30Pt6 As New A705_CC_Ch30Pt6
	Public Property A705Ch30Pt7 As New A705_CC_Ch30Pt7

End Module

<Serializable()> Public Class ClsA705_CC_Anal
	Inherits CC_Anal_Base

	''' <summary>
	''' Reading each Method here constructs the module instances on first use. Part 6 is not added
	''' to MethodsCC and is reached only through CCAppurtenance.
	''' </summary>
	Sub New()
		CCType = "Analytical"

		' The order of these Add calls is the order of MethodsCC.
		MethodsCC.Add(CC705.A705Ch30Pt1.Method) '=========================================  Low-Rise Buildings
		MethodsCC.Add(CC705.A705Ch30Pt2.Method) '=========================================  Part 2	Enclosed and Otherwise Regular- Shaped Low-Rise Buildings (and Non-building Structures)
		MethodsCC.Add(CC705.A705Ch30Pt3.Method) '=========================================  Part 3	High-RiseBuildings(and Non-building Structures)
		MethodsCC.Add(CC705.A705Ch30Pt3A.Method) '=========================================  Part 3a Special High-Rise Buildings
		MethodsCC.Add(CC705.A705Ch30Pt5.Method) '=========================================  CC for Open Buildings
		MethodsCC.Add(CC705.A705Ch30Pt7.Method) '=========================================  CC for Other Structures

	End Sub

	''' <summary>
	''' Delegates to the shared CC716 Part 6 instance, so this overhang table is the one that part
	''' builds.
	''' </summary>
	Overrides Function TableOverhang(Incl_Background_Calcs As Boolean,
														 RoofLoc As String,
																		 _CCPartNo As Integer) As ClsOutput_Collection

		Return CC716.A716Ch30Pt6.TableOverhang(Incl_Background_Calcs, RoofLoc, _CCPartNo)

	End Function

	''' <summary>
	''' Also delegates to CC716 Part 6, passing the simplified-method flag through unchanged.
	''' </summary>
	Overrides Function BuildTableParapet(UseSimplifiedMethod As Boolean) As ClsOutput_Collection

		Return CC716.A716Ch30Pt6.TableParapet(UseSimplifiedMethod)

	End Function

	Overrides ReadOnly Property CCLowRise As ICC_LowRise
		Get
			Return CC705.A705Ch30Pt1
		End Get
	End Property

	Overrides ReadOnly Property CCLowRiseSimplified As ICC_LowRiseSimplified
		Get
			Return CC705.A705Ch30Pt2
		End Get
	End Property

	Overrides ReadOnly Property CCHiRise As ICC_HiRise
		Get
			Return CC705.A705Ch30Pt3
		End Get
	End Property

	Overrides ReadOnly Property CCHiRiseSpecial As ICC_HiRiseSpecial
		Get
			Return CC705.A705Ch30Pt3A
		End Get
	End Property

	Overrides ReadOnly Property CCHiRiseSimplified As ICC_HiRiseSimplified
		Get
			' Callers get Nothing here and must handle the absence of a simplified high-rise part.
			Return Nothing 'Chapter 6 does not have simplified method anymore
		End Get
	End Property

	Overrides ReadOnly Property CCOpen As ICC_Open
		Get
			Return CC705.A705Ch30Pt5
		End Get
	End Property

	Overrides ReadOnly Property CCAppurtenance As ICC_Appurtenance
		Get
			Return CC705.A705Ch30Pt6
		End Get
	End Property

	Overrides ReadOnly Property CCCanopyAlternate As ICC_Appurtenance
		Get
			' There is no canopy alternate for this set, so the property returns Nothing and
			' callers must check for it.
			Return Nothing
		End Get
	End Property

	Overrides ReadOnly Property CCOther As ICC_Other
		Get
			Return CC705.A705Ch30Pt7
		End Get
	End Property

End Class

<Serializable()> Public Class ClsStructureTypesA705
	Inherits StructureList

	''' <summary>
	''' Entries are looked up by name in Structures.Instances, and the list keeps the order of these
	''' Add calls.
	''' </summary>
	Public Sub New()

		Me.Add(Structures.Instances("Building"))
		Me.Add(Structures.Instances("Chimney"))
		Me.Add(Structures.Instances("Open Sign"))
		Me.Add(Structures.Instances("Rooftop Equipment"))
		Me.Add(Structures.Instances("Single Plane Open Frame"))
		Me.Add(Structures.Instances("Solid Sign"))
		Me.Add(Structures.Instances("Trussed Tower"))
		Me.Add(Structures.Instances("Freestanding Wall"))

		' Runs after all entries are added, so "Building" is already in the list when it is
		' selected as the default.
		UpdateSelectedItem("Building")

	End Sub


End Class
