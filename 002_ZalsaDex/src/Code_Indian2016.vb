''' <summary>
''' Holds fixed text labels for three soil classes and three foundation types, kept as read-only
''' strings that other code can compare against or show.
''' </summary>
Public Module Code_Indian2016

    Friend ReadOnly EQ_IS2015_Soil_Rock As String = "Rocky Hard"
    Friend ReadOnly EQ_IS2015_Soil_Med As String = "Medium"
    Friend ReadOnly EQ_IS2015_Soil_Soft As String = "Soft"

    Friend ReadOnly EQ_IS2015_Found_Fixed As String = "Fixed Base"
    Friend ReadOnly EQ_IS2016_Found_Raft As String = "Raft on Soil"
    Friend ReadOnly EQ_IS2015_Found_Pile As String = "Pile Foundation"


End Module
