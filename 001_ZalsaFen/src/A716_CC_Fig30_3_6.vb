Option Explicit On
Option Strict On
Imports ZalsaDex

''' <summary>
''' Sawtooth Roofs, 0 ≤ L/B
''' </summary>
<Serializable()> Public Class A716_CC_Fig30_3_6
    Inherits CCFigureBase

    Public Property RefGabled0to7Deg As String
    Public Property RefGabled7to10Deg As String

    ''' <summary>
    ''' The note is built on each read from Reference and the gabled references, so those must be
    ''' set before it is read; the constructor sets them first and reads the notes only at the
    ''' special criteria.
    ''' </summary>
    Public ReadOnly Property SpecialNote0to7 As IEnumerable(Of String)
        Get
            Return {$"FIGURE {Reference} Note: For θ ≤ 7°, values of (GCp) from Fig. {RefGabled0to7Deg}"}
        End Get
    End Property
    Public ReadOnly Property SpecialNote7to10 As IEnumerable(Of String)
        Get
            Return {$"FIGURE {Reference} Note: For 7° < θ ≤ 10°, values of (GCp) from Fig. {RefGabled7to10Deg}.  The ASCE 7 note actually indicates to use {RefGabled0to7Deg}, but since that figure is only valid up to 7°, it was assume by Valretro that the intent would be to use {RefGabled7to10Deg} above 7°."}
        End Get
    End Property

    ''' <summary>
    ''' Sawtooth Roofs, 0 ≤ L/B
    ''' </summary>
    Public Sub New()

        Reference = $"{Ref.Fig}30.3-6"
        RefGabled0to7Deg = "30.3-2A"
        RefGabled7to10Deg = "30.3-2B"
        ImageName = "A716_Fig30_3_6"
        Zones.Add(New CCZones(Me) With {.Zones = {"1"},
                .GCpPositive = New CCZoneLines(10, 500, 0.7, 0.4),
                .GCpNegative = New CCZoneLines(10, 500, -2.2, -1.1), .DelegateGeometries = AddressOf A716CC.SawToothZone1})
        Zones.Add(New CCZones(Me) With {.Zones = {"2"},
                .GCpPositive = New CCZoneLines(10, 100, 1.1, 0.8),
                .GCpNegative = New CCZoneLines(10, 500, -3.2, -1.6), .DelegateGeometries = AddressOf A716CC.SawToothZone2})
        Zones.Add(New CCZones(Me) With {.Zones = {"3A"},
                .GCpPositive = New CCZoneLines(10, 100, 0.8, 0.7),
                .GCpNegative = New CCZoneLines(10, 100, 500, -4.1, -3.7, -2.1), .DelegateGeometries = AddressOf A716CC.SawToothZone3a})
        ' Zone 3BCD negative starts at 100 rather than 10, while its positive line starts at 10.
        Zones.Add(New CCZones(Me) With {.Zones = {"3BCD"},
                .GCpPositive = New CCZoneLines(10, 100, 0.8, 0.7),
                .GCpNegative = New CCZoneLines(100, 500, -2.6, -1.9), .DelegateGeometries = AddressOf A716CC.SawToothZone3BCD}) 'gcpneg to 500 ft

        'Define Building Criteria for Method
        Dim MethodCriteria As New ClsMethodCriteria 'value of entire for this figure
        MethodCriteria.ValidStructureTypes = {"Building", "Solar Panels on Roof"}
        MethodCriteria.ValidBuildingTypes = {"Enclosed", "Partially Enclosed", "Partially Open"}
        MethodCriteria.ValidRoofTypes = {"Sawtooth"}
        MethodCriteria.HtCriteria = New ClsValueCriteriaCollection From {
            New ClsValueCriteria("<=", 60)} 'less than min case in code is 60 ft, so no need for warning valid for all heights
        Criteria = MethodCriteria

        ' 200 is offered because several lines here extend to 500.
        CustomAreas = {20, 50, 200}


        ' The two slope ranges meet at 7 without overlap: 7 and below goes to Fig. 30.3-2A, above
        ' 7 up to 10 goes to Fig. 30.3-2B.
        SpecialCriteria.Add(New CCSpecialCriteria With {      'Special condition for less than or equal to 7 deg, use 30.3-2A (theta<=7) instead
            .AlternateClass = New A716_CC_Fig30_3_2a, .AlternateNotes = SpecialNote0to7, .SlopeCriteria = New ClsValueCriteriaCollection From {New ClsValueCriteria("<=", 7)}})
        SpecialCriteria.Add(New CCSpecialCriteria With {      'Special condition for greater than 7 and up to 10 deg, use 30.3-2B instead
            .AlternateClass = New A716_CC_Fig30_3_2b, .AlternateNotes = SpecialNote7to10, .SlopeCriteria = New ClsValueCriteriaCollection From {New ClsValueCriteria(">", 7), New ClsValueCriteria("<=", 10)}})

    End Sub

End Class
