' Models arched-roof figure 30.3-8. The base class creates zones A and B, whose values depend on
' ArchRiseToSpan and ArchElevated. Each subclass then calls ArchModifications from its
' constructor, after the base has filled Zones and Criteria, to graft in a roof figure's zones 1,
' 2 and 3 as Zone C for one slope band. The grafted figure shares the slope criteria object and is
' registered as an alternate through a special criterion.
Imports ZalsaDex
Imports ZalsaDex.Extensions

<Serializable()>
Public Class A722_CC_Fig30_3_8
    Inherits CCFigureBase

    Sub New()
        Me.Reference = $"{Ref.Fig}30.3-8"

        ' Each line passes one method for both value slots, so both slots give the same number for
        ' a given arch.
        Me.Zones.Add(New CCZones(Me) With {
            .Zones = {"A"},
            .GCpPositive = New CCZoneLines(Function() 10, Function() 100, AddressOf ZoneA_Positive, AddressOf ZoneA_Positive),
            .GCpNegative = New CCZoneLines(Function() 10, Function() 100, AddressOf ZoneA_Negative, AddressOf ZoneA_Negative),
            .DelegateGeometries = AddressOf A722CC.ArchedZoneA
        })

        Me.Zones.Add(New CCZones(Me) With {
            .Zones = {"B"},
            .GCpPositive = New CCZoneLines(Function() 10, Function() 100, AddressOf ZoneB_Positive, AddressOf ZoneB_Positive),
            .GCpNegative = New CCZoneLines(Function() 10, Function() 100, AddressOf ZoneB_Negative, AddressOf ZoneB_Negative),
            .DelegateGeometries = AddressOf A722CC.ArchedZoneB
        })

        ' The base sets no slope limits; subclasses add them through ArchModifications.
        Me.Criteria = New ClsMethodCriteria With {
            .ValidStructureTypes = {"Building"},
            .ValidBuildingTypes = {"Enclosed", "Partially Enclosed", "Partially Open"},
            .ValidZoneTypes = {"A", "B"},
            .ValidRoofTypes = {"Arched"}
        }

        Me.Warnings.Add("Zone C", "Zone C consists of Zone 2 and 3 as indicated on referenced roof C&C diagram", False)

    End Sub

    Protected Sub ArchModifications(Figure As CCFigureBase, SlopeLwr As Double, SlopeUpr As Double,
                                    ValidZoneTypes As IEnumerable(Of String),
                                    AlternateNotes As IEnumerable(Of String),
                                    Optional InvalidZoneTypes As IEnumerable(Of String) = Nothing)

        '2. Reset slope criteria
        Dim slopeCriteria As ClsValueCriteriaCollection
        ' A lower bound of 0 or less gives a one-sided limit, so (0, 7) yields slope <= 7, while
        ' (7, 20) yields 7 < slope <= 20.
        If SlopeLwr > +0 Then
            slopeCriteria = New ClsValueCriteriaCollection From {
                New ClsValueCriteria(">", SlopeLwr),
                New ClsValueCriteria("<=", SlopeUpr)
            }
        Else
            slopeCriteria = New ClsValueCriteriaCollection From {
                New ClsValueCriteria("<=", SlopeUpr)
            }
        End If
        ' The same collection object is then assigned to Figure as well, so an edit made through
        ' either figure shows up in both.
        Me.Criteria.SlopeCriteria = slopeCriteria

        'Add zone C roof figure criteria
        Me.Criteria.ValidZoneTypes = If(Figure.Criteria.ValidZoneTypes Is Nothing, Me.Criteria.ValidZoneTypes,
                                        Me.Criteria.ValidZoneTypes.Concat(Figure.Criteria.ValidZoneTypes).ToList)

        ' Zone types have just been extended with Figure's (unchanged when Figure has none), while
        ' roof types are forced back to Arched.
        Me.Criteria.ValidRoofTypes = {"Arched"}

        'Apply the same slope criteria to the roof figure
        Figure.Criteria.SlopeCriteria = slopeCriteria

        'Add in Zone C
        Me.AddNonOverhangZones(Figure)

        'Only keep 1,2,3 zone that are applicable
        If InvalidZoneTypes.HasItems Then
            ' Every zone's name list is filtered, including A and B; for example, the 7-to-20
            ' class drops 1' and keeps 1, 2 and 3. A zone whose names are all filtered out stays
            ' in Zones with an empty list.
            For Each Zone As CCZones In Me.Zones
                Zone.Zones = Zone.Zones.Where(Function(x) Not x.In(InvalidZoneTypes)).ToList
            Next
        End If

        ' Each Zone C delegate ignores its argument and builds geometry from Figure. In the
        ' below-7 classes, name 1 was filtered out, so this lookup is guarded.
        Dim z1 As CCZones = Me.Zones.GetZone("1")
        If Not z1 Is Nothing Then
            z1.DelegateGeometries = Function(x) A722CC.ArchedZoneC(Figure)
        End If

        Dim z2 As CCZones = Me.Zones.GetZone("2")
        If Not z2 Is Nothing Then
            z2.DelegateGeometries = Function(x) A722CC.ArchedZoneC(Figure)
        End If

        Dim z3 As CCZones = Me.Zones.GetZone("3")
        If Not z3 Is Nothing Then
            z3.DelegateGeometries = Function(x) A722CC.ArchedZoneC(Figure)
        End If

        ' Figure becomes an alternate class limited to the given zone types and arched roofs;
        ' every subclass passes {""} as the notes.
        Me.SpecialCriteria.Add(New CCSpecialCriteria With {
                               .AlternateClass = Figure,
                               .AlternateNotes = AlternateNotes,
                               .ValidZoneTypes = ValidZoneTypes,
                               .ValidRoofTypes = {"Arched"}})

    End Sub

    ''' <summary>
    ''' Elevated arches give -1.08 below a ratio of 0.2 and -0.6 up to 0.6; other arches give -0.6
    ''' up to 0.6. Any ratio above 0.6 returns -99.
    ''' </summary>
    Private Function ZoneA_Negative() As Double
        Select Case Me.ArchElevated
            Case True
                Select Case Me.ArchRiseToSpan
                    Case Is < 0.2 : Return -1.08
                    Case Is <= 0.6 : Return -0.6
                    Case Else : Return -99
                End Select
            Case False
                Select Case Me.ArchRiseToSpan
                    Case Is <= 0.6 : Return -0.6
                    Case Else : Return -99
                End Select
        End Select
    End Function

    ''' <summary>
    ''' The value is piecewise linear in the ratio: an elevated arch at 0.25 gives 7.2*0.25-2.52 =
    ''' -0.72, and a non-elevated arch at 0.5 gives 1.68*0.5 = 0.84. Above 0.6 it returns 99.
    ''' </summary>
    Private Function ZoneA_Positive() As Double
        Select Case Me.ArchElevated
            Case True
                Select Case Me.ArchRiseToSpan
                    Case Is < 0.2 : Return 1.8 * Me.ArchRiseToSpan - 0.36
                    Case Is < 0.3 : Return 7.2 * Me.ArchRiseToSpan - 2.52
                    Case Is <= 0.6 : Return 3.3 * Me.ArchRiseToSpan - 0.84
                    Case Else : Return 99
                End Select
            Case False
                Select Case Me.ArchRiseToSpan
                    Case Is <= 0.6 : Return 1.68 * Me.ArchRiseToSpan
                    Case Else : Return 99
                End Select
        End Select
    End Function

    ''' <summary>
    ''' The value is linear up to a ratio of 0.6, so 0.5 gives -0.84-0.6 = -1.44; beyond 0.6 it
    ''' returns -99.
    ''' </summary>
    Private Function ZoneB_Negative() As Double
        Select Case Me.ArchRiseToSpan
            Case Is <= 0.6 : Return -0.84 - 1.2 * Me.ArchRiseToSpan
            Case Else : Return -99
        End Select
    End Function

    ''' <summary>
    ''' The value is 0 up to a ratio of 0.6 and 99 beyond it.
    ''' </summary>
    Private Function ZoneB_Positive() As Double
        Select Case Me.ArchRiseToSpan
            Case Is <= 0.6 : Return 0.0
            Case Else : Return 99
        End Select
    End Function

End Class

''' <summary>
''' Grafts in 30.3-2A zones for slopes up to 7, dropping names 1 and 1' so that only zones 2 and 3
''' form Zone C.
''' </summary>
<Serializable()>
Public Class A722_CC_Fig30_3_8_LessThan7Deg
    Inherits A722_CC_Fig30_3_8

    Sub New()
        Me.Reference = $"{Ref.Fig}30.3-8"
        Me.ImageName = "A722_Fig30_3_8_LessThan7Deg"

        Me.ArchModifications(New A722_CC_Fig30_3_2a, 0, 7, {"2", "3"}, {""}, {"1", "1'"})

    End Sub

End Class

''' <summary>
''' The overhang counterpart of the class above, which drops the _OH and _OHS forms of 1 and 1'.
''' </summary>
<Serializable()>
Public Class A722_CC_Fig30_3_8_LessThan7Deg_OH
    Inherits A722_CC_Fig30_3_8

    Sub New()
        Me.Reference = $"{Ref.Fig}30.3-8"
        Me.ImageName = "A722_Fig30_3_8_LessThan7Deg"

        Me.ArchModifications(New A722_CC_Fig30_3_2a_OH, 0, 7, {"2_OH", "3_OH", "2_OHS", "3_OHS"}, {""}, {"1_OH", "1'_OH", "1_OHS", "1'_OHS"})

    End Sub

