' Holds a building model's wind elements as a list and turns them into what the program shows and
' reports: pressure and elevation labels drawn in the 3D view, wind vectors, joint loads and MWFRS
' reaction tables. Most queries gather per-element results for one pressure type into a new typed
' collection. SetupElements drops error elements and prepares the rest for a chosen pressure type
' and direction. ReactionsCalc sums the direction-filtered wind vectors into force and moment
' totals per load case, writes detail tables and notes, and fills a ClsReactions_Collection.
' ReactionSummary later renders that collection as one table and stores its lists for the
' printout.
Imports ZalsaDex
Imports ZalsaDex.General
Imports ZalsaDex.Reports.Add
Imports devDept.Eyeshot.Entities
Imports devDept.Geometry

''' <summary>
''' A serializable list of wind elements. The subscript header strings below are its only extra
''' state, so adding, removing and enumerating work as on a plain List.
''' </summary>
<Serializable()> Public Class ClsWindElementCollection : Inherits List(Of ClsWindElement)
    ''' <summary>
    ''' HTML subscripted symbols used both as reaction table column headers and inside the notes
    ''' text, so the two stay spelled the same.
    ''' </summary>
    Private ReadOnly Xc As String = Html.Subscript("X", "c")
    Private ReadOnly Yc As String = Html.Subscript("Y", "c")
    Private ReadOnly Zc As String = Html.Subscript("Z", "c")
    Private ReadOnly Fx As String = Html.Subscript("F", "x")
    Private ReadOnly Fy As String = Html.Subscript("F", "y")
    Private ReadOnly Fz As String = Html.Subscript("F", "z")
    Private ReadOnly Mx As String = Html.Subscript("M", "x")
    Private ReadOnly My As String = Html.Subscript("M", "y")
    Private ReadOnly Mz As String = Html.Subscript("M", "z")

    ''' <summary>
    ''' Appends every element of another collection, so a whole collection can be passed where a
    ''' single element would go.
    ''' </summary>
    Public Overloads Sub Add(ByVal windElems As ClsWindElementCollection)
        AddRange(windElems)
    End Sub
    ''' <summary>
    ''' Copies the elements whose WindDirection equals the given text exactly (case and spacing
    ''' matter) into a fresh collection and leaves this one unchanged.
    ''' </summary>
    Public Function WindElementsForDirection(ByVal WindDirection As String) As ClsWindElementCollection
        Dim relems = New ClsWindElementCollection
        relems.AddRange(Me.Where(Function(Elem) Elem.WindDirection = WindDirection))
        Return relems
    End Function
    ''' <summary>
    ''' Removes every element flagged IsError, changing this collection in place.
    ''' </summary>
    Public Sub RemoveErrors()
        RemoveAll(Function(windElem) windElem.IsError)
    End Sub
    ''' <summary>
    ''' Builds one pressure label per element, in list order, for the given pressure type.
    ''' </summary>
    Public Function PressureLabels(ByVal PressType As String) As ClsLabel_Press_Collection
        Dim labels = New ClsLabel_Press_Collection
        labels.AddRange(Me.Select(Function(windElem) windElem.PressureLabel(PressType)))
        Return labels
    End Function
    ''' <summary>
    ''' Concatenates every element's wind vectors for the pressure type into one collection.
    ''' ReactionsCalc and LoadCaseDescription both start from this result.
    ''' </summary>
    Public Function WindVectors(ByVal PressType As String) As ClsWind_Vector_Collection
        Dim vectors = New ClsWind_Vector_Collection
        For Each Elem In Me
            vectors.AddRange(Elem.WindVectors(PressType))
        Next Elem
        Return vectors
    End Function
    ''' <summary>
    ''' Skips elements that have no joint loads for this pressure type, so only real load lists are
    ''' merged.
    ''' </summary>
    Public Function JtLoads(ByVal PressType As String) As ClsJoint_Load_Collection
        Dim jloads = New ClsJoint_Load_Collection
        For Each windElem In Me.Where(Function(windElem1) windElem1.JointLoads(PressType) IsNot Nothing)
            jloads.AddRange(windElem.JointLoads(PressType))
        Next windElem
        Return jloads
    End Function
    ''' <summary>
    ''' Collects the elevation labels of the elements that have one; elements without a label add
    ''' nothing.
    ''' </summary>
    Public Function ElevationLabels() As ClsLabel_Elev_Collection
        Dim Labels = New ClsLabel_Elev_Collection
        Labels.AddRange(
            Me.Where(Function(windElem) windElem.ElevationLabel IsNot Nothing).
            Select(Function(windElem) windElem.ElevationLabel))
        Return Labels
    End Function
    ''' <summary>
    ''' Collects the dimension labels of the elements that have one; elements without a label add
    ''' nothing.
    ''' </summary>
    Public Function DimensionLabels() As ClsLabel_Dim_Collection
        Dim Labels = New ClsLabel_Dim_Collection
        Labels.AddRange(
            Me.Where(Function(windElem) windElem.DimensionLabel IsNot Nothing).
            Select(Function(windElem) windElem.DimensionLabel))
        Return Labels
    End Function
    ''' <summary>
    ''' Error elements are removed before the loop, so SetupElement runs only on elements not
    ''' flagged IsError. Each remaining element gets the same display flags, pressure type,
    ''' direction and optional 3D control.
    ''' </summary>
    Public Sub SetupElements(ByVal ShowGraphics1 As Boolean, ByVal ShowVectors As Boolean,
                             ByVal _PressType As String, _WindDirection As String,
                             Optional _Eyeshot3D As UCEyeshot3D = Nothing)
        '***************************************************
        RemoveErrors()
        '***************************************************
        For Each windElem In Me
            windElem.SetupElement(ShowGraphics1, ShowVectors, _PressType, _WindDirection, _Eyeshot3D)
        Next
    End Sub
    ''' <summary>
    ''' Redraws the text annotations in the design viewport. The 'Labels &amp; Dimensions' layer is
    ''' emptied first, so calling this again replaces the labels instead of duplicating them.
    ''' </summary>
    Public Sub LabelsPrint(ByVal Eyeshot3D As UCEyeshot3D, ByVal PressType As String)
        Dim Labels_Press As ClsLabel_Press_Collection = PressureLabels(PressType)
        Dim Labels_Elev As ClsLabel_Elev_Collection = ElevationLabels()
        '*****************************************************
        If Labels_Press IsNot Nothing OrElse Labels_Elev IsNot Nothing Then
            Dim VPDesign = Eyeshot3D.VPDesign
            Dim TextSize = Eyeshot3D.TextSize
            '*****************************************************************
            VPDesign.Layers.Empty("Labels & Dimensions")
            '*****************************************************************
            If Labels_Press.HasItems Then
                ' Only labels with a valid plane are drawn. Each becomes a pressure text in the
                ' current unit system, placed at its point and rotated by its angle in degrees
                ' about its rotate vector through that point. It is wrapped in MyTextOnTop before
                ' it goes on the layer.
                For Each LabelBase In Labels_Press.Where(Function(x) x.Plane.IsValid)
                    With LabelBase
                        Dim Label_Base As New Text(.Plane, PublicUnits.Unit.WindPress.Psf_KPa.SendStrToForm(.Press,
                                                    True, False), TextSize, CType(4, Text.alignmentType))
                        Label_Base.InsertionPoint = LabelBase.Pt
                        Label_Base.Rotate(DegToRad(.Rotate), .RotateVector, .Pt)
                        VPDesign.Entities.Add(New MyTextOnTop(Label_Base), "Labels & Dimensions")
                    End With
                Next LabelBase
            End If
            '***************************************************
            If Labels_Elev.HasItems Then
                ' Each valid elevation label draws a leader line from its start point to its end
                ' point. It also draws an 'Elev' text, with the elevation in length units,
                ' anchored at the end point.
                For Each Label_Elev In Labels_Elev.Where(Function(x) x.Plane.IsValid)
                    Dim strBuild As String = "Elev " & PublicUnits.Unit.Length.Ft_m_3places.SendStrToForm(Label_Elev.Elev, True, False)
                    Dim Label_Elev_text As New Text(Label_Elev.Plane, strBuild, TextSize, CType(3, Text.alignmentType))
                    Label_Elev_text.InsertionPoint = Label_Elev.PtEnd
                    Dim Line_elev As New Line(Label_Elev.PtStart, Label_Elev.PtEnd)
                    VPDesign.Entities.Add(Line_elev, "Labels & Dimensions")
                    VPDesign.Entities.Add(Label_Elev_text, "Labels & Dimensions")
                Next Label_Elev
            End If
        End If
    End Sub
    ''' <summary>
    ''' Gives the prefix for a reaction description. For domed roofs, Parallel to Ridge becomes Case
    ''' B, Normal to Ridge becomes Case A, and anything else becomes N/A. For L shaped roofs the
    ''' three named directions are kept and any other text becomes 'Wind Dir +Y'. For other roofs
    ''' the direction passes through unchanged.
    ''' </summary>
    Private Function Direction(ByVal WindDirection As String) As String
        Select Case MainMenuGlobal.ASCE.Building.RoofType
            Case "Domed"
                Select Case WindDirection
                    Case ("Parallel to Ridge")
                        Direction = "Case B"
                    Case ("Normal to Ridge")
                        Direction = "Case A"
                    Case Else
                        Direction = "N/A"
                End Select
            Case "L Shaped"
                Select Case WindDirection
                    Case "Wind Dir +X" : Return "Wind Dir +X"
                    Case "Wind Dir -Y" : Return "Wind Dir -Y"
                    Case "Wind Dir -X" : Return "Wind Dir -X"
                    Case Else : Return "Wind Dir +Y"
                End Select
            Case Else : Return WindDirection
        End Select
    End Function
    ''' <summary>
    ''' Sums wind vector forces and moments for one wind direction into one reaction per pressure
    ''' type and load case. Pressure types run in the fixed order +GCPi, -GCPi, Min Pressure, up to
    ''' the count from GetLCTop. Each type may run a walls and roof pass and a walls only pass.
    ''' ReacSummary is replaced by a new collection, so anything the caller passed in is dropped.
    ''' </summary>
    Public Sub ReactionsCalc(ByVal TOClevel As Integer, ByVal Wind_Direction As String,
        ByVal PrintTable As Boolean, ByVal Output As ClsOutput_Collection, ByVal MWFRSType As String,
        ByRef ReacSummary As ClsReactions_Collection)
        With MainMenuGlobal.ASCE.Building
            ReacSummary = New ClsReactions_Collection
            Dim i, j, k, n As Integer
            Dim LoadCasedesc As String
            Dim cforce(4, 3), cforcePPnZ(4, 3) As Vector3D
            Dim MzMet(4, 3), MzPPnZMet(4, 3) As Vector3D
            '*******************************************************************************
            Dim Index1 As Integer = GetIndexVector(Wind_Direction)
            Dim LC_Top As Integer = GetLCTop(Wind_Direction, MWFRSType)
            Dim pressTypes As List(Of String) = New List(Of String) From {"+GCPi", "-GCPi", "Min Pressure"}
            Dim ListNotes As List(Of String)
            For i = 1 To LC_Top
                Dim pressType As String = pressTypes(i - 1)
                ' k is the number of load case passes for this pressure type. Example: an enclosed
                ' building with 'Ch 27' and 'Normal to Ridge' gets LC_Top 3, then k = 2 for +GCPi
                ' and for -GCPi and k = 1 for Min Pressure, which makes five passes. Open
                ' buildings and Min Pressure always get one pass. L shaped buildings get two
                ' passes except for Min Pressure.
                If .BuildingType = "L Shaped" Then
                    k = If(pressType = "Min Pressure", 1, 2)
                Else
                    k = If(.BuildingType = "Open", 1, 2)
                    If i = 3 Then k = 1
                    If pressType = "Min Pressure" Then k = 1
                End If
                Dim ForceElev, MomentArm, MomentVec As Vector3D
                Dim WindVectors_Dir As ClsWind_Vector_Collection
                For j = 1 To k
                    Dim load_Case As String
                    ' Pass 1, and every pass of an Open building, takes all vectors for the
                    ' direction as walls and roof. Pass 2 asks Wind_Vectors_Dir with the
                    ' walls-only flag and uses the walls-only description.
                    If .BuildingType = "Open" Then
                        load_Case = "Walls and Roof"
                        LoadCasedesc = LoadCaseDescription(False, pressType)
                        WindVectors_Dir = WindVectors(pressType).Wind_Vectors_Dir(Wind_Direction, pressType, False)
                    Else
                        If j = 1 Then
                            load_Case = "Walls and Roof"
                            LoadCasedesc = LoadCaseDescription(False, pressType)
                            WindVectors_Dir = WindVectors(pressType).Wind_Vectors_Dir(Wind_Direction, pressType, False)
                        Else
                            load_Case = "Walls Only"
                            LoadCasedesc = LoadCaseDescription(True, pressType)
                            WindVectors_Dir = WindVectors(pressType).Wind_Vectors_Dir(Wind_Direction, pressType, True)
                        End If
                    End If
                    '*********************************************
                    ForceElev = New Vector3D(0.0, 0.0, 0.0)
                    MomentArm = New Vector3D(0.0, 0.0, 0.0)
                    MomentVec = New Vector3D(0.0, 0.0, 0.0)
                    Dim TotalFp As Double = 0.0, ApHc As Double = 0.0
                    '*************************************************
                    Dim ListTitle As New List(Of String), ListArea As New List(Of Object),
                        ListFx As New List(Of Object), ListFy As New List(Of Object), ListFz As New List(Of Object)
                    Dim ListCopx As New List(Of Object), ListCopy As New List(Of Object), ListCopz As New List(Of Object)
                    Dim ListMx As New List(Of Object), ListMy As New List(Of Object), ListMz As New List(Of Object)
                    Dim ListPress As New List(Of Object)
                    '*************************************************
                    Dim WindVectors_Sort As ClsWind_Vector_Collection =
                        WindVectors_Dir.SortByDescPressArea
                    For n = 0 To WindVectors_Sort.Count - 1
                        With WindVectors_Sort(n)
                            If IsRoof(.Desc) Then ApHc += .Area
                            ' Pass 2 skips every vector that IsRoof accepts; this is how the walls
                            ' only case leaves out roof and floor surfaces.
                            If (j = 1) Or ((j = 2) And (Not IsRoof(.Desc))) Then
                                ' Vectors with a pressure magnitude of 0.01 or less, and vectors
                                ' with any NaN force component, add nothing to the totals.
                                If Math.Abs(.Press) > 0.01 Then
                                    If Not Double.IsNaN(.Force.X) And
                                       Not Double.IsNaN(.Force.Y) And
                                       Not Double.IsNaN(.Force.Z) Then
                                        ' The force is negated on the vector itself before
                                        ' summing, so the table rows below show the flipped sign
                                        ' too.
                                        .Force.X = -.Force.X
                                        .Force.Y = -.Force.Y
                                        .Force.Z = -.Force.Z
                                        '******************
                                        ForceElev += .Force
                                        ' The moment is Force × MomentArm, where MomentArm holds
                                        ' the component centre (Xc, Yc, Zc) measured from the
                                        ' origin. Example: force (0, 10, 0) at (5, 0, 0) gives
                                        ' (10·0 − 0·0, 0·5 − 0·0, 0·0 − 10·5) = (0, 0, −50).
                                        MomentVec = Vector3D.Cross(.Force, .MomentArm)
                                        MomentArm += MomentVec
                                        '******************
                                        TotalFp += .Area
                                    End If
                                Else
                                    ' Stops a near-zero pressure from carrying the previous
                                    ' vector's moment forward; such a vector gets no table row
                                    ' anyway.
                                    MomentVec = New Vector3D(0, 0, 0)
                                End If
                                '******************
                                If Math.Abs(.Press) > 0.01 And .Area > 0 Then
                                    ListTitle.Add(.Desc)
                                    ListPress.Add(.Press)
                                    ListArea.Add(.Area)
                                    '*******************************
                                    ListCopx.Add(.MomentArm.X)
                                    ListCopy.Add(.MomentArm.Y)
                                    ListCopz.Add(.MomentArm.Z)
                                    '****************************************
                                    ListFx.Add(.Force.X / 1000.0)
                                    ListFy.Add(.Force.Y / 1000.0)
                                    ListFz.Add(.Force.Z / 1000.0)
                                    '*******************************
                                    ListMx.Add(MomentVec.X / 1000.0)
                                    ListMy.Add(MomentVec.Y / 1000.0)
                                    ListMz.Add(MomentVec.Z / 1000.0)
                                End If
                            End If
                        End With
                    Next n
                    '************************************************
                    ListTitle.Add("Total")
                    ListPress.Add("")
                    ListArea.Add(TotalFp)
                    ListCopx.Add("")
                    ListCopy.Add("")
                    ListCopz.Add("")
                    ListFx.Add(ForceElev.X / 1000.0)
                    ListFy.Add(ForceElev.Y / 1000.0)
                    ListFz.Add(ForceElev.Z / 1000.0)
                    ListMx.Add(MomentArm.X / 1000.0)
                    ListMy.Add(MomentArm.Y / 1000.0)
                    ListMz.Add(MomentArm.Z / 1000.0)
                    '***********************************************************
                    pressType = pressTypes(i - 1)
                    Dim TitleDesc As String = GetTitleDesc(Wind_Direction)
                    '*********************************************
                    If j = 1 Then
                        cforce(Index1, i) = ForceElev
                        MzMet(Index1, i) = MomentArm
                    Else
                        cforcePPnZ(Index1, i) = ForceElev
                        MzPPnZMet(Index1, i) = MomentArm
                    End If
                    '*********************************************
                    If Wind_Direction = "Q" Then Exit Sub
                    ' A pass whose contributing area is zero produces neither a table nor a
                    ' reaction.
                    If PrintTable And TotalFp > 0 Then
                        ' The asterisk on the Area header ties that column to the 'Area*' note
                        ' added by GetNotes.
                        Dim minstr As String = If(pressType = "Min Pressure", "*", "")
                        '*********************************************
                        Dim Table = New ClsTableData(Me, TOClevel,
                            $"Reactions {MainMenuGlobal.ASCE.Standard.WindLoadType} {LoadCasedesc} {pressType}: {Brackets(TitleDesc)}",
                            Nothing, "", True, True, True)
                        Table.Cols.AddStrings(ListTitle, "Description", "", System.Windows.HorizontalAlignment.Left)
                        Table.Cols.AddCol("Pressure", "", PublicUnits.Unit.WindPress.Psf_KPa, 2, 1, ListPress)
                        Table.Cols.AddCol($"Area{minstr}", "", PublicUnits.Unit.Area.Ft_m_2place, 2, 1, ListArea)
                        Table.Cols.AddCol(Xc, "", PublicUnits.Unit.Length.Ft_m_2places, 2, 1, ListCopx)
                        Table.Cols.AddCol(Yc, "", PublicUnits.Unit.Length.Ft_m_2places, 2, 1, ListCopy)
                        Table.Cols.AddCol(Zc, "", PublicUnits.Unit.Length.Ft_m_2places, 2, 1, ListCopz)
                        Table.Cols.AddCol(Fx, "", PublicUnits.Unit.Force.Kip_KN, 2, 1, ListFx)
                        Table.Cols.AddCol(Fy, "", PublicUnits.Unit.Force.Kip_KN, 2, 1, ListFy)
                        Table.Cols.AddCol(Fz, "", PublicUnits.Unit.Force.Kip_KN, 2, 1, ListFz)
                        Table.Cols.AddCol(Mx, "", PublicUnits.Unit.Moment.Kft_KNm, 2, 1, ListMx)
                        Table.Cols.AddCol(My, "", PublicUnits.Unit.Moment.Kft_KNm, 2, 1, ListMy)
                        Table.Cols.AddCol(Mz, "", PublicUnits.Unit.Moment.Kft_KNm, 2, 1, ListMz)
                        '*********************************************
                        If MainMenuGlobal.ASCE.Settings.ShowReacs = "Detailed" Then
                            Output.Add(Table.Output(Nothing, True))
                        End If
                        '*********************************************
                        Dim k2 As Integer = ListFx.Count - 1
                        ' The description joins the Direction prefix and the load case text, then
                        ' adds '|' and the pressure type. Example: a domed, enclosed, non-elevated
                        ' building blown Normal to Ridge gives 'Case A: Walls+Roof|+GCPi'.
                        Dim Reactions As New ClsReactions With {
                            .Description = $"{Direction(Wind_Direction)}: {LoadCasedesc}|{pressType}",
                            .Wind_Direction = Wind_Direction,
                            .Press_Type = pressType,
                            .Load_Case = load_Case,
                            .Fx = ListFx(k2),
                            .Fy = ListFy(k2),
                            .Fz = ListFz(k2),
                            .Mx = ListMx(k2),
                            .My = ListMy(k2),
                            .Mz = ListMz(k2)}
                        ReacSummary.Add(Reactions.Clone())
                    End If
                Next j
            Next i
            ' When only one pressure type ran, its totals are copied into the second pressure slot
            ' as well.
            If LC_Top = 1 Then
                cforce(Index1, 2) = cforce(Index1, 1)
                MzMet(Index1, 2) = MzMet(Index1, 1)
                cforcePPnZ(Index1, 2) = cforcePPnZ(Index1, 1)
                MzPPnZMet(Index1, 2) = MzPPnZMet(Index1, 1)
            End If
            ' Notes are built after all passes and printed once under the tables, each line left
            ' aligned at size 12.
            ListNotes = GetNotes(Wind_Direction, MWFRSType, PrintTable)
            If PrintTable AndAlso ListNotes.HasItems Then
                Output.AddLine("Notes:", Nothing, System.Windows.HorizontalAlignment.Left, 12.0, Nothing)
                ListNotes.ForEach(Sub(x) Output.AddLine(x, Nothing, System.Windows.HorizontalAlignment.Left, 12.0, Nothing))
                Output.AddBlank()
            End If
        End With
    End Sub
    ''' <summary>
    ''' Open buildings are always 'Roof'; otherwise the text depends on elevation. An elevated
    ''' building on stilts gives 'Walls+Stilts Only' for the walls only pass. Its full pass gives
    ''' 'Walls+Roof+Floor' when any wind vector's description contains 'floor' in any letter case. A
    ''' building that is not elevated gives 'Walls Only' or 'Walls+Roof'.
    ''' </summary>
    Private Function LoadCaseDescription(ByVal WallsOnly As Boolean, ByVal PressType As String) As String
        With MainMenuGlobal.ASCE.Building
            If .BuildingType = "Open" Then
                Return "Roof"
            Else
                Dim SubStruc = If(.IsElevated AndAlso .IsStilts, "Stilts", "SubStruc")
                Dim Floor = If(WindVectors(PressType).
                                Where(Function(x) x.Desc.ToLower.Contains("floor")).Count > 0, "+Floor", "")
                If WallsOnly Then
                    Return If(.IsElevated, $"Walls+{SubStruc} Only", "Walls Only")
                Else
                    Return If(.IsElevated, $"Walls+Roof{Floor}", "Walls+Roof")
                End If
            End If
        End With
    End Function
    ''' <summary>
    ''' Tests the description with InAny against the roof markers. 'Floor' is in the set, so floor
    ''' surfaces are grouped with the roof and left out of the walls only pass.
    ''' </summary>
    Private Function IsRoof(ByVal Desc As String) As Boolean
        Return Desc.InAny("ROOF", "OH", "HIP", "RoofLocations.End1", "RoofLocations.End2",
                          "RoofLocations.Flat", "Roof", "Floor")
    End Function
    ''' <summary>
    ''' Returns how many of the three pressure types ReactionsCalc runs. Direction 'Q' gives 1. L
    ''' shaped buildings and the listed MWFRS methods give 3, which adds the Min Pressure case.
    ''' Anything else gives 2 (+GCPi and −GCPi).
    ''' </summary>
    Private Function GetLCTop(ByVal Wind_Direction As String, ByVal MWFRSType As String) As Integer
        If MainMenuGlobal.ASCE.Building.BuildingType = "L Shaped" Then
            Return If(Wind_Direction = "Q", 1, 3)
        Else
            If Wind_Direction = "Q" Then
                Return 1
            Else
                Return If(MWFRSType.In("Ch 27", "Ch 27 Pt 1", "Ch 28", "Ch 28 Pt 1", "Ch 28 Pt 2", "Analytical",
                                       "Analytical Low-Rise", "Simplified"), 3, 2)
            End If
        End If
    End Function
    ''' <summary>
    ''' Returns an empty list unless detailed reactions are shown, a table is printed, the direction
    ''' is not 'Q' and the building is not Open. In those other cases the caller's HasItems check
    ''' prints nothing.
    ''' </summary>
    Private Function GetNotes(ByVal Wind_Direction As String, ByVal MWFRSType As String,
                              ByVal PrintTable As Boolean) As List(Of String)
        GetNotes = New List(Of String)
        '******************************************************************************
        With MainMenuGlobal.ASCE
            If .Settings.ShowReacs = "Detailed" AndAlso Wind_Direction <> "Q" And PrintTable _
               And .Building.BuildingType <> "Open" Then
                '***********************************************************************
                Dim MinPress As Double = .Standard.MinimumPressure(False)
                Dim MinPressWall As Double = .Standard.MinimumPressure(True)
                '***********************************************************************
                GetNotes.Add("Moments are calculated relative to the origin (0,0,0) of the building")
                GetNotes.Add("X= Along Building ridge, Y = Normal to Building Ridge, Z = Vertical")
                GetNotes.Add($"{Xc} = X Distance from Origin (0,0,0) to the center of the Component being considered")
                GetNotes.Add($"{Yc} = Y Distance from Origin (0,0,0) to the center of the Component being considered")
                GetNotes.Add($"{Zc} = Z Distance from Origin (0,0,0) to the center of the Component being considered")
                GetNotes.Add($"Moments calculated using cross product of Force Vector ({Fx}, {Fy}, {Fz}) " &
                             $"with Moment Vector ({Xc}, {Yc}, {Zc})")
                GetNotes.Add("MIN = Minimum pressures on Walls = " &
                             PublicUnits.Unit.WindPress.Psf_KPa.SendStrToForm(MinPress, False, False) & " psf" & " and " &
                             "Roof = " & PublicUnits.Unit.WindPress.Psf_KPa.SendStrToForm(MinPressWall, False, False) & " psf")
                GetNotes.Add("Area* = Area of the surface projected onto a vertical plane normal to wind.")
            End If
        End With
    End Function
    ''' <summary>
    ''' Maps a direction to the first index of the ReactionsCalc arrays, which run from 0 to 4. For
    ''' L shaped buildings A, B and C go to 1, 2 and 3 and anything else to 4. For other buildings
    ''' Normal to Ridge and Transverse go to 1, Normal to Eave to 3, and everything else to 2.
    ''' </summary>
    Private Function GetIndexVector(ByVal Wind_Direction As String) As Integer
        Select Case MainMenuGlobal.ASCE.Building.BuildingType
            Case "L Shaped"
                Select Case Wind_Direction
                    Case "A" : Return 1
                    Case "B" : Return 2
                    Case "C" : Return 3
                    Case Else : Return 4
                End Select
            Case Else
                Select Case Wind_Direction
                    Case "Normal to Ridge", "Transverse" : Return 1
                    Case "Normal to Eave" : Return 3
                    Case Else : Return 2
                End Select
        End Select
    End Function
    ''' <summary>
    ''' Domed roofs title tables by load case: Normal to Ridge is Load Case A and every other
    ''' direction is Load Case B. Other roofs use the direction text itself.
    ''' </summary>
    Private Function GetTitleDesc(ByVal Wind_Direction As String) As String
        Return If(MainMenuGlobal.ASCE.Building.RoofType = "Domed",
                  If(Wind_Direction = "Normal to Ridge", "Load Case A", "Load Case B"), Wind_Direction)
    End Function
    ''' <summary>
    ''' Turns the reactions gathered by ReactionsCalc into one table of totals, one row per reaction
    ''' in list order, and returns it in a new output collection. It also stores the same lists for
    ''' the PDF printout.
    ''' </summary>
    Public Function ReactionSummary(ByVal ReacSummary As ClsReactions_Collection) As ClsOutput_Collection
        Dim ListDescription As New List(Of String), ListFx As New List(Of Double), ListFy As New List(Of Double),
            ListFz As New List(Of Double), ListMx As New List(Of Double), ListMy As New List(Of Double),
            ListMz As New List(Of Double)
        ReactionSummary = New ClsOutput_Collection
        Dim i As Integer
        For i = 0 To ReacSummary.Count - 1
            With ReacSummary(i)
                ListDescription.Add(.Description)
                ListFx.Add(.Fx)
                ListFy.Add(.Fy)
                ListFz.Add(.Fz)
                ListMx.Add(.Mx)
                ListMy.Add(.My)
                ListMz.Add(.Mz)
            End With
        Next
        Dim Table = New ClsTableData(Me, 1, $"Reaction Summary {MainMenuGlobal.ASCE.Standard.WindLoadType} (MWFRS)",
                                     $"Reaction Summary {MainMenuGlobal.ASCE.Standard.WindLoadType} (MWFRS)",
                                     "", False, True, True)
        Table.Cols.AddStrings(ListDescription, "Description", "", System.Windows.HorizontalAlignment.Left)
        Table.Cols.AddDouble(Fx, "", PublicUnits.Unit.Force.Kip_KN, ListFx)
        Table.Cols.AddDouble(Fy, "", PublicUnits.Unit.Force.Kip_KN, ListFy)
        Table.Cols.AddDouble(Fz, "", PublicUnits.Unit.Force.Kip_KN, ListFz)
        Table.Cols.AddDouble(Mx, "", PublicUnits.Unit.Moment.Kft_KNm, ListMx)
        Table.Cols.AddDouble(My, "", PublicUnits.Unit.Moment.Kft_KNm, ListMy)
        Table.Cols.AddDouble(Mz, "", PublicUnits.Unit.Moment.Kft_KNm, ListMz)
        Table.Notes.AddLine($"* Per {Ref.Ch27.Pt1.Figure}, Use greater of Shear calculated with or without roof.")
        ' The floor warning note appears only if some description contains 'Floor', which
        ' LoadCaseDescription adds for elevated buildings with floor vectors.
        If ListDescription.Where(Function(x) x.Contains("Floor")).Count > 0 Then
            Table.Notes.AddLine($"* MWFRS wind loads for the floor shall not be used to reduce the overturning " &
                                $"moment {Ref.Ch27.Pt1.FloorWarning.Brackets}")
        End If
        Table.Notes.AddLine($"* X= Along Building ridge, Y = Normal to Building Ridge, Z = Vertical")
        Table.Notes.AddLine($"* Minimum Pressures applied to a vertical plane normal to wind.")
        Table.Notes.AddLine($"* Reactions calculated about the geometric center of the footprint")
        '**********************************************************
        ReactionSummary.Add(Table.Output(Nothing, True))
        '*******************************************************************************************
        ' Save for PDF printout.
        Dim listDesc As List(Of Object) = ListDescription.ToListOfObject
        ' Each component list is stored under 'Reactions', or 'Reactions|Tornado' when tornado
        ' loads are on, paired with the descriptions tagged by the component name.
        Dim Tornado As String = If(MainMenuGlobal.ASCE.Standard.UseTornadoLoads, "|Tornado", "")
        With MainMenuGlobal.ASCE.Standard.CheckOut
            .AddLists("Reactions" & Tornado, CType(listDesc.Append("|Fx"), List(Of Object)).ToListOfString, ListFx, False)
            .AddLists("Reactions" & Tornado, CType(listDesc.Append("|Fy"), List(Of Object)).ToListOfString, ListFy, False)
            .AddLists("Reactions" & Tornado, CType(listDesc.Append("|Fz"), List(Of Object)).ToListOfString, ListFz, False)
            .AddLists("Reactions" & Tornado, CType(listDesc.Append("|Mx"), List(Of Object)).ToListOfString, ListMx, False)
            .AddLists("Reactions" & Tornado, CType(listDesc.Append("|My"), List(Of Object)).ToListOfString, ListMy, False)
            .AddLists("Reactions" & Tornado, CType(listDesc.Append("|Mz"), List(Of Object)).ToListOfString, ListMz, False)
        End With
    End Function
    ''' <summary>
    ''' Lists the distinct wind directions in first-seen order. The Contains check makes this
    ''' quadratic in the number of elements.
    ''' </summary>
    Public Function WindDirectionsAll() As IEnumerable(Of String)
        Dim dirs As New List(Of String)
        For Each Elem In Me
            If Not dirs.Contains(Elem.WindDirection) Then
                dirs.Add(Elem.WindDirection)
            End If
        Next Elem
        '**************************
        Return dirs
    End Function
    ''' <summary>
    ''' Lists each distinct pressure type found in any element's WindPressTypes, in first-seen
    ''' order.
    ''' </summary>
    Public Function PressureTypes() As IEnumerable(Of String)
        Dim types As New List(Of String)
        For Each Elem In Me
            For Each press In Elem.WindPressTypes
                If Not types.Contains(press.PressType) Then
                    types.Add(press.PressType)
                End If
            Next press
        Next Elem
        '**************************
        Return types
    End Function
End Class
