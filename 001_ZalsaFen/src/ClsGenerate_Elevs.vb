Imports ZalsaDex
''' <summary>
''' Turns ElevType into the heights for wind loads: "Automatic", "Mean Ht", or any other value,
''' which is treated as a manual list.
''' </summary>
<Serializable()> Public Class ClsGenerate_Elevs

    Public Property ElevType As String
    Public Property Elev_Inc As Double
    Public Property Manual_List As List(Of Double)

    Public Sub New()
        Manual_List = New List(Of Double)
        ElevType = "Mean Ht"
        Elev_Inc = 10
    End Sub

    ''' <summary>
    ''' The result is always sorted high to low. The automatic and mean-height cases start from the
    ''' structure elevations plus zero.
    ''' </summary>
    Public Function Elev_List(Ht As Double) As List(Of Double)

        'build list or struc elevations
        Dim Elevs As List(Of Double) = ASCE.Structure.Struc_Elev_List.Distinct.ToList
        List_Add_Unique_Object(Elevs, 0)

        'order the elevations from high to low
        List_Sort_Descending(Elevs)

        Select Case ElevType

            Case "Automatic"
                Dim i = 1
                If Elevs.HasItems = True Then

                    Dim TopElev As Double
                    Dim BotElev As Double

                    'Get the downloaded value that is above the increment.  Make sure the increment values is limited 
                    Do
                        If Elevs.Count <= i Then Exit Do

                        Dim Diff = Elevs(i - 1) - Elevs(i)
                        ' Snapping gaps within 0.01 of Elev_Inc stops rounding noise from
                        ' inserting an extra height.
                        If IsMatch(Diff, Elev_Inc, 0.01) = True Then Diff = Elev_Inc
                        If Diff > Elev_Inc Then      'data value above the increment is more than the inc be insert al values.

                            TopElev = Elevs(i - 1)
                            BotElev = Elevs(i)

                            ' Steps down from the upper height by Elev_Inc and relies on a
                            ' positive increment. For example, 25 and 0 with increment 10 gives
                            ' 25, 15, 5, 0.
                            Do
                                Dim NewElev = TopElev - Elev_Inc
                                Elevs.Insert(i, NewElev)
                                i += 1
                                TopElev = NewElev
                                Diff = TopElev - BotElev
                            Loop Until Diff <= Elev_Inc

                        Else
                            BotElev = Elevs(i)
                        End If

                        'increment past current and check again
                        i += 1

                    Loop Until BotElev.IsZero(0.0001)

                Else
                    'if no elevations were found use the height parameter
                    If Ht > 0 Then

                        ' Zero is reached only when Ht is a multiple of Elev_Inc. For example, Ht
                        ' 25 with increment 10 gives 25, 15, 5.
                        For Elev As Double = Ht To 0 Step -Elev_Inc
                            Elevs.Add(Elev)
                        Next

                    End If

                End If


            Case "Mean Ht"
                List_Add_Unique_Object(Elevs, Ht)

            ' Any other type discards the structure elevations and zero and uses only Manual_List.
            Case Else
                Elevs.Clear()
                List_Add_Unique_AL(Elevs, Me.Manual_List)

        End Select

        ' Mean-height and manual values are appended out of order, so the list is sorted again
        ' here.
        Return (From elev In Elevs Order By elev Descending).ToList

    End Function

    Public Sub FileIO(Prefix As String)

        Prefix += ".GeneratedElevations."

        LineIO($"{Prefix}Elev_Type", Me.ElevType, "Mean Ht")
        LineIO($"{Prefix}Elev_Inc", Me.Elev_Inc, 10)
        ListIO($"{Prefix}Manual_List", Me.Manual_List)

    End Sub

    ''' <summary>
    ''' Provided a list of elevation ranges (6C2, 6C3, 6C6) and efficiently spits out the list of elevations which fall within the input ranges.
    ''' Will not add duplicates if start/end elevation of a range matches millimeter accuracy.
    ''' </summary>
    ''' <param name="ElevationRanges">A list of objects providing TopElev and ElevBot, probably ClsParapet or ClsProjection</param>
    ''' <returns>List of elevations which exist within the provided group of elevation ranges.</returns>
    Public Function ElevList(ElevationRanges As IEnumerable(Of IElevationRange)) As List(Of Double)

        Dim Elevations As New List(Of Double)
        ' Max throws on an empty sequence, so at least one range is required whatever the type.
        Dim MaxElev = ElevationRanges.Max(Function(Elev) Elev.TopElev)

        ' Branches on the shared settings, not on this instance's ElevType. Any other value
        ' returns an empty list.
        Select Case ASCE.Settings.ElevType
            Case "Mean Ht"

                Elevations.Add(MaxElev)
                Elevations.Add(0)

                For Each Elev In ElevationRanges
                    List_Add_Unique_Object(Elevations, Elev.TopElev)
                    List_Add_Unique_Object(Elevations, Elev.ElevBot)
                Next
                List_Sort_Descending(Elevations)

            Case "Automatic"

                Dim Elev_Inc = ASCE.Settings.Elevs.Elev_Inc

                For Each ElevRange In ElevationRanges

                    ' Each range is stepped down from its top, and the bottom is appended when the
                    ' last step stops above it. For example, 12 to 0 with increment 5 gives 12, 7,
                    ' 2, 0. Ranges keep their given order and are not re-sorted.
                    For I = ElevRange.TopElev To ElevRange.ElevBot Step -Elev_Inc
                        If Not I.In(Elevations) Then Elevations.Add(I)
                    Next
                    If Elevations.Last > ElevRange.ElevBot Then Elevations.Add(ElevRange.ElevBot)

                Next

            Case "Manual"

                ' sortedList refers to the settings' Manual_List itself, not a copy.
                Dim sortedList = ASCE.Settings.Elevs.Manual_List : List_Sort_Descending(sortedList)

                For Each ElevRange In ElevationRanges

                    Elevations.Add(ElevRange.TopElev)
                    ' Takes manual values above the bottom and up to the top, skipping values
                    ' already listed.
                    Elevations.AddRange(sortedList.Where(Function(El) El <= ElevRange.TopElev AndAlso El > ElevRange.ElevBot AndAlso Not El.In(Elevations)))

                    If Elevations.Last > ElevRange.ElevBot Then Elevations.Add(ElevRange.ElevBot)

                Next


        End Select

        Return Elevations

    End Function
End Class
