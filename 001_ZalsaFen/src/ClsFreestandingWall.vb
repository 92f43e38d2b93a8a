' Defines a serializable freestanding wall sign whose constructor sets its name, tooltip and grid
' tile, then header and help from that name.
Imports ZalsaDex

<Serializable>
Public Class ClsFreestandingWall
    Inherits ClsSolidSign

#Region "Constructor"
    ''' <summary>
    ''' Initialize a new Freestanding wall object with default options
    ''' </summary>
    Public Sub New()

        ' Absolute Default Values
        Name = "Freestanding Wall"
        TTip = ValretroFunctions.MultiLine({"An Solid Free Standing wall " _
                                        & "comprised of openings making up 30% or less of the gross area."})
        ' Must come after the Name and TTip assignments, since the tile reads their values here.
        GridSelectItem = New GridSelectImageSettings() With {
            .Text = Name,
            .ToolTip = TTip,
            .ImageSource = "/Resources/General/Wizard/Structures/Wall.png"}

        Header = Name
        ' Help is looked up by the final Name.
        UpdateHelp(Name)

    End Sub

#End Region


End Class
