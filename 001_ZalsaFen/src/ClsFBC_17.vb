' Adapts the ClsASCE7_10 wind-load calculations to this edition of the Florida Building Code. The
' constructor relabels the code, maps structure types to output generators, builds four criteria
' sets for a method named "FBC", and keeps "Ch 27 Pt 1" as the default method.
' Generate_Output_MWFRS runs the alternate procedure only when "FBC" is selected. On that path it
' fills a per-direction table whose rows each carry their own elevation list, then renders the
' table with Model3D.
Imports ZalsaDex
Imports ZalsaDex.General
Imports ZalsaDex.PublicUnits
Imports System.Windows
Imports System.Windows.Media

<Serializable>
Public Class ClsFBC_17
    Inherits ClsASCE7_10

    ''' <summary>
    ''' The WindBasis setting only picks the tooltip text. The value shown is Veff() in both
    ''' branches, so it follows the basis only if Veff() does. A blank row ends the block.
    ''' </summary>
    Protected Overrides Function VeffOutput() As ClsOutput_Collection

        Dim VeffTTip As String
        If MainMenuGlobal.ASCE.Settings.WindBasis = "ASD" Then
            VeffTTip = String.Format("Convert to ASD wind speed: {0}" & ChrW(&H2022) & "{1} [Eqn 16-33]", Html.Subscript("V", "ult"), Html.Superscript("0.6", "0.5"))
        Else
            VeffTTip = "Use Ultimate Wind Speed"
        End If

        Dim oCol As New ClsOutput_Collection
        oCol.AddLine("Wind Speed Basis to be used in calculations:", Colors.Blue, System.Windows.HorizontalAlignment.Left, 12, HTMLFontStyle.Bold)

        oCol.Add(New Parameter("V", VeffTTip, Veff(), Unit.Velocity.Mph_mPers, "ENGLISH"))
        oCol.AddBlank()

        Return oCol
    End Function

    Sub New()
        CodeNameDigits = "17"
        CodeNameShort = "FBC 2017"
        ASCE7StateDescription = "FBC 2017 refers to ASCE 7-10 for these calculations."
        CodeNameLong = "Florida Building code 2017"
        CodeDesc = "FBC 2017 has some special methods for buildings that meet certain criteria, but ASCE 7-10 is generally followed in Florida."

        TTip = ValretroFunctions.MultiLine({"The Florida Building Code 6th edition published in 2017."})

        ' The initializer reads CodeNameShort and TTip as they stand, so both must be assigned
        ' before this line.
        GridSelectItem = New GridSelectImageSettings With
            {
            .Text = CodeNameShort,
             .ToolTip = TTip,
            .ImageSource = "/Resources/General/Wizard/Standards/FBC17.png"
            }

        Structures = New ClsStructureTypesFBC17

        With Structures
            .GenerateLoadOutputDefault = AddressOf Generate_Output_MWFRS_Ch29

            ' These keys match the ValidStructureTypes strings below, so a rename has to be made
            ' in both places. The tile and garage handlers are bound to helper objects created
            ' here, one of each per instance.
            .GenerateLoadOutputList("Building") = AddressOf Generate_Output_Building
            .GenerateLoadOutputList("Rigid Tile") = AddressOf New ClsFBC17_RigidTile().Generate_Output_RigidTile
            .GenerateLoadOutputList("Garage & Rolling Doors") = AddressOf New ClsFBC17_Garage().Generate_Output_Garage
        End With

        'New method criteria
        Dim csb As ClsMethodCriteria

        Dim mc As New ClsMethodCriteria
        mc.Description = "FBC 17 Section 1609 Building Criteria"
        mc.ValidStructureTypes = {"Building"}
        mc.ValidBuildingTypes = {"Enclosed", "L Shaped", "Partially Enclosed"}
        mc.ValidRoofTypes = {"Flat", "Monoslope", "Gabled", "Hipped", "Mansard", "Arched", "L-Shaped"}
        mc.RigidStructureOnly = True
        mc.MustBeSimpleDiaphragm = True
        mc.ChannelingAllowed = False
        mc.HtCriteria = New ClsValueCriteriaCollection From {New ClsValueCriteria("<=", 75), New ClsValueCriteria("<= Least Horizontal Dimension", 0)}
        mc.SlopeCriteria = New ClsValueCriteriaCollection From {New ClsValueCriteria("<", 45)}
        csb = mc

        Dim csot As ClsMethodCriteria

        ' mc is pointed at a new object rather than edited, because csb still refers to the
        ' previous one. Editing it here would rewrite the building criteria.
        mc = New ClsMethodCriteria
        ' Unlike the building set, this one sets no building type, roof type or slope limits.
        mc.Description = "FBC 17 Section 1609 Other Structure Criteria"
        mc.ValidStructureTypes = {"Solid Sign", "Freestanding Wall", "Rooftop Equipment"}
        mc.RigidStructureOnly = True
        mc.MustBeSimpleDiaphragm = True
        mc.ChannelingAllowed = False
        mc.HtCriteria = New ClsValueCriteriaCollection From {New ClsValueCriteria("<=", 75), New ClsValueCriteria("<= Least Horizontal Dimension", 0)}
        csot = mc

        Dim csrt As ClsMethodCriteria

        mc = New ClsMethodCriteria
        mc.Description = "FBC 2017 - Section 1609.5.2 Rigid Tile Criteria"
        mc.ValidStructureTypes = {"Rigid Tile"}
        csrt = mc

        Dim csg As ClsMethodCriteria

        mc = New ClsMethodCriteria
        mc.Description = "FBC 2017 - Section 1609.7 Garage Door Criteria"
        mc.ValidStructureTypes = {"Garage & Rolling Doors"}
        csg = mc

        Dim mcc As New ClsMethodCriteriaCollection From {csb, csot, csrt, csg}
        mcc.AllCriteriaMustBeMet = False

        MethodsMWFRS.Add(New ClsMethod With {.Name = "FBC", .ToolTip = "Alternative to ASCE 7 When h<= 75 ft [22.86 m], h/W <= 4 and Nat Freq <= 1 Hz.  Building Not sensitive to dynamic effects.  Building Not on a site for which channeling effects Or buffeting in the wake of upwind obstructions warrant special consideration.  Simple Diaphragm building.  Is Not open building, multi-span gable roof, stepped roof, sawtooth roof, domed roof, roof with slopes > 45 Deg, solid free-standing walls And solid signs, And rooftop equipment.", .MethodCriteriaCol = mcc})

        ' No MyBase.New call is written, so the base constructor runs first. This lookup relies on
        ' it having put "Ch 27 Pt 1" in MethodsMWFRS, because this body never adds that key.
        MethodMWFRSDefault = MethodsMWFRS("Ch 27 Pt 1")

        CCAnalysis = New ClsFBC17_CC_Anal
    End Sub

    ''' <summary>
    ''' Output order is header, optional figure, input echo, roof area, load factor, G, then the
    ''' direction table. CheckOut receives Roof Area, LF and G in that order.
    ''' </summary>
    Public Overrides Function Generate_Output_MWFRS() As ClsOutput_Collection
        ' Every other method selection returns the base output before Model3D is touched.
        If MWFRSType <> "FBC" Then Return MyBase.Generate_Output_MWFRS()
        Dim oCol As New ClsOutput_Collection
        ' WindElems is emptied first on this path. Model3D is next used only when the table is
        ' rendered at the end.
        Model3D.WindElems.Clear()

        oCol.AddHdr(0, "MWFRS Calculations per FBC 17 Sec 1609.6", "Main Wind Force Resisting System (MWFRS) per Alternate Height Method of FBC 17 Sec 1609.6:", "", "NEUTRAL", System.Windows.HorizontalAlignment.Left)

        If AnalysisMethods.ShowGraphics Then
            oCol.AddBlank()
            Dim pname As String

            If Building.BuildingType = "L Shaped" Then
                pname = "LShaped_Fig"
            Else
                pname = "zFig6Picture1_2"
            End If
            oCol.AddImage(pname, 350, HorizontalAlignment.Center)
        End If

        oCol.Add(InputEchoCh26(False))

        Dim RoofArea As Units.Area = Building.Panels.Roof_Area()
        oCol.Add({Building.Panels.Roof_Area()})

        CheckOut.Add("Roof Area", Building.Panels.Roof_Area.SquareFeet.Value)

        Dim t As New ClsFBC17_Table1609_6_2_Collection

        ' Building types not named here add no rows to t.
        Select Case Building.BuildingType
            ' These two types get a normal-to-ridge row and a parallel-to-ridge row. Monoslope or
            ' Sawtooth roofs also get a normal-to-eave row, giving three rows.
            Case "Enclosed", "Partially Enclosed"
                Dim Elev As Double
                Dim IsParapet As Boolean = Building.Parapet.IsParapet
                ' A parapet always sets the bound. Otherwise Gabled, Hipped and Arched roofs use
                ' EHt and every other roof uses RHt. A Flat roof without a parapet is bounded by
                ' RHt; with a parapet it is bounded by HtParapet.
                Select Case Building.RoofType
                    Case "Gabled", "Hipped", "Arched"
                        If IsParapet Then
                            Elev = Building.HtParapet
                        Else
                            Elev = Building.EHt
                        End If
                    Case Else
                        If IsParapet Then
                            Elev = Building.HtParapet
                        Else
                            Elev = Building.RHt
                        End If
                End Select
                Dim List1 = ValretroFunctions.List_InRange(MainMenuGlobal.ASCE.Elev_List, 0, Elev)

                t.Add("MWFRS Wind Normal to Ridge", Building.Slope_Deg, Building.Length_Of_Ridge, Building.WidthNorm_To_Ridge, Building.Ht(), RoofArea.SquareFeet, "Normal to Ridge", Building, List1)

                ' Without a parapet this row is bounded by EHt, so a Monoslope roof gets RHt for
                ' the ridge row but EHt here.
                If Building.RoofType = "Monoslope" Or Building.RoofType = "Sawtooth" Then
                    If IsParapet Then
                        Elev = Building.HtParapet
                    Else
                        Elev = Building.EHt
                    End If
                    Dim List2 = ValretroFunctions.List_InRange(MainMenuGlobal.ASCE.Elev_List, 0, Elev)
                    t.Add("MWFRS Wind Normal to Eave", Building.Slope_Deg, Building.Length_Of_Ridge, Building.WidthNorm_To_Ridge, Building.Ht(), RoofArea.SquareFeet, "Normal to Eave", Building, List2)
                End If

                ' Parallel to the ridge, only Hipped switches to EHt. Gabled and Arched roofs,
                ' which were bounded by EHt above, use RHt here.
                If IsParapet Then
                    Elev = Building.HtParapet
                Else
                    Elev = If(Building.RoofType = "Hipped", Building.EHt, Building.RHt)
                End If
                Dim List3 = ValretroFunctions.List_InRange(MainMenuGlobal.ASCE.Elev_List, 0, Elev)
                Dim GoverningSlope As Double = Building.Slope_Deg
                If Building.RoofType = "Hipped" Then GoverningSlope = Building.Hipped.End_Slope.Degrees
                ' The length and width arguments are swapped relative to the normal-to-ridge row.
                ' A Hipped roof passes its end slope instead of Slope_Deg.
                t.Add("MWFRS Wind Parallel to Ridge", GoverningSlope, Building.WidthNorm_To_Ridge, Building.Length_Of_Ridge, Building.Ht(), RoofArea.SquareFeet, "Parallel to Ridge", Building, List3)

            Case "L Shaped"
                ' The X rows use Slope2 with L3 before L2, and the Y rows use Slope1 with L2
                ' before L3. The +X row gets an empty elevation list, while -Y and -X are bounded
                ' by LShaped.Eht. The +Y row is bounded by LShaped.RHt only when RoofType2 is
                ' "Gabled", and by Eht otherwise.
                Dim List0 As New List(Of Double)
                Dim List1 = ValretroFunctions.List_InRange(MainMenuGlobal.ASCE.Elev_List, 0, Building.LShaped.Eht)
                Dim List2 = ValretroFunctions.List_InRange(MainMenuGlobal.ASCE.Elev_List, 0, Building.LShaped.Eht)
                Dim List3 = If(Building.LShaped.RoofType2 = "Gabled", ValretroFunctions.List_InRange(MainMenuGlobal.ASCE.Elev_List, 0, Building.LShaped.RHt), ValretroFunctions.List_InRange(MainMenuGlobal.ASCE.Elev_List, 0, Building.LShaped.Eht))

                t.Add("MWFRS Wind Direction +X", Building.LShaped.Slope2, Building.LShaped.L3.Feet, Building.LShaped.L2.Feet, Building.Ht(), RoofArea.SquareFeet, "Wind Dir +X", Building, List0)
                t.Add("MWFRS Wind Direction -Y", Building.LShaped.Slope1, Building.LShaped.L2.Feet, Building.LShaped.L3.Feet, Building.Ht(), RoofArea.SquareFeet, "Wind Dir -Y", Building, List1)
                t.Add("MWFRS Wind Direction -X", Building.LShaped.Slope2, Building.LShaped.L3.Feet, Building.LShaped.L2.Feet, Building.Ht(), RoofArea.SquareFeet, "Wind Dir -X", Building, List2)
                t.Add("MWFRS Wind Direction +Y", Building.LShaped.Slope1, Building.LShaped.L2.Feet, Building.LShaped.L3.Feet, Building.Ht(), RoofArea.SquareFeet, "Wind Dir +Y", Building, List3)
        End Select

        oCol.Add(LoadFactor.Output)
        Dim LF = LoadFactor.Value
        CheckOut.Add("LF", LF)
        oCol.AddBlank()

        ' Only this one G result, taken with "Normal to Ridge" and 1, is shown and logged. This
        ' holds even when the rows carry other direction labels, as they do for L-shaped
        ' buildings.
        Dim G_Norm_To_Ridge As Parameter = G("Normal to Ridge", 1)
        oCol.Add(G_Norm_To_Ridge.Output)
        CheckOut.Add("G", G_Norm_To_Ridge.Value)
        oCol.AddBlank()

        ' The table is rendered last and receives the Model3D whose WindElems were cleared at the
        ' start.
        oCol.Add(t.Generate_Output(Me, Me.Model3D))

        Return oCol
    End Function
End Class
