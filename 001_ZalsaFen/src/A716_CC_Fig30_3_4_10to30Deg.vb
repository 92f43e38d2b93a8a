' Defines the multi-gable roof figure for slopes up to 30°. Its three roof zones share one
' positive GCp line, and each has its own negative line and geometry delegate. The criteria cap
' height at 60 and slope at 30. A special criterion sends slopes of 10 or less to Fig 30.3-2A,
' carrying the note that NoteSpecial builds.
Imports ZalsaDex

<System.Serializable()> Public Class A716_CC_Fig30_3_4_10to30Deg
    Inherits CCFigureBase


    'Property to identify which low slope figure is referenced
    Private _RefRoofFig As String
    Public Property RefRoofFig() As String
        Get
            Return _RefRoofFig
        End Get
        Set
            _RefRoofFig = Value
        End Set
    End Property


    'Notes
    Public ReadOnly Property NoteSpecial() As IEnumerable(Of String)
        Get
            ' The note reads Reference and RefRoofFig each time the property is read. The
            ' constructor must therefore set both before it passes NoteSpecial to the special
            ' criterion, or the text would lack them.
            Dim s As String = ""
            s += "FIGURE " & Reference & " Note: For θ ≤ 10°, values of (GCp) from Fig. " & RefRoofFig & " shall be used."
            Return {s}
        End Get
    End Property


    Public Sub New()
        Reference = Ref.Fig & "30.3-4"
        RefRoofFig = "30.3-2A"
        ImageName = "A716_Fig30_3_4"

        ' One positive line serves all three zones, while the negative line differs per zone.
        Dim GCpPositive As New CCZoneLines(10, 100, 0.6, 0.4)


        'Add lower roof zone 1
        Zones.Add(New CCZones(Me) With {.Zones = {"1"}, .GCpPositive = GCpPositive, .GCpNegative = New CCZoneLines(10, 100, -1.6, -1.4), .DelegateGeometries = Function(x) A716CC.MultiGableZone1(x)})

        'Add lower roof zone 2
        Zones.Add(New CCZones(Me) With {.Zones = {"2"}, .GCpPositive = GCpPositive, .GCpNegative = New CCZoneLines(10, 100, -2.2, -1.7), .DelegateGeometries = Function(x) A716CC.MultiGableZone2(x)})

        'Add lower roof zone 3
        Zones.Add(New CCZones(Me) With {.Zones = {"3"}, .GCpPositive = GCpPositive, .GCpNegative = New CCZoneLines(10, 100, -2.7, -1.7), .DelegateGeometries = Function(x) A716CC.MultiGableZone3(x)})


        'Add Criteria
        Criteria = New ClsMethodCriteria With {.ValidStructureTypes = {"Building", "Solar Panels on Roof"}, .ValidBuildingTypes = {"Enclosed", "Partially Enclosed", "Partially Open", "L Shaped"}, .ValidRoofTypes = {"MultiGabled"}, .HtCriteria = New ClsValueCriteriaCollection From {New ClsValueCriteria("<=", 60)}, .SlopeCriteria = New ClsValueCriteriaCollection From {New ClsValueCriteria("<=", 30)}}
        CustomAreas = {20, 50}
        SpecialCriteria.Add(New CCSpecialCriteria() With {.AlternateClass = New A716_CC_Fig30_3_2a, .AlternateNotes = NoteSpecial, .SlopeCriteria = New ClsValueCriteriaCollection From {New ClsValueCriteria("<=", 10)}})


    End Sub


End Class