End Class

''' <summary>
''' Grafts in 30.3-2B for 7 &lt; slope &lt;= 20, dropping only 1'.
''' </summary>
<Serializable()>
Public Class A722_CC_Fig30_3_8_7to20Deg
    Inherits A722_CC_Fig30_3_8

    Sub New()
        Me.Reference = $"{Ref.Fig}30.3-8"
        Me.ImageName = "A722_Fig30_3_8_7to27Deg"

        Me.ArchModifications(New A722_CC_Fig30_3_2b, 7, 20, {"1", "2", "3"}, {""}, {"1'"})

    End Sub

End Class

''' <summary>
''' The overhang counterpart, which drops the 1' overhang names.
''' </summary>
<Serializable()>
Public Class A722_CC_Fig30_3_8_7to20Deg_OH
    Inherits A722_CC_Fig30_3_8

    Sub New()
        Me.Reference = $"{Ref.Fig}30.3-8"
        Me.ImageName = "A722_Fig30_3_8_7to27Deg"

        Me.ArchModifications(New A722_CC_Fig30_3_2b_OH, 7, 20, {"1_OH", "2_OH", "3_OH", "1_OHS", "2_OHS", "3_OHS"}, {""}, {"1'_OH", "1'_OHS"})

    End Sub

End Class


''' <summary>
''' Grafts in 30.3-2C for 20 &lt; slope &lt;= 27, dropping only 1'.
''' </summary>
<Serializable()>
Public Class A722_CC_Fig30_3_8_20to27Deg
    Inherits A722_CC_Fig30_3_8

    Sub New()
        Me.Reference = $"{Ref.Fig}30.3-8"
        Me.ImageName = "A722_Fig30_3_8_7to27Deg"

        Me.ArchModifications(New A722_CC_Fig30_3_2c, 20, 27, {"1", "2", "3"}, {""}, {"1'"})

    End Sub

End Class
