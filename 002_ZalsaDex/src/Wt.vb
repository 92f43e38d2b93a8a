' Builds weight take-offs for reports. ClsWt is one line item holding a unit weight, a quantity,
' centre-of-gravity coordinates and a tag list. ClsWt_Collection is a list of these, whose Add
' methods compute unit weight from shape dimensions in inches and a density per cubic foot. Totals
' and centres of gravity are weighted sums over the items that pass a tag filter, and an empty
' filter takes every item. Generate_Table applies the same filter to build a report table with a
' Total row. System.Windows is imported for HorizontalAlignment.
Imports System.Windows

Public Module Wt
    ''' <summary>
    ''' This is the default Density for every shape Add method. Volumes are converted from cubic
    ''' inches to cubic feet before multiplying, so this is a weight per cubic foot.
    ''' </summary>
    Private Const DensSteel As Double = 489

    Public Class ClsWt
        Public Property Description As String
        Public Property UnitWt As Double
        Public Property Qty As Double
        Public Property Xcog As Double
        Public Property Ycog As Double
        Public Property Zcog As Double
        Public Property Tag As List(Of Object)
        ''' <summary>
        ''' The tag list is stored as given, not copied, so the item and the caller share one list.
        ''' A Nothing list makes Include return False for any non-empty filter.
        ''' </summary>
        Sub New(_Description As String, _UnitWt As Double, _Qty As Double, _List_Tag As List(Of Object), _Xcog As Double, _Ycog As Double, _Zcog As Double)
            Description = _Description
            UnitWt = _UnitWt
            Qty = _Qty
            Xcog = _Xcog
            Ycog = _Ycog
            Zcog = _Zcog
            Tag = _List_Tag
        End Sub

        ''' <summary>
        ''' An empty or Nothing Tag_Filter accepts every item, even one with no tags; otherwise an
        ''' item is accepted only if one of its tags equals the filter. String.Equals(Object) is
        ''' ordinal and case-sensitive, and a non-String tag never matches. Example: tags {"",
        ''' "Door"} with filter "Door" give True, but filter "door" gives False.
        ''' </summary>
        Public Function Include(Tag_Filter As String) As Boolean
            If Tag_Filter = "" Then
                Return True
            ElseIf Tag IsNot Nothing Then
                For i = 0 To Tag.Count - 1
                    If Tag_Filter.Equals(Tag(i)) Then Return True
                Next
                Return False
            Else
                Return False
            End If
        End Function
        ''' <summary>
        ''' Returns UnitWt times Qty, or 0 when the filter excludes the item. Example: UnitWt 12.5
        ''' and Qty 4 give 50.
        ''' </summary>
        Public Function Wt(Optional Tag_Filter As String = "") As Double
            If Include(Tag_Filter) Then
                Return UnitWt * Qty
            Else
                Return 0
            End If
        End Function
        ''' <summary>
        ''' Weight times Xcog is the item's first moment about the origin; Calc_Xcog sums these and
        ''' divides by the summed weight. Wt_Ycog and Wt_Zcog below follow the same pattern, and
        ''' each returns 0 for an excluded item so it drops out of both sums.
        ''' </summary>
        Public Function Wt_Xcog(Optional Tag_Filter As String = "") As Double
            If Include(Tag_Filter) Then
                Return UnitWt * Qty * Xcog
            Else
                Return 0
            End If
        End Function
        Public Function Wt_Ycog(Optional Tag_Filter As String = "") As Double
            If Include(Tag_Filter) Then
                Return UnitWt * Qty * Ycog
            Else
                Return 0
            End If
        End Function
        Public Function Wt_Zcog(Optional Tag_Filter As String = "") As Double
            If Include(Tag_Filter) Then
                Return UnitWt * Qty * Zcog
            Else
                Return 0
            End If
        End Function
    End Class

    ''' <summary>Must add second tag after weight is calculated (Ex. 10ton can = with 5mm door added)</summary>
    Public Class ClsWt_Collection
        Inherits List(Of ClsWt)
        ''' <summary>
        ''' The collection starts empty; items come through the Add methods or the inherited
        ''' List.Add.
        ''' </summary>
        Public Sub New()

        End Sub
        ''' <summary>Add general description item</summary>
        Overloads Sub AddGeneral(Description As String, UnitWt As Double, Qty As Double, Optional _Tag As String = "",
                       Optional Xcog As Double = 0, Optional Ycog As Double = 0, Optional Zcog As Double = 0)
            ' Unit weight is used as given rather than computed. The tag list always receives
            ' _Tag, even the default, so a later Add_Tag_Last_Member gives the item a second tag.
            Dim _List_Tag As List(Of Object) = New List(Of Object)
            _List_Tag.Add(_Tag)
            Me.Add(New ClsWt(Description, UnitWt, Qty, _List_Tag, Xcog, Ycog, Zcog))
        End Sub

        ''' <summary>Add plate or beam</summary>
        Overloads Sub AddRect(Description As String, Length_inch As Double, Width_inch As Double, Thickness_inch As Double, Qty As Double, Optional Tag As String = "",
                      Optional Density As Double = DensSteel, Optional Xcog As Double = 0, Optional Ycog As Double = 0, Optional Zcog As Double = 0)
            ' Volume in cubic inches divided by 12^3 = 1728 gives cubic feet, and times density
            ' gives weight. Example: a 24 × 12 × 0.5 in plate is 144 in³, and 144/1728 × 489 =
            ' 40.75.
            Dim UnitWt As Double = Length_inch * Width_inch * Thickness_inch / 12 ^ 3 * Density
            Me.Add(New ClsWt(Description, UnitWt, Qty, New List(Of Object) From {Tag}, Xcog, Ycog, Zcog))
        End Sub

        ''' <summary>Add equal leg angle</summary>
        Overloads Sub AddAngle(Description As String, Len1_inch As Double, Len2_inch As Double, Thickness_inch As Double, Qty As Double, Optional Tag As String = "",
                       Optional Density As Double = DensSteel, Optional Xcog As Double = 0, Optional Ycog As Double = 0, Optional Zcog As Double = 0)
            ' The section area is (Len1 − t)·t + Len2·t, so the corner square is counted once.
            ' Dividing by 144 gives square feet, and since no length enters, UnitWt is a weight
            ' per foot and the item weight is that times Qty. Example: 4 × 4 × 0.25 gives 1.9375
            ' in², and 1.9375/144 × 489 ≈ 6.58.
            Dim UnitWt As Double = ((Len1_inch - Thickness_inch) * Thickness_inch + Len2_inch * Thickness_inch) / 12 ^ 2 * Density
            Me.Add(New ClsWt(Description, UnitWt, Qty, New List(Of Object) From {Tag}, Xcog, Ycog, Zcog))
        End Sub

        ''' <summary>Add tube/pipe</summary>
        Overloads Sub AddTube(Description As String, Depth_inch As Double, Width_inch As Double, Thickness_inch As Double, Length_inch As Double, Qty As Double, Optional Tag As String = "",
                      Optional Density As Double = DensSteel, Optional Xcog As Double = 0, Optional Ycog As Double = 0, Optional Zcog As Double = 0)
            ' The area is the outer rectangle minus the inner one, with thickness removed from
            ' both sides of each dimension, then multiplied by length. Example: a 4 × 4 × 0.25
            ' tube 120 in long gives (16 − 12.25) × 120 = 450 in³, and 450/1728 × 489 ≈ 127.3.
            Dim UnitWt As Double = (Depth_inch * Width_inch - (Depth_inch - 2 * Thickness_inch) * (Width_inch - 2 * Thickness_inch)) * Length_inch / 12 ^ 3 * Density
            Me.Add(New ClsWt(Description, UnitWt, Qty, New List(Of Object) From {Tag}, Xcog, Ycog, Zcog))
        End Sub

        ''' <summary>Add pipe</summary>
        Overloads Sub AddPipe(Description As String, OD_inch As Double, Thickness_inch As Double, Length_inch As Double, Qty As Double, Optional Tag As String = "",
                      Optional Density As Double = DensSteel, Optional Xcog As Double = 0, Optional Ycog As Double = 0, Optional Zcog As Double = 0)
            ' The annulus area is ¼π(OD² − ID²) with ID = OD − 2t. Example: OD 10, t 0.5 and
            ' length 12 give ¼π(100 − 81) × 12 ≈ 179.07 in³, which is ≈ 50.67 by weight.
            Dim UnitWt As Double = 0.25 * Math.PI * (OD_inch ^ 2 - (OD_inch - 2 * Thickness_inch) ^ 2) * Length_inch / 12 ^ 3 * Density
            Me.Add(New ClsWt(Description, UnitWt, Qty, New List(Of Object) From {Tag}, Xcog, Ycog, Zcog))
        End Sub


        ''' <summary>Add pipe ring</summary>
        Overloads Sub AddRing(Description As String, OD_inch As Double, ID_inch As Double, Thickness_inch As Double, Qty As Double, Optional Tag As String = "",
                      Optional Density As Double = DensSteel, Optional Xcog As Double = 0, Optional Ycog As Double = 0, Optional Zcog As Double = 0)
            ' Uses the same annulus formula as AddPipe, but takes the inner diameter directly, and
            ' Thickness_inch plays the part of length.
            Dim UnitWt As Double = 0.25 * Math.PI * (OD_inch ^ 2 - ID_inch ^ 2) * Thickness_inch / 12 ^ 3 * Density
            Me.Add(New ClsWt(Description, UnitWt, Qty, New List(Of Object) From {Tag}, Xcog, Ycog, Zcog))
        End Sub

        ''' <summary>Add rod </summary>
        Overloads Sub AddRod(Description As String, OD_inch As Double, Length_inch As Double, Qty As Double, Optional Tag As String = "",
                    Optional Density As Double = DensSteel, Optional Xcog As Double = 0, Optional Ycog As Double = 0, Optional Zcog As Double = 0)
            ' Solid circle area ¼π·OD² times length. Example: OD 1 and length 12 give ≈ 9.42 in³,
            ' which is ≈ 2.67 by weight.
            Dim UnitWt As Double = 0.25 * Math.PI * OD_inch ^ 2 * Length_inch / 12 ^ 3 * Density
            Me.Add(New ClsWt(Description, UnitWt, Qty, New List(Of Object) From {Tag}, Xcog, Ycog, Zcog))
        End Sub

        ''' <summary>
        ''' Tags the most recently added item, so it must follow an Add. On an empty collection
        ''' Me(Me.Count − 1) becomes Me(-1), which throws ArgumentOutOfRangeException. A Nothing tag
        ''' list is created before appending.
        ''' </summary>
        Public Sub Add_Tag_Last_Member(Tag As String)
            With Me(Me.Count - 1)
                If .Tag Is Nothing Then .Tag = New List(Of Object)
                .Tag.Add(Tag)
            End With
        End Sub

        ''' <summary>
        ''' Sums each item's filtered weight, giving 0 for an empty collection or when no item
        ''' matches.
        ''' </summary>
        Public Function Calc_Wt(Optional Tag_Filter As String = "") As Double
            Dim x As Double
            For Each item As ClsWt In Me
                x += item.Wt(Tag_Filter)
            Next
            Return x
        End Function
        ''' <summary>
        ''' Weighted average Σ(Wt·Xcog)/ΣWt. Example: 100 at X 2 and 300 at X 6 give (200 +
        ''' 1800)/400 = 5. If the filtered weight sums to 0, Double division gives NaN, or ±Infinity
        ''' when the moment sum is nonzero, rather than throwing.
        ''' </summary>
        Public Function Calc_Xcog(Optional Tag_Filter As String = "") As Double
            Dim x As Double
            Dim wt As Double
            For Each item As ClsWt In Me
                x += item.Wt_Xcog(Tag_Filter)
                wt += item.Wt(Tag_Filter)
            Next
            Return x / wt
        End Function
        ''' <summary>
        ''' The same weighted average along Y, with the same NaN or Infinity result when the
        ''' filtered weight is 0.
        ''' </summary>
        Public Function Calc_Ycog(Optional Tag_Filter As String = "") As Double
            Dim y As Double
            Dim wt As Double
            For Each item As ClsWt In Me
                y += item.Wt_Ycog(Tag_Filter)
                wt += item.Wt(Tag_Filter)
            Next
            Return y / wt
        End Function
        ''' <summary>
        ''' The same weighted average along Z, with the same zero-weight behaviour.
        ''' </summary>
        Public Function Calc_Zcog(Optional Tag_Filter As String = "") As Double
            Dim z As Double
            Dim wt As Double
            For Each item As ClsWt In Me
                z += item.Wt_Zcog(Tag_Filter)
                wt += item.Wt(Tag_Filter)
            Next
            Return z / wt
        End Function
        ''' <summary>
        ''' Builds parallel column lists, one row per item passing Tag_Filter, then appends a Total
        ''' row and passes the lists to a ClsTableData. Every filtered item adds to every list, even
        ''' columns that end up hidden, so all lists stay the same length.
        ''' </summary>
        Public Function Generate_Table(TOC_Entry As String, Title1 As String, Title2 As String, Optional Tag_Filter As String = "", Optional Incl_Xcog As Boolean = False, Optional Incl_Ycog As Boolean = False, Optional Incl_Zcog As Boolean = False,
                                       Optional Title_Alignment As HorizontalAlignment = HorizontalAlignment.Left, Optional InclBothUnits As Boolean = False) As ClsOutput_Collection
            ' These Object columns can take the blank entries placed in the Total row; the weight
            ' columns below stay List(Of Double) for AddDouble.
            Dim ListDesc As List(Of Object) = New List(Of Object)
            Dim ListUnitWt As List(Of Object) = New List(Of Object)
            Dim ListQty As List(Of Object) = New List(Of Object)

            Dim ListXcog As List(Of Object) = New List(Of Object)
            Dim ListYcog As List(Of Object) = New List(Of Object)
            Dim ListZcog As List(Of Object) = New List(Of Object)

            Dim ListWt As List(Of Double) = New List(Of Double)
            Dim ListWtXcog As List(Of Double) = New List(Of Double)
            Dim ListWtYcog As List(Of Double) = New List(Of Double)
            Dim ListWtZcog As List(Of Double) = New List(Of Double)

            For Each wt2 In Me
                With wt2
                    If .Include(Tag_Filter) Then
                        ListDesc.Add(.Description)
                        ListUnitWt.Add(.UnitWt)
                        ListQty.Add(.Qty)

                        ListWt.Add(.Wt(Tag_Filter))
                        ListWtXcog.Add(.Wt_Xcog(Tag_Filter))
                        ListWtYcog.Add(.Wt_Ycog(Tag_Filter))
                        ListWtZcog.Add(.Wt_Zcog(Tag_Filter))

                        ListXcog.Add(.Xcog)
                        ListYcog.Add(.Ycog)
                        ListZcog.Add(.Zcog)
                    End If
                End With
            Next

            ' The Total row leaves unit weight, quantity and coordinates blank. Weight comes from
            ' Calc_Wt under the same filter, and each moment total is the Sum of item rows,
            ' evaluated before it is appended.
            ListDesc.Add("Total")
            ListUnitWt.Add("")
            ListQty.Add("")
            ListWt.Add(Calc_Wt(Tag_Filter))
            ListXcog.Add("")
            ListWtXcog.Add(ListWtXcog.Sum)
            ListYcog.Add("")
            ListWtYcog.Add(ListWtYcog.Sum)
            ListZcog.Add("")
            ListWtZcog.Add(ListWtZcog.Sum)

            Dim table As New Reports.Add.ClsTableData(Me, 0, TOC_Entry, Title1, Title2, True, True, True)
            table.Cols.AddCol("Description", "", Unit.String, 0, 0, ListDesc)
            table.Cols.AddCol("Unit Weight", "", Unit.Weight.Lb_Kg.Places2, 1, 1, ListUnitWt)
            table.Cols.AddCol("Quantity", "", Unit.None.Places3, 1, 1, ListQty)

            ' With InclBothUnits, the same weight list is added as two columns that differ only in
            ' the last argument, ENGLISH or METRIC.
            If InclBothUnits = False Then
                table.Cols.AddDouble("Weight", "", Unit.Weight.Lb_Kg.Places0, ListWt)
            Else
                table.Cols.AddDouble("Weight", "", Unit.Weight.Lb_Kg.Places0, ListWt, "ENGLISH", "ENGLISH")
                table.Cols.AddDouble("Weight", "", Unit.Weight.Lb_Kg.Places0, ListWt, "ENGLISH", "METRIC")
            End If

            ' Each cog option adds a coordinate column and its weight-times-coordinate column; the
            ' coordinate's Total cell is blank, while the moment column shows its sum.
            If Incl_Xcog Then
                table.Cols.AddCol("Xcog", "", Unit.Length.In_mm, 2, 1, ListXcog)
                table.Cols.AddDouble("Weight", "* Xcog", Unit.Moment.LbIn_Ncm, ListWtXcog)
            End If
            If Incl_Ycog Then
                table.Cols.AddCol("Ycog", "", Unit.Length.In_mm, 2, 1, ListYcog)
                table.Cols.AddDouble("Weight", "* Ycog", Unit.Moment.LbIn_Ncm, ListWtYcog)
            End If
            If Incl_Zcog Then
                table.Cols.AddCol("Zcog", "", Unit.Length.In_mm, 2, 1, ListZcog)
                table.Cols.AddDouble("Weight", "* Zcog", Unit.Moment.LbIn_Ncm, ListWtZcog)
            End If

            Return table.Output(Nothing, True)
        End Function
    End Class

End Module
