' Adapts the ClsASCE7_16 calculations to this edition of the Florida Building Code by replacing
' the labels, selection tile, structure-type handlers and method list. Generate_Output_MWFRS is
' not overridden here. The "FBC" method added by the constructor covers only rigid tile and garage
' or rolling doors, and it is made the default.
Imports ZalsaDex
Imports ZalsaDex.General
Imports ZalsaDex.PublicUnits
Imports System.Windows
Imports System.Windows.Media

<Serializable>
Public Class ClsFBC_20
    Inherits ClsASCE7_16

    ''' <summary>
    ''' The WindBasis setting changes only the tooltip; the value shown is Veff() either way. No
    ''' blank row follows the parameter.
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

        Return oCol
    End Function


    Sub New()
        CodeNameDigits = "20"
        CodeNameShort = "FBC 2020"
        ASCE7StateDescription = "FBC 2020 refers to ASCE 7-16 for these calculations."
        CodeNameLong = "Florida Building code 2020"
        CodeDesc = "FBC 2020 has some special methods for buildings that meet certain criteria, but ASCE 7-16 is generally followed in Florida."

        TTip = ValretroFunctions.MultiLine({"The Florida Building Code 7th edition published in 2020."})

        ' CodeNameShort and TTip must already be set when this initializer reads them.
        GridSelectItem = New GridSelectImageSettings With
            {
            .Text = CodeNameShort,
             .ToolTip = TTip,
            .ImageSource = "/Resources/General/Wizard/Standards/FBC20.png"
            }

        Structures = New ClsStructureTypesFBC20

        With Structures
            .GenerateLoadOutputDefault = AddressOf Generate_Output_MWFRS_Ch29

            .GenerateLoadOutputList("Building") = AddressOf Generate_Output_Building
            .GenerateLoadOutputList("Rigid Tile") = AddressOf New ClsFBC20_RigidTile().Generate_Output_RigidTile
            .GenerateLoadOutputList("Garage & Rolling Doors") = AddressOf New ClsFBC20_Garage().Generate_Output_Garage

            ' Canopies go to Generate_Output_CC_Other, while bins, silos and tanks all share
            ' Generate_Output_Bin.
            .GenerateLoadOutputList("Canopy") = AddressOf Generate_Output_CC_Other

            .GenerateLoadOutputList("Bin") = AddressOf Generate_Output_Bin
            .GenerateLoadOutputList("Silo") = AddressOf Generate_Output_Bin
            .GenerateLoadOutputList("Tank") = AddressOf Generate_Output_Bin
        End With

        Dim csrt As ClsMethodCriteria

        Dim mc As New ClsMethodCriteria
        mc.Description = "FBC 2020 - Section 1609.5.3 Rigid Tile Criteria"
        mc.ValidStructureTypes = {"Rigid Tile"}
        csrt = mc

        Dim csg As ClsMethodCriteria

        mc = New ClsMethodCriteria
        mc.Description = "FBC 2020 - Section 1609.6 Garage Door Criteria"
        mc.ValidStructureTypes = {"Garage & Rolling Doors"}
        csg = mc


        ' The two sets name different structure types, and neither lists "Building".
        Dim mcc As New ClsMethodCriteriaCollection
        mcc.Add(csrt)
        mcc.Add(csg)


        mcc.AllCriteriaMustBeMet = False

        MethodsMWFRS.Add(New ClsMethod With {.Name = "FBC", .ToolTip = "Special criteria provided in FBC 1609.5.3 for calculating wind loads on Rigid Tile roof coverings, Garage Doors and Rolling Doors", .MethodCriteriaCol = mcc})

        ' This resolves to the "FBC" entry added on the line above, so that Add must stay before
        ' this lookup.
        MethodMWFRSDefault = MethodsMWFRS("FBC")

        CCAnalysis = New ClsFBC20_CC_Anal
    End Sub
End Class
