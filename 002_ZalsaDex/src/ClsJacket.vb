' Models a jacket shroud over a vertical band of the stack. It holds the jacket's radial
' projection and weight per surface area, checks them along with the elevation limits, and draws
' the jacket as cones. Setting Dist or WtPerSurfArea runs Validate, which is guarded by
' DisableValidation so that nested property changes do not re-enter it. The constructor fills in
' defaults and then clears that flag. Entities walks the riser's drawing elements and draws a
' widened cone for each element that lies within the jacket's elevations. FileIO passes the four
' stored values to LineIO under prefixed keys.
Imports ZalsaDex.ValretroFileIO
Imports devDept.Eyeshot

<Serializable> Public Class ClsJacket
    Inherits StackAttachRangeDouble
    Implements IUserInput
    Implements IFileIO

    'Here is the stackattachmentrange that applies to this
    Public Overrides ReadOnly Property StackAttachLoadType As String
        Get
            Return "Uniform"
        End Get
    End Property

    Public Property Dist As Double
        Get
            Return _Dist
        End Get
        Set(value As Double)
            _Dist = value
            ' Every assignment re-checks the whole object, so a value outside the limits is stored
            ' and then reported, not rejected.
            Me.Validate()
        End Set
    End Property
    Dim _Dist As Double
    Public Property DistUI As UIEntry

    Public Property WtPerSurfArea As Double
        Get
            Return _WtPerSurfArea
        End Get
        Set(value As Double)
            _WtPerSurfArea = value
            Me.Validate()
        End Set
    End Property
    Dim _WtPerSurfArea As Double
    Public Property WtPerSurfAreaUI As UIEntry


    ''' <summary>
    ''' Exits at once while DisableValidation is set, and holds the flag for the duration so that
    ''' checks or parent validation reached from here cannot recurse back into this method.
    ''' </summary>
    Public Overrides Sub Validate()
        If Me.DisableValidation Then Exit Sub
        DisableValidation = True
        ValidationElevationRange("ElevTop", _ElevTop, "ElevBot", _ElevBot, Header)
        ' Dist must lie in the range above 0 up to 0.5, in the length units of this entry; the
        ' 0.25 default sits inside it.
        ValueMeets("Dist", Dist, ">", 0, PublicUnits.unit.Length.Ft_m_3places, Header, "", True, False, 0.01)
        ValueMeets("Dist", Dist, "<=", 0.5, PublicUnits.unit.Length.Ft_m_3places, Header, "", False, True, 0.01)
        ' Weight must lie in the range above 0 up to 11 per surface area; the 5.1 default matches
        ' the 0.125 inch steel row in the entry's help text.
        ValueMeets("WtPerSurfArea", WtPerSurfArea, ">", 0, PublicUnits.unit.Weight.LbPerFt2_KgPerm2, Header, "", True, False, 0.01)
        ValueMeets("WtPerSurfArea", WtPerSurfArea, "<=", 11, PublicUnits.unit.Weight.LbPerFt2_KgPerm2, Header, "", False, True, 0.01)
        Me.ValidateParent()
        DisableValidation = False
    End Sub

    Public Overrides ReadOnly Property UIEntries As IEnumerable(Of IEntry)
        Get
            ' The order here is the order the entries are listed and documented in Help.
            Return {TopElevUI, BotElevUI, DistUI, WtPerSurfAreaUI}
        End Get
    End Property

    Public Overrides ReadOnly Property Help(Optional TOCLevel As Integer = 0, Optional HeaderTextHorizontalAlignment As System.Windows.HorizontalAlignment = System.Windows.HorizontalAlignment.Center) As ClsOutput_Collection
        Get
            Dim Output As New ClsOutput_Collection
            Output.AddLineMulti("A jacket is a shroud that is placed around a stack for either personnel protection (to avoid personnel from touching a hot stack) or to act as a buffer for cold wind or rain coming into direct contact with the hot steel cylinder.  Stacks with uneven temperature distribution can deflect, which is referred to as the 'Bannana Effect'.  The Jacket will help minimize this effect.  ", Nothing, System.Windows.HorizontalAlignment.Left, 12, General.HTMLFontStyle.Regular, 105)
            Output.AddVideo("uhYVR41bxww")
            ' The descriptive paragraph and video are passed into the standard builder, which
            ' returns a new collection that replaces Output.
            Output = HelpBuilders.HelpBuilder.Standard(Me.UIEntries, "Jacket", "Jacket", "", "Jacket Help", Output.[With](), TOCLevel, HeaderTextHorizontalAlignment)
            Return Output
        End Get
    End Property

    Public Sub New()
        DistUI = New UIEntry(Me, "Dist", PublicConst.UITypes.DoubleU, PublicUnits.unit.Length.Ft_m_3places, "Radial Distance", "The is the radial distance from the outside diameter of the stack to the outside diameter of the jacket.  For example, if a jacket projects 2 inches [50 mm] from the stack cylinder, then you would enter 2/12 = 0.167 ft [0.05 m] for this parameter.  This dimension is used to determine the overall wind area for the stack on the jacketed region.  If a jacket is entered the the wind area is based upon the jacket area rather than the stack diameter, also the aerodynamic behavior for vortex shedding is considered based upon the Jacket Outer Diameter as well.", "DistUI")
        WtPerSurfAreaUI = New UIEntry(Me, "WtPerSurfArea", PublicConst.UITypes.DoubleU, PublicUnits.unit.Weight.LbPerFt2_KgPerm2, "Weight", "The weight per unit surface area for the jacket.  It is entered this way because thin sheet material is often referenced in terms of the weight per unit area.  The value is calculated by multiplying the thickness times the material density (adjusting for units).  Here are some common weights based upon steel:   " & Environment.NewLine &
            "0.0625 inch: 2.55 lb/ft^2" & Environment.NewLine &
            "0.1250 inch: 5.10 lb/ft^2" & Environment.NewLine &
            "0.1875 inch: 7.66 lb/ft^2" & Environment.NewLine &
            "0.2500 inch: 10.21 lb/ft^2" & Environment.NewLine & Environment.NewLine &
            "1 mm: 7.85 kg/m^2" & Environment.NewLine &
            "2 mm: 15.70 kg/m^2" & Environment.NewLine &
            "3 mm: 23.55 kg/m^2" & Environment.NewLine &
            "4 mm: 31.4 kg/m^2", "WtPerSurfAreaUI")

        ' Defaults span the jacket from elevation 0 up to the riser height. Each setter runs
        ' Validate, depending on the inherited DisableValidation state.
        Me.TopElev = RiserHt
        Me.ElevBot = 0
        Me.Dist = 0.25
        Me.WtPerSurfArea = 5.1
        Header = "Jacket"

        ' Cleared last so that every later edit to Dist or WtPerSurfArea is validated.
        Me.DisableValidation = False
    End Sub

    ''' <summary>
    ''' Draw the jacket in the model
    ''' </summary>
    Public Overrides Function Entities(Optional Adjust As ClsEntitiesAdjust = Nothing) As EntityList
        Try
            Dim RET As New EntityList
            For Each elem In Riser.RisElemsDwg
                ' The next element, or this one when there is none, supplies the far-end diameter,
                ' so each cone tapers from this element's OD to its neighbour's.
                Dim NextElem = Riser.RisElemsDwg.nextOrSame(elem)
                Dim ElemTopElev = elem.Elevation
                Dim ElemBotElev = Riser.RisElemsDwg.ElBot(elem)
                Dim Dwgod1 = elem.OD
                Dim Dwgod2 = NextElem.OD

                'Here we want to consider this segment if the TopElev of the element is equal to the TopElev of the shield
                'Or, if the bottom elevation of this element is equal to the bottom elevation of the jacket
                If ElemTopElev.IsMatch(TopElev, 0.01) Then ElemTopElev = TopElev
                ' Snapping boundaries that fall within 0.01 of the jacket limits lets the range
                ' test below accept elements that end exactly at the top or bottom of the jacket.
                If ElemBotElev.IsMatch(ElevBot, 0.01) Then ElemBotElev = ElevBot
                ' Only elements lying wholly inside the jacket range are drawn, so an element that
                ' straddles either limit gets no jacket segment. Elements of zero height are
                ' skipped.
                If ElemTopElev.IsLessThanOrEqual(TopElev, 0.01) And ElemBotElev.IsGreaterThanOrEqual(ElevBot, 0.01) And Not ElemTopElev.ElevMatch(ElemBotElev) Then 'Don't put an element with no height
                    ' Dist is added on both sides of the diameter. For example, a 3.0 ft OD with
                    ' Dist 0.25 gives a 3.5 ft jacket diameter.
                    RET.AddRange(DrawCone(Dwgod1 + (Dist * 2), Dwgod2 + (Dist * 2), 1 / 96, ElemTopElev - ElemBotElev, 0, ElemBotElev, 0, GlobalVars.RefElevs.Elev_Adj, Riser.breachcol, Riser.nozzlecol, "Jacket", Nothing), "Jacket")
                End If
            Next
            ' Origin translation is applied only when an adjustment is supplied.
            Adjust?.TranslateOrigin(RET)
            Return RET
        Catch ex As Exception
            ' Any failure while drawing yields an empty list, so the jacket is simply missing from
            ' the model and no error is raised.
            Return New EntityList
        End Try
    End Function


#Region "File I/O"
    ''' <summary>
    ''' Keys are the caller's prefix plus a fixed tag. Backing fields are passed instead of
    ''' properties, so any values LineIO assigns skip the setters' validation.
    ''' </summary>
    Public Overrides Sub FileIO(prefix As String)
        LineIO(prefix + "TOP_ELEV", _ElevTop, 0)
        LineIO(prefix + "BOT_ELEV", _ElevBot, 0)
        LineIO(prefix + "DIST", _Dist, 0)
        LineIO(prefix + "WT", _WtPerSurfArea, 0)
    End Sub
#End Region


End Class
