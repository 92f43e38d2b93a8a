' Holds a riser's wall thicknesses as elevation/thickness breakpoints, ordered from the riser
' height downward. Every insertion passes through InsertItem, which pins the first entry to
' RiserHt and gives each item the FindDiameter and FindCorrosion delegates set at that moment.
' FindCurrentAndNext reads one band at a time, InsertPipe places pipe data into its band, and
' Validate checks the descending order.
Imports System.Math

<Serializable>
Public Class ClsThickness_Collection
    Inherits WPFNotificationsCollectionBaseRiser(Of ClsThickness)
    Implements IUserInputs

    Public Property FindDiameter As RiserDims.ClsRiserDims.FindDiameterDelegate
    Public Property FindCorrosion As RiserDims.ClsRiserDims.FindCorrosionDelegate

    'Constructors-------------------------------------------------------------------------------------
    Public Sub New()
        Call Defaults()
    End Sub
    Public Sub New(_Parent As Object)
        Me.Parent = _Parent
        Call Defaults()
    End Sub

    ''' <summary>
    ''' Seeds the required single entry at RiserHt with zero thickness; on the main stack, every
    ''' global stack height change re-runs Validate.
    ''' </summary>
    Private Sub Defaults()

        'Add first thickness at Riser Elevation
        Add(RiserHt, 0.0)

        'Validation Setup
        If IsMainStack() Then
            AddHandler ElevationHelper.GlobalStackHeightChanged, Sub() Validate()
        End If
        DisableValidation = False
        Header = "Thickness"
        OneItemRequired = True
        DisableValidation = False
    End Sub

    Public Overloads Sub Add(Elevation As Double, Thickness As Double)
        Call MyBase.Add(New ClsThickness(Elevation, Thickness, Me))
    End Sub

    Protected Overrides Sub InsertItem(index As Integer, item As ClsThickness)
        ' A new item with both values within 0.01 of zero counts as a blank row, so it becomes a
        ' copy of the last entry moved to elevation 0.0.
        If Count > 0 AndAlso CBool(IsMatch(item.Elevation, 0.0, 0.01) And IsMatch(item.Thickness, 0.0, 0.01)) Then
            item = Items.Last.Clone
            item.Elevation = 0.0
        End If
        item.Parent = Me

        ' The top entry always sits at RiserHt, whatever elevation was passed in.
        If index = 0 AndAlso item.Elevation <> RiserHt Then item.Elevation = RiserHt
        item.FindDiameter = FindDiameter
        item.FindCorrosion = FindCorrosion
        MyBase.InsertItem(index, item)
    End Sub

    Public Sub FileIO(prefix As String)

        'Extract Range
        FileIOExtractionRangeSingle(Of ClsThickness)(Me)

        'Main Portion
        FileIOCollection(Of ClsThickness)(Me, prefix & "Thk_", "Count", "_", 0)

        'Restore Defaults
        If ReadOrWrite = "READ" AndAlso Count = 0 Then
            Call Add(RiserHt, 0.0)
        End If
    End Sub

#Region "Validation"
    Public Overrides Sub Validate()
        ClearErrorsAll()
        If Count = 0 Or Not (Riser()?.Include) Then Exit Sub

        If Count = 0 Then AddError("Min", "At lease One Thickness required", "")
        ElevationHelper.ValidateElevationsDescending(Of ClsThickness)(Me, "Elevation")
        RaisePropertyChanged("SaveEnabled") 'Update Save Button
        RaisePropertyChanged("SaveToolTips")
        ValidateParent()
    End Sub
#End Region

    Public Sub FindCurrentAndNext(Index As Integer, ByRef Elev_Cur As Double, ByRef Thk_Cur As Double, ByRef Elev_Next As Double, ByRef Thk_Next As Double)
        Dim Cur As ClsThickness = Item(Index)
        Elev_Cur = Cur.Elevation
        Thk_Cur = Cur.Thickness

        ' The last entry runs down to elevation 0.0 at unchanged thickness; with entries (100,
        ' 0.5) and (40, 0.75), index 1 gives 40/0.75 and 0/0.75.
        If Index + 1 > Count - 1 Then
            Elev_Next = 0.0
            Thk_Next = Thk_Cur
        Else
            Dim _Next As ClsThickness = Item(Index + 1)
            Elev_Next = _Next.Elevation
            Thk_Next = _Next.Thickness
        End If
    End Sub

    Public Sub InsertPipe(PipeData As ClsPipeData)
        Dim _thk As New ClsThickness(PipeData.Elev.Flex3, PipeData.Thk, Me)
        If Me.Count <= 1 Then
            MyBase.Add(_thk)
        Else
            ' Looks for the adjacent pair that brackets the new elevation; with 100, 60, 20 a pipe
            ' at 50 goes in at index 2, while one at 10 is appended on the last pass.
            For i As Integer = 0 To Count - 2
                Dim Curr As ClsThickness = Items.Item(i)
                Dim NextI As ClsThickness = Items.Item(i + 1)

                If CBool(_thk.Elevation <= Curr.Elevation And _thk.Elevation >= NextI.Elevation) Then     'Between Current Thk (Curr) and Next Thk (NextI)
                    Call Insert(i + 1, _thk)
                    Exit For

                ElseIf i = Count - 2 Then
                    MyBase.Add(_thk)

                End If
            Next
        End If
    End Sub

End Class
