' Adapts the ClsASCE7_22 calculations to this edition of the Florida Building Code. The
' constructor replaces the labels, selection tile, structure-type handlers and method list.
' VeffOutput supplies the wind-speed block with this edition's equation reference. The "FBC"
' method is limited to rigid tile and garage or rolling doors, and it is made the default.
Imports ZalsaDex
Imports ZalsaDex.General
Imports ZalsaDex.PublicUnits
Imports System.Windows
Imports System.Windows.Media

<Serializable>
Public Class ClsFBC_23
    Inherits ClsASCE7_22

    ''' <summary>
    ''' Only the tooltip depends on WindBasis; the shown value is Veff() in both cases. No blank row
    ''' follows the parameter.
    ''' </summary>
    Protected Overrides Function VeffOutput() As ClsOutput_Collection

        Dim VeffTTip As String
        If MainMenuGlobal.ASCE.Settings.WindBasis = "ASD" Then
            VeffTTip = String.Format("Convert to ASD wind speed: {0}" & ChrW(&H2022) & "{1} [Eqn 16-17]", Html.Subscript("V", "ult"), Html.Superscript("0.6", "0.5"))
        Else
            VeffTTip = "Use Ultimate Wind Speed"
        End If

        Dim oCol As New ClsOutput_Collection
        oCol.AddLine("Wind Speed Basis to be used in calculations:", Colors.Blue, System.Windows.HorizontalAlignment.Left, 12, HTMLFontStyle.Bold)

        oCol.Add(New Parameter("V", VeffTTip, Veff(), Unit.Velocity.Mph_mPers, "ENGLISH"))

        Return oCol
    End Function

    Sub New()
        CodeNameDigits = "23"
        CodeNameShort = "FBC 2023"
        ASCE7StateDescription = "FBC 2023 refers to ASCE 7-22 for these calculations."
        CodeNameLong = "Florida Building code 2023"
        CodeDesc = "FBC 2023 has some special methods for buildings that meet certain criteria, but ASCE 7-22 is generally followed in Florida."

        TTip = ValretroFunctions.MultiLine({"The Florida Building Code 8th edition published in 2023."})

        ' CodeNameShort and TTip must already be set when this initializer reads them.
        GridSelectItem = New GridSelectImageSettings With
            {
            .Text = CodeNameShort,
             .ToolTip = TTip,
            .ImageSource = "/Resources/General/Wizard/Standards/FBC23.png"
            }

        Structures = New ClsStructureTypesFBC23

        With Structures
            .GenerateLoadOutputDefault = AddressOf Generate_Output_MWFRS_Ch29

            .GenerateLoadOutputList("Building") = AddressOf Generate_Output_Building
            ' The tile and garage handlers are bound to helper objects created here, one of each
            ' per ClsFBC_23 instance.
            .GenerateLoadOutputList("Rigid Tile") = AddressOf New ClsFBC23_RigidTile().Generate_Output_RigidTile
            .GenerateLoadOutputList("Garage & Rolling Doors") = AddressOf New ClsFBC23_Garage().Generate_Output_Garage

            ' Canopies have their own Generate_Output_Canopy handler. Bins, silos and tanks share
            ' Generate_Output_Bin, and chimneys, trussed towers and open signs share
            ' Generate_Output_OtherMWFRS.
            .GenerateLoadOutputList("Canopy") = AddressOf Generate_Output_Canopy

            .GenerateLoadOutputList("Bin") = AddressOf Generate_Output_Bin
            .GenerateLoadOutputList("Silo") = AddressOf Generate_Output_Bin
            .GenerateLoadOutputList("Tank") = AddressOf Generate_Output_Bin

            .GenerateLoadOutputList("Chimney") = AddressOf Generate_Output_OtherMWFRS
            .GenerateLoadOutputList("Trussed Tower") = AddressOf Generate_Output_OtherMWFRS
            .GenerateLoadOutputList("Open Sign") = AddressOf Generate_Output_OtherMWFRS

            .GenerateLoadOutputList("Roof Pavers") = AddressOf Generate_Output_RoofPavers

        End With

        Dim csrt As ClsMethodCriteria

        Dim mc As New ClsMethodCriteria
        mc.Description = "FBC 2023 Section 1609.6.3 Rigid Tile Criteria"
        mc.ValidStructureTypes = {"Rigid Tile"}
        csrt = mc

        Dim csg As ClsMethodCriteria

        mc = New ClsMethodCriteria
        mc.Description = "FBC 2023 - Section 1609.7 Garage Door Criteria"
        mc.ValidStructureTypes = {"Garage & Rolling Doors"}
        csg = mc

        ' The two sets name different structure types, and neither lists "Building".
        Dim mcc As New ClsMethodCriteriaCollection From {csrt, csg}


        mcc.AllCriteriaMustBeMet = False

        MethodsMWFRS.Add(New ClsMethod With {.Name = "FBC", .ToolTip = "Special criteria provided in FBC 1609.6.3 for calculating wind loads on Rigid Tile roof coverings, Garage Doors and Rolling Doors.", .MethodCriteriaCol = mcc})

        ' This resolves to the "FBC" method added just above, so that Add must come first.
        MethodMWFRSDefault = MethodsMWFRS("FBC")

        CCAnalysis = New ClsFBC23_CC_Anal

    End Sub

End Class
