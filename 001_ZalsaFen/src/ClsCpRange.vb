Imports ZalsaDex

''' <summary>
''' One pressure-coefficient range. LowerLimit and LowerComparision give where the range starts; the
''' range ends where the next range in the collection starts.
''' </summary>
<Serializable>
Public Class ClsCpRange

    Public Min As Double
    Public Max As Double
    Public LowerLimit As Double
    Public LowerComparision As String
    Public LowerDescription As String
    Public ReductionFactorApplicable As Boolean

    Sub New()
    End Sub
    Sub New(_Min As Double, _Max As Double, _LowerComparision As String, _LowerLimit As Double, _LowerDescription As String, _ReductionFactorApplicable As Boolean)
        Min = _Min
        Max = _Max
        LowerComparision = _LowerComparision
        LowerLimit = _LowerLimit
        LowerDescription = _LowerDescription
        ReductionFactorApplicable = _ReductionFactorApplicable
    End Sub


End Class

<Serializable>
Public Class ClsCpRange_Collection
    Inherits List(Of ClsCpRange)

    Sub New()
    End Sub
    Overloads Sub Add(_Min As Double, _Max As Double, _LowerComparision As String, _LowerLimit As Double, _LowerDescription As String, _ReductionFactorApplicable As Boolean)

        Add(New ClsCpRange(_Min, _Max, _LowerComparision, _LowerLimit, _LowerDescription, _ReductionFactorApplicable))

    End Sub

    ''' <summary>
    ''' The ranges must be in ascending LowerLimit order. Each covers LowerLimit up to the next
    ''' range's LowerLimit, and the last one has no upper end. Returns Nothing when the list is
    ''' empty or no range matches.
    ''' </summary>
    Function Cp(Distance As Double) As ClsCpRange 'Only used for Roof or Walls Cp Classes
        ' Distances below the first limit are clamped to it, so they fall in the first range.
        If Count > 0 AndAlso Distance < Me(0).LowerLimit Then Distance = Me(0).LowerLimit 'in case 0.2*X is smaller than minimum
        For i As Integer = 0 To Count - 1
            Dim Cat As ClsCpRange = Me(i)
            Select Case True
                Case i = (Count - 1)
                    Select Case Cat.LowerComparision
                        Case ">"
                            If Distance > Cat.LowerLimit Then Return Cat
                        Case ">=", "≥"
                            If Distance >= Cat.LowerLimit Then Return Cat
                        Case "="
                            If Distance = Cat.LowerLimit Then Return Cat
                        Case Else
                            Return Nothing  'This should not happen with how Combine_Range works
                    End Select
                Case Else
                    Dim NextCat As ClsCpRange = Me(i + 1)
                    Select Case Cat.LowerComparision
                        Case ">"
                            ' A shared boundary goes to the upper range only when that range
                            ' starts with ">=", "≥" or "="; with ">" it stays in this one.
                            Select Case NextCat.LowerComparision
                                Case ">"
                                    If Distance > Cat.LowerLimit AndAlso Distance <= NextCat.LowerLimit Then Return Cat
                                Case ">=", "=", "≥"
                                    If Distance > Cat.LowerLimit AndAlso Distance < NextCat.LowerLimit Then Return Cat
                                Case Else
                                    Return Nothing  'This should not happen with how Combine_Range works
                            End Select
                        Case ">=", "≥"
                            Select Case NextCat.LowerComparision
                                Case ">"
                                    If Distance >= Cat.LowerLimit AndAlso Distance <= NextCat.LowerLimit Then Return Cat
                                Case ">=", "=", "≥"
                                    If Distance >= Cat.LowerLimit AndAlso Distance < NextCat.LowerLimit Then Return Cat
                                Case Else
                                    Return Nothing  'This should not happen with how Combine_Range works
                            End Select
                        ' A "=" range that is not last matches any distance that reaches it and
                        ' does not belong to the next range, because every earlier range has already failed.
                        Case "="
                            If Distance < NextCat.LowerLimit OrElse (Distance = NextCat.LowerLimit AndAlso NextCat.LowerComparision = ">") Then Return Cat
                        Case Else
                            Return Nothing  'This should not happen with how Combine_Range works
                    End Select
            End Select
        Next
        Return Nothing  'If this returns then a Cp Range was not found for Distance

    End Function
    ''' <summary>
    ''' For the last range this returns the range itself, so callers never index past Count - 1.
    ''' </summary>
    Private Function CpNext(Cp As ClsCpRange) As ClsCpRange
        If IndexOf(Cp) >= (Count - 1) Then Return Me(IndexOf(Cp))
        Return Me(IndexOf(Cp) + 1)
    End Function
    Public Function Generate_CpCol(Var As String, Description As String, Location As String, Panel As ClsPanel, WindDirection As String, PanelStart As Double, PanelEnd As Double, Dist_Windward_Edge_To_Centroid As Double) As ClsCp_Roof_Collection
        'Chapter 27 Roof and Projections Pressure Coefficients are defined in Tables 27.3-1, 27.4-1 or 27.4-2
        'Chapter 26 does not currently contain Projection Pressure Coefficients so the Cp 
        ' value is based on Cp for the adjacent Interior Wall and Canada only specifies Parapet Cp

        Dim StartCp As ClsCpRange = Cp(PanelStart)
        Dim EndCp As ClsCpRange = Cp(PanelEnd)
        Dim CpCol As New ClsCp_Roof_Collection(WindDirection)

        For i As Integer = IndexOf(StartCp) To IndexOf(EndCp)
            Dim Cat As ClsCpRange = Item(i)

            ' Add in the reduction factor and sub for projections (fixed length/shorter of X or .6h projections)
            Dim Start As Double = Math.Max(Cat.LowerLimit, PanelStart)
            ' Clip the range to the panel. Pieces where Start and StopP coincide within 0.01 are
            ' skipped.
            Dim StopP As Double = If(IndexOf(Cat) = (Count - 1), PanelEnd, Math.Min(CpNext(Cat).LowerLimit, PanelEnd))
            If IsNotEqual(Start, StopP, 0.01) Then

                ' Create the applicable Panel(s) for this section of the Roof acting only over a partial length
                Dim PanelCol As ClsPanel_Collection = Panel.Split_Panels_For_Range(WindDirection, Start, StopP, Dist_Windward_Edge_To_Centroid)

                ' Unlike StopP, R_Stop is not clipped to the panel except on the final range. The
                ' reported limits are the range's own, and the panel span is carried separately in
                ' Start and StopP.
                Dim R_Stop As Double = If(i = IndexOf(EndCp), PanelEnd, CpNext(Cat).LowerLimit)

                Dim LowComparLower As String = If((IndexOf(Cat) = (Count - 1)) And (R_Stop >= PanelEnd), Cat.LowerComparision & " " & Cat.LowerDescription, Cat.LowerDescription)
                Dim LowerComparUpper As String = If((IndexOf(EndCp) = (Count - 1)) And (R_Stop >= PanelEnd), "", CpNext(Cat).LowerDescription)

                ' A "**" prefix on the description marks ranges where the reduction factor
                ' applies.
                Dim Ref As String = If(Cat.ReductionFactorApplicable, "**", "")

                'Have to add the item for Liquid with the Description as the Calculator code indicates the necessary values for Liquid Loads
                CpCol.Add_Par(Var, Ref & Description, Location, Cat.LowerLimit, LowComparLower, R_Stop, LowerComparUpper, Start, StopP, Cat.Min, Cat.Max, PanelCol, Nothing, False)

            End If
        Next

        Return CpCol

    End Function

End Class
