' Defines a roof-pavers structure as a building subclass that changes only its identity and help.
' It sets the name, tooltip, grid image and header. Validation falls through to the building's own
' checks, and help is a short header, description and video.
Imports System.Windows

<Serializable>
Public Class ClsRoofPavers
    Inherits ClsBuilding

    Sub New()
        Name = "Roof Pavers"
        TTip = ZalsaDex.MultiLine({"Roof Pavers on a building with a roof slope of ≤ 7°"})

        GridSelectItem = New ZalsaDex.GridSelectImageSettings With {
                .Text = Name,
                .ToolTip = TTip,
                .ImageSource = "/Resources/General/Wizard/Structures/RoofPavers.png"
                }

        Header = "RoofPavers"
        UpdateHelp(Name)
        DisableValidation = False

    End Sub
    ''' <summary>
    ''' The override only forwards to ClsBuilding.Validate, so pavers are checked exactly like a
    ''' building.
    ''' </summary>
    Public Overrides Sub Validate()
        MyBase.Validate()
    End Sub
    Public Overrides ReadOnly Property Help(Optional TOCLevel As Integer = 0, Optional HeaderTextHorizontalAlignment As HorizontalAlignment = HorizontalAlignment.Center) As ZalsaDex.ClsOutput_Collection
        Get
            Dim Output As New ZalsaDex.ClsOutput_Collection

            ' The help is a level-one header, a paragraph pointing users to the building inputs
            ' and the C&C tab, then a video framed by blank lines.
            Output.AddHdr(1, "Roof Pavers", "Roof Pavers:")
            Output.AddLineMulti("This option was introduced in ASCE 7-22.  Chapter 30 provides a means for calculating net uplift pressures for roof pavers, for all buildings of all heights with roof slopes less than or equal to 7°. In order to perform this calculation the user should enter the building parameters (refer to help on building for more detail) and then specify the roof pavers zone and dimensions in the C&C tab.",,,,, 105)
            Output.AddBlank()
            Output.AddVideo("XxwHyPrhRvI")
            Output.AddBlank()

            Return Output.With
        End Get
    End Property

End Class
