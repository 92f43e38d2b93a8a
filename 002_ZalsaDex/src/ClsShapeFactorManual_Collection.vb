' Keeps the ordered list of manual shape factors, with the top elevation first, and loads or saves
' them through ValretroFileIO under keys built from a caller-supplied prefix. The collection
' starts with one default item. It revalidates whenever the global stack height changes, pinning
' item 0 to that height and checking that elevations descend. When writing with
' LiftExtraction.Extract set, the saved rows come from Extraction instead of the plain lists.
' Extraction clips each item's elevation band to the lift window.
Imports System.ComponentModel

<Serializable>
Public Class ClsShapeFactorManual_Collection
    Inherits WPFNotificationsCollectionBase(Of ClsShapeFactorManual)
    Implements IUserInputs

    Sub New()
        Add(New ClsShapeFactorManual)
        ' Validate runs on each global stack height change, so item 0 follows the new height.
        AddHandler ElevationHelper.GlobalStackHeightChanged, AddressOf Validate
        OneItemRequired = True
    End Sub
    Public Overrides Sub Validate()
        ElevationFinder.UpdateStackHtOnItem0(Me)
        ElevationHelper.ValidateElevationsDescending(Me, "Elevation")

        RaisePropertyChanged("SaveEnabled")
        RaisePropertyChanged("SaveToolTips")
    End Sub

    Public Sub FileIO(prefix As String)
        If ValretroFileIO.ReadOrWrite = "READ" Then
            ' Reading replaces every item, including the default one added by the constructor, and
            ' a count of 0 leaves the collection empty.
            Clear()

            Dim Temp_Count As Integer = Nothing
            ValretroFileIO.LineIO(prefix & "_RiserShape_Num", Temp_Count, 0)

            For i = 0 To Temp_Count - 1
                Dim Temp_Elev As Double = Nothing
                Dim Temp_Fac As Double = Nothing
                ' Keys are indexed from 0. For example, prefix A gives A_RiserShape_Elev_0 and
                ' A_RiserShape_Factor_0.
                ValretroFileIO.LineIO(prefix & String.Format("_RiserShape_Elev_{0}", i), Temp_Elev, 0.0)
                ValretroFileIO.LineIO(prefix & String.Format("_RiserShape_Factor_{0}", i), Temp_Fac, 0.0)

                Add(New ClsShapeFactorManual(Temp_Elev, Temp_Fac))
            Next
        Else
            ' These are snapshot lists, so Extraction can clear and refill them without touching
            ' the items themselves.
            Dim t_List_Elev = List_Elev
            Dim t_List_ShapeFac = List_ShapeFac
            If LiftExtraction.Extract Then Extraction(LiftExtraction.Top, LiftExtraction.Bottom, t_List_Elev, t_List_ShapeFac)
            ' The count is written before the rows so the reader knows how many indexed pairs
            ' follow.
            ValretroFileIO.LineIO(prefix & "_RiserShape_Num", t_List_Elev.Count, 0)
            For i = 0 To t_List_Elev.Count - 1
                ValretroFileIO.LineIO(prefix & String.Format("_RiserShape_Elev_{0}", i), t_List_Elev(i), 0.0)
                ValretroFileIO.LineIO(prefix & String.Format("_RiserShape_Factor_{0}", i), t_List_ShapeFac(i), 0.0)
            Next
        End If
    End Sub

    Public ReadOnly Property List_Elev As List(Of Double)
        Get
            Return (From shapeFac In Me
                    Select shapeFac.Elevation).ToList
        End Get
    End Property
    Public ReadOnly Property List_ShapeFac As List(Of Double)
        Get
            Return (From ShapeFac In Me
                    Select ShapeFac.RiserShapeFactor).ToList
        End Get
    End Property

    ''' <summary>
    ''' Rebuilds both lists with one row for each item whose elevation band overlaps the window from
    ''' TopEl down to BotEl.
    ''' </summary>
    Private Sub Extraction(TopEl As Double, BotEl As Double, ByRef List_Elev As List(Of Double), ByRef List_ShapeFac As List(Of Double))
        List_Elev.Clear()
        List_ShapeFac.Clear()

        For i = 0 To Count - 1
            Dim sf = Me(i)

            Dim El = sf.Elevation
            ' Each item covers the band from its own elevation down to the next item's elevation,
            ' and the last item covers down to 0.
            Dim ElBelow As Double = If(i = Count - 1, 0, Me(i + 1).Elevation)
            Dim sfFac = sf.RiserShapeFactor

            ' ElevMatch snaps elevations close to the window bounds onto those bounds before the
            ' overlap test.
            If ElevMatch(El, TopEl) Then El = TopEl
            If ElevMatch(ElBelow, BotEl) Then ElBelow = BotEl

            ' Bands lying entirely above or below the window are skipped. For example, a band from
            ' 8 to 0 with BotEl 10 is skipped.
            If TopEl <= ElBelow Or BotEl >= El Then Continue For

            If TopEl > ElBelow Then
                Dim Top As Double = Math.Min(TopEl, El)
                Dim Bot As Double = Math.Max(BotEl, ElBelow)

                ' The stored value is measured up from the window bottom. A window from 50 to 10
                ' with items at 80 and 40 gives rows of 40 (min(50,80)-10) and 30 (min(50,40)-10).
                List_Elev.Add(Top - BotEl)
                List_ShapeFac.Add(sfFac)
            End If
        Next
    End Sub
End Class
