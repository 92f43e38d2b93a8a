' Computes wind pressures for named zones and areas. Pressure picks an uplift or downward net
' pressure coefficient and multiplies it by the velocity-pressure term 0.00256·V²·Kz·Kzt. Cnetd
' and Cnetu choose coefficient pairs from roof type, roof slope, mean height and zone. Get_Cnet
' then picks the enclosed or partially enclosed pair and interpolates it over area between two
' bounds. Every input besides zone and area is read from the shared MainMenuGlobal.ASCE Building
' and Standard objects, so these must be filled in before any call. The remaining interface
' members return empty results, and the module holds one shared instance.
Imports ZalsaDex
Imports ZalsaDex.Units

<System.Serializable()>
Public Class ClsFBC17_CC1609
	Inherits CC_PartBase
	Implements ICC_FBC17

	''' <summary>
	''' Chooses the coefficient pair from the building's enclosure type, then passes the lower area
	''' bound, the area, the upper area bound and that pair to Interpolate_LinLin. The match is on
	''' exact strings, so any other enclosure value returns 0 without interpolating, including a
	''' differently cased one.
	''' </summary>
	Private Function Get_Cnet(ByVal Alwr As Double, ByVal Aupr As Double, ByVal Encl_Cn_Lwr As Double, ByVal Encl_Cn_Upr As Double, ByVal ParEncl_Cn_Lwr As Double, ByVal ParENcl_Cn_Upr As Double, ByVal Area As Double) As Double
		Dim ExternalCnet As Double

		Select Case MainMenuGlobal.ASCE.Building.BuildingType
			Case "Enclosed"
				ExternalCnet = ValretroFunctions.Interpolate_LinLin(Alwr, Area, Aupr, Encl_Cn_Lwr, Encl_Cn_Upr)
			Case "Partially Enclosed"
				ExternalCnet = ValretroFunctions.Interpolate_LinLin(Alwr, Area, Aupr, ParEncl_Cn_Lwr, ParENcl_Cn_Upr)
			Case Else
				ExternalCnet = 0
		End Select

		Return ExternalCnet
	End Function

	''' <summary>
	''' Gives the downward coefficient in two stages. The first Select sets zones 1 to 3 from roof
	''' type, slope and height. The second Select on the zone then sets zones 4, 5, 4_P and 5_P for
	''' any roof type. Unmatched zones, and roof types other than the four listed, keep 0. The roof
	''' type comparison here is case-sensitive, while Cnetu lowers the case first.
	''' </summary>
	Public Function Cnetd(Zone As String, Area As Double) As Double
		Dim ExternalCnet As Double = 0
		Dim StandardSlope As Double = MainMenuGlobal.ASCE.Building.Slope_Deg
		Select Case MainMenuGlobal.ASCE.Building.RoofType
			Case "Hipped", "Gabled"
				Select Case Zone
					' Zones 1, 2 and 3 share the same coefficients. Slopes up to 27 degrees take
					' the first set, slopes above 27 up to 45 take the second, and steeper slopes
					' give 0. For example, a gabled roof at 20 degrees in zone 2 calls
					' Get_Cnet(10, 100, 0.58, 0.41, 0.89, 0.72, Area).
					Case "1"
						If StandardSlope <= 27 Then
							ExternalCnet = Get_Cnet(10, 100, 0.58, 0.41, 0.89, 0.72, Area)
						ElseIf StandardSlope > 27 And StandardSlope <= 45 Then
							ExternalCnet = Get_Cnet(10, 100, 0.92, 0.83, 1.23, 1.15, Area)
						Else
							ExternalCnet = 0
						End If
					Case "2"
						If StandardSlope <= 27 Then
							ExternalCnet = Get_Cnet(10, 100, 0.58, 0.41, 0.89, 0.72, Area)
						ElseIf StandardSlope > 27 And StandardSlope <= 45 Then
							ExternalCnet = Get_Cnet(10, 100, 0.92, 0.83, 1.23, 1.15, Area)
						Else
							ExternalCnet = 0
						End If
					Case "3"
						If StandardSlope <= 27 Then
							ExternalCnet = Get_Cnet(10, 100, 0.58, 0.41, 0.89, 0.72, Area)
						ElseIf StandardSlope > 27 And StandardSlope <= 45 Then
							ExternalCnet = Get_Cnet(10, 100, 0.92, 0.83, 1.23, 1.15, Area)
						Else
							ExternalCnet = 0
						End If
				End Select

			Case "Monoslope", "Flat"
				Select Case Zone
					Case "1"
						' Monoslope and flat roofs get a nonzero downward value only at mean
						' height 60 or less with slope 30 degrees or less; every taller case
						' yields 0 whatever the slope.
						Select Case MainMenuGlobal.ASCE.Building.Ht
							Case <= 60
								Select Case StandardSlope
									Case <= 30
										ExternalCnet = Get_Cnet(10, 100, 0.49, 0.41, 0.81, 0.72, Area)
									Case Else
										ExternalCnet = 0
								End Select
							Case Else
								Select Case StandardSlope
									Case <= 10
										ExternalCnet = 0
									Case Else
										ExternalCnet = 0
								End Select
						End Select
					Case "2"
						Select Case MainMenuGlobal.ASCE.Building.Ht
							Case <= 60
								Select Case StandardSlope
									Case <= 30
										ExternalCnet = Get_Cnet(10, 100, 0.49, 0.41, 0.81, 0.72, Area)
									Case Else
										ExternalCnet = 0
								End Select
							Case Else
								Select Case StandardSlope
									Case <= 10
										ExternalCnet = 0
									Case Else
										ExternalCnet = 0
								End Select
						End Select
					Case "3"
						Select Case MainMenuGlobal.ASCE.Building.Ht
							Case <= 60
								Select Case StandardSlope
									Case <= 30
										ExternalCnet = Get_Cnet(10, 100, 0.49, 0.41, 0.81, 0.72, Area)
									Case Else
										ExternalCnet = 0
								End Select
							Case Else
								Select Case StandardSlope
									Case <= 10
										ExternalCnet = 0
									Case Else
										ExternalCnet = 0
								End Select
						End Select
				End Select
		End Select

		' Runs after the roof-type selection and overwrites its result for these zones. Zones 4
		' and 5 therefore depend only on height: at 60 or less the area range starts at 10, above
		' 60 it starts at 20.
		Select Case Zone
			Case "4"
				If MainMenuGlobal.ASCE.Building.Ht <= 60 Then
					ExternalCnet = Get_Cnet(10, 500, 1, 0.75, 1.32, 1.06, Area)
				Else
					ExternalCnet = Get_Cnet(20, 500, 0.92, 0.66, 1.23, 0.98, Area)
				End If
			Case "5"
				If MainMenuGlobal.ASCE.Building.Ht <= 60 Then
					ExternalCnet = Get_Cnet(10, 500, 1, 0.75, 1.32, 1.06, Area)
				Else
					ExternalCnet = Get_Cnet(20, 500, 0.92, 0.66, 1.23, 0.98, Area)
				End If
			Case "4_P"
				ExternalCnet = Get_Cnet(10, 10, 2.87, 2.87, 3.19, 3.19, Area)

			Case "5_P"
				ExternalCnet = Get_Cnet(10, 10, 3.64, 3.64, 3.95, 3.95, Area)
			' Overhang zones get no downward coefficient, so their downward pressure is 0.
			Case "1_OH", "2_OH", "3_OH"
				ExternalCnet = 0
		End Select

		Return ExternalCnet
	End Function

	''' <summary>
	''' Gives the uplift coefficient in the same two stages as Cnetd, with three differences. The
	''' roof type is compared in lower case, and zones 1 to 3 carry distinct values. Monoslope or
	''' flat roofs taller than 60 still get values at slopes of 10 degrees or less, over an area
	''' range of 10 to 500.
	''' </summary>
	Public Function Cnetu(Zone As String, Area As Double) As Double
		Dim ExternalCnet As Double = 0
		Dim StandardSlope As Double = MainMenuGlobal.ASCE.Building.Slope_Deg

		Select Case MainMenuGlobal.ASCE.Building.RoofType.ToLower
			Case "Hipped".ToLower, "Gabled".ToLower
				Select Case Zone
					Case "1"
						If StandardSlope <= 27 Then
							ExternalCnet = Get_Cnet(10, 100, -1, -0.92, -1.32, -1.23, Area)
						ElseIf StandardSlope > 27 And StandardSlope <= 45 Then
							ExternalCnet = Get_Cnet(10, 100, -1, -0.83, -1.32, -1.15, Area)
						Else
							ExternalCnet = 0
						End If
					Case "2"
						If StandardSlope <= 27 Then
							ExternalCnet = Get_Cnet(10, 100, -1.68, -1.17, -2, -1.49, Area)
						ElseIf StandardSlope > 27 And StandardSlope <= 45 Then
							ExternalCnet = Get_Cnet(10, 100, -1.17, -1, -1.49, -1.32, Area)
						Else
							ExternalCnet = 0
						End If
					Case "3"
						If StandardSlope <= 27 Then
							ExternalCnet = Get_Cnet(10, 100, -2.53, -1.85, -2.85, -2.17, Area)
						ElseIf StandardSlope > 27 And StandardSlope <= 45 Then
							ExternalCnet = Get_Cnet(10, 100, -1.17, -1, -1.49, -1.32, Area)
						Else
							ExternalCnet = 0
						End If
				End Select
			Case "Monoslope".ToLower, "Flat".ToLower
				Select Case Zone
					Case "1"
						Select Case MainMenuGlobal.ASCE.Building.Ht
							Case <= 60
								Select Case StandardSlope
									Case <= 30
										ExternalCnet = Get_Cnet(10, 100, -1.26, -1.09, -1.57, -1.4, Area)
									Case Else
										ExternalCnet = 0
								End Select
							Case Else
								Select Case StandardSlope
									Case <= 10
										ExternalCnet = Get_Cnet(10, 500, -1.34, -0.92, -1.66, -1.23, Area)
									Case Else
										ExternalCnet = 0
								End Select
						End Select
					Case "2"
						Select Case MainMenuGlobal.ASCE.Building.Ht
							Case <= 60
								Select Case StandardSlope
									Case <= 30
										ExternalCnet = Get_Cnet(10, 100, -1.51, -1.43, -1.83, -1.74, Area)
									Case Else
										ExternalCnet = 0
								End Select
							Case Else
								Select Case StandardSlope
									Case <= 10
										ExternalCnet = Get_Cnet(10, 500, -2.11, -1.51, -2.42, -1.83, Area)
									Case Else
										ExternalCnet = 0
								End Select
						End Select
					Case "3"
						Select Case MainMenuGlobal.ASCE.Building.Ht
							Case <= 60
								Select Case StandardSlope
									Case <= 30
										ExternalCnet = Get_Cnet(10, 100, -2.62, -1.85, -2.93, -2.17, Area)
									Case Else
										ExternalCnet = 0
								End Select
							Case Else
								Select Case StandardSlope
									Case <= 10
										ExternalCnet = Get_Cnet(10, 500, -2.87, -2.11, -3.19, -2.42, Area)
									Case Else
										ExternalCnet = 0
								End Select
						End Select
					' This is reached only for monoslope or flat roofs; the second Select below
					' sets the overhang zones again for every roof type.
					Case "1_OH", "2_OH", "3_OH"
						ExternalCnet = 0
				End Select
		End Select

		' For these overhang zones, the enclosed and partially enclosed pairs are identical, so
		' enclosure type only decides whether Get_Cnet returns 0. The constants assigned directly
		' here (-1.45, -0.94, -1.87) apply whatever the enclosure.
		Select Case Zone
			Case "1_OH"
				' On slopes up to 27 degrees, 1_OH is piecewise. It is -1.45 at areas of 10 or
				' less and -0.94 at 500 or more. Between these it interpolates from 10 to 100
				' toward -1.36, then from 100 to 500 from -1.36. Steeper slopes give 0.
				Select Case StandardSlope
					Case <= 27
						If Area <= 10 Then
							ExternalCnet = -1.45
						ElseIf Area >= 500 Then
							ExternalCnet = -0.94
						ElseIf Area > 10 And Area <= 100 Then
							ExternalCnet = Get_Cnet(10, 100, -1.45, -1.36, -1.45, -1.36, Area)
						ElseIf Area > 100 And Area <= 500 Then
							ExternalCnet = Get_Cnet(100, 500, -1.36, -0.94, -1.36, -0.94, Area)
						End If
					Case Else
						ExternalCnet = 0
				End Select
			Case "2_OH"
				' 2_OH is a constant -1.87 up to 27 degrees and is interpolated over 10 to 500
				' only on steeper slopes up to 45.
				If StandardSlope <= 27 Then
					ExternalCnet = -1.87
				ElseIf StandardSlope > 27 And StandardSlope <= 45 Then
					ExternalCnet = Get_Cnet(10, 500, -1.7, -1.53, -1.7, -1.53, Area)
				Else
					ExternalCnet = 0
				End If
			Case "3_OH"
				If StandardSlope <= 27 Then
					ExternalCnet = Get_Cnet(10, 100, -3.15, -2.13, -3.15, -2.13, Area)
				ElseIf StandardSlope > 27 And StandardSlope <= 45 Then
					ExternalCnet = Get_Cnet(10, 100, -1.7, -1.53, -1.7, -1.53, Area)
				Else
					ExternalCnet = 0
				End If

			Case "4"
				If MainMenuGlobal.ASCE.Building.Ht <= 60 Then
					ExternalCnet = Get_Cnet(10, 500, -1.09, -0.83, -1.4, -1.15, Area)
				Else
					ExternalCnet = Get_Cnet(10, 500, -0.92, -0.75, -1.23, -1.06, Area)
				End If
			Case "5"
				If MainMenuGlobal.ASCE.Building.Ht <= 60 Then
					ExternalCnet = Get_Cnet(10, 500, -1.34, -0.83, -1.66, -1.15, Area)
				Else
					' Above height 60, the zone 5 area range starts at 20, while zone 4 keeps 10.
					ExternalCnet = Get_Cnet(20, 500, -1.68, -1, -2, -1.32, Area)
				End If
			Case "4_P"
				ExternalCnet = Get_Cnet(10, 10, -1.68, -1.68, -2, -2, Area)
			Case "5_P"
				ExternalCnet = Get_Cnet(10, 10, -2.45, -2.45, -2.76, -2.76, Area)
		End Select

		Return ExternalCnet
	End Function

	Public Function ReferenceEqn() As String
		Return $"FBC 17 {Ref.Eqn}16-35"
	End Function

	Public Function ReferenceTable() As String
		Return $"FBC 17 {Ref.Tbl}1609.6.2"
	End Function

	''' <summary>
	''' V is read from the standard in miles per hour, and Kzt is evaluated at the standard's
	''' height. The coefficient comes from Cnetu when IsUplift is set and from Cnetd otherwise,
	''' using the area in square feet. The label reads Pmin for uplift and Pmax otherwise.
	''' </summary>
	Public Overridable Function Pressure(CC As ClsCC, IsUplift As Boolean) As WindPress Implements ICC_FBC17.Pressure
		Dim V As Velocity = New Velocity(Me, "V", "Design Wind Velocity")
		V.SetDefaultValue = Velocity.From.MilePerHour(MainMenuGlobal.ASCE?.Standard.V)

		Dim V1 = V
		Dim Kz As Parameter = MainMenuGlobal.ASCE?.Standard?.Kz()
		Dim Kzt As Parameter = MainMenuGlobal.ASCE?.Standard?.Kzt(MainMenuGlobal.ASCE?.Standard?.Ht())
		Dim Cnet = If(IsUplift, Cnetu(CC.Zone, CC.Area.SquareFeet), Cnetd(CC.Zone, CC.Area.SquareFeet))

		Dim pr = New WindPress(Me, Html.Subscript("P", $"{If(IsUplift, "min", "max")}"), $"0.00256•{Html.Superscript("V", "2")}•{Kz}•{Cnet}  {Html.Subscript(ReferenceEqn)}")
		' The value in psf is 0.00256·V²·Kz·Cnet·Kzt. With V of 150, Kz and Kzt of 1 and Cnet of
		' -1.0, this gives 0.00256 × 22500 × -1.0 = -57.6 psf.
		pr.SetDefaultValue = WindPress.From.Psf(0.00256 * V1 ^ 2 * Kz * Cnet * Kzt)
		pr.SetDefaultPsfKPa = True

		Return pr
	End Function

	''' <summary>
	''' Delegates the detailed table to the collection itself, passing Nothing as its argument.
	''' </summary>
	Public Overrides Function BuildTableDetailed(CCLoc As ClsCC_Collection) As ClsOutput_Collection
		Return CCLoc.BuildTableDetailed(Nothing)
	End Function

	''' <summary>
	''' Returns Nothing, so callers must handle a missing figure.
	''' </summary>
	Public Function GetFigure(zone As String) As CCFigureBase Implements ICC_FBC17.GetFigure
		Return Nothing
	End Function
	''' <summary>
	''' Section 1609 has no figures, notes, warnings or overhang pressures of its own.
	''' </summary>
	Public Function GetFigureResults(zone As String) As IEnumerable(Of String) Implements ICC_FBC17.GetFigureResults
		Return New List(Of String)
	End Function
	Public ReadOnly Property AppurtenanceFigures As CC_PartFigureBase Implements ICC_FBC17.AppurtenanceFigures
	Public Function Figure() As String Implements ICC_FBC17.Figure
		Return ""
	End Function
	Public Function GetWarnings() As ClsWarning_Collection Implements ICC_FBC17.GetWarnings
		Return New ClsWarning_Collection
	End Function
	Public Function SpecialNotesIEntry() As IEnumerable(Of IEntry) Implements ICC_FBC17.SpecialNotesIEntry
		Return New List(Of IEntry)
	End Function
	''' <summary>
	''' Returns a new default WindPress; overhang zones are evaluated through Pressure and Cnetu
	''' instead.
	''' </summary>
	Public Function PressureOverhang(CC As ClsCC, IsUplift As Boolean) As WindPress Implements ICC_FBC17.PressureOverhang
		Return New WindPress
	End Function
End Class

''' <summary>
''' Holds the one shared instance that ClsFBC17_CC_Anal returns from its CCFBC17 property. The
''' property is writable, so replacing it changes the calculator every analysis uses.
''' </summary>
Public Module CCFBC17
	Public Property FBC17 As New ClsFBC17_CC1609

End Module
