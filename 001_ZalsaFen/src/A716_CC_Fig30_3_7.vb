' Defines component-and-cladding pressure coefficients for domed roofs as two angle-range zones,
' plus the structure, building and roof types the figure accepts.
Option Explicit On
Option Strict On
Imports ZalsaDex

''' <summary>
''' All Domed Roofs
''' </summary>
<Serializable>
Public Class A716_CC_Fig30_3_7
    Inherits CCFigureBase

    ''' <summary>
    ''' All Domed Roofs
    ''' </summary>
    Public Sub New()
        Reference = $"{Ref.Fig}30.3-7"
        ImageName = "A716_Fig30_3_7"
        ' Both values are equal, so GCp stays 0.9 and -0.9 across the 10 to 100 span.
        Zones.Add(New CCZones(Me) With {.Zones = {"0 To 60 Deg"},
            .GCpPositive = New CCZoneLines(10, 100, 0.9, 0.9),
            .GCpNegative = New CCZoneLines(10, 100, -0.9, -0.9)})
        ' Only the positive value differs from the lower zone (0.5 against 0.9).
        Zones.Add(New CCZones(Me) With {.Zones = {"61 To 90 Deg"},
            .GCpPositive = New CCZoneLines(10, 100, 0.5, 0.5),
            .GCpNegative = New CCZoneLines(10, 100, -0.9, -0.9)})

        Dim MethodCriteria As New ClsMethodCriteria
        MethodCriteria.ValidStructureTypes = {"Building", "Solar Panels on Roof"}
        MethodCriteria.ValidBuildingTypes = {"Enclosed", "Partially Enclosed", "Partially Open"}
        MethodCriteria.ValidRoofTypes = {"Domed"}
        ' No height or slope criteria are set, unlike the other figures.
        Criteria = MethodCriteria

        CustomAreas = {20, 50}
    End Sub
End Class
