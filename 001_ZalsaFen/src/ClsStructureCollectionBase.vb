' Provides the shared base for structure collections that act as user-input objects, a selection
' list that picks a load-output generator by the current item's name, and helpers for panel edges
' in 3D. The base class returns neutral defaults for geometry (zero height, no panels, an empty
' entity list) that subclasses override. It also builds a help button whose text follows HelpText
' and lazily creates one user control per unit system. ClsPanelEdge orders its endpoints so that
' comparisons and merges don't depend on input order. ClsEdgeExtremes reads the overall coordinate
' bounds of a ClsPanelEdgeCollection and then gathers the edges lying on the extreme X and Y
' planes.
Imports System.ComponentModel
Imports DevDept.Geometry
Imports System.Linq
Imports System.Windows.Media.Imaging
Imports ZalsaDex

<Serializable> Public MustInherit Class ClsStructureCollectionBase(Of T)
    Inherits WPFNotificationsCollectionBase(Of T)
    Implements IGridImageSelectionItem, IUserInput, IStructureBase

    '   Parameters describing the structure
    '   -----------------------------------
    Public MustOverride ReadOnly Property Help(Optional ByVal TOCLevel As Integer = 0, Optional HeaderTextHorizontalAlignment As System.Windows.HorizontalAlignment = System.Windows.HorizontalAlignment.Center) As ClsOutput_Collection Implements IHelp.Help
    ''' <summary>
    ''' Default height is 0; the Output collection is ignored here and is only there for overrides
    ''' to write their working into.
    ''' </summary>
    Overridable Function Ht(Optional ByVal Output As ClsOutput_Collection = Nothing) As Double Implements IStructureBase.Ht
        Return 0
    End Function

    ''' <summary>
    ''' Returns a freshly constructed Units.Length rather than Nothing, so callers always get an
    ''' object to read.
    ''' </summary>
    Overridable Function HtAboveGrade() As Units.Length Implements IStructureBase.HtAboveGrade
        Return New Units.Length
    End Function

    Public MustOverride Function B_WidthNormToWind(WindDirection As String) As Double Implements IStructureBase.B_WidthNormToWind

    Public MustOverride Function L_WidthParToWind(WindDirection As String) As Double Implements IStructureBase.L_WidthParToWind

    '   Zalsafen properties
    '   -------------------
    Protected Property Name As String Implements IStructureBase.Name
    '
    Protected Property TTip As String
    Public Property GridSelectItem As GridSelectImageSettings = New GridSelectImageSettings Implements IGridImageSelectionItem.GridSelectItem
    ''' <summary>
    ''' Default layer names; subclasses override this to add their own layers.
    ''' </summary>
    Overridable Function GetLayers() As String() Implements IStructureBase.GetLayers
        Return {"Dimensions", "Other"}
    End Function
    ''' <summary>
    ''' Holds the image location as a string; KeyDiagram turns it into a new BitmapImage on every
    ''' read.
    ''' </summary>
    Protected _KeyDiagram As String
    Public Overridable ReadOnly Property KeyDiagram As Windows.Media.ImageSource Implements IStructureBase.KeyDiagram
        Get
            ' A blank path yields Nothing. A non-blank value must be an absolute URI, because New
            ' Uri throws UriFormatException on a relative string.
            If Not ValretroFunctions.IsBlank(_KeyDiagram) Then
                Return New BitmapImage(New Uri(_KeyDiagram))
            Else
                Return Nothing
            End If
        End Get
    End Property
    Public Overridable Function DimensionsEntities(TextSize As Double) As devDept.Eyeshot.EntityList Implements IStructureBase.DimensionsEntities
        Return New devDept.Eyeshot.EntityList
    End Function

#Region "User Interface"

    ' UI Inputs
    ' ---------
    Protected Property HelpText As String = "Structure"
    Public ReadOnly Property HelpButton As String
        Get
            Return "Help"
        End Get
    End Property
    ''' <summary>
    ''' Field initializers run in declaration order, so HelpText is already "Structure" here. The
    ''' interpolated Description and tooltip are fixed at construction, which is why UpdateHelp must
    ''' be called to refresh them after HelpText changes.
    ''' </summary>
    Public Property HelpButtonUI As UIButton = New UIButton(Me, NameOf(HelpButton), "Help", $"Click to obtain help on how to enter {HelpText}.", NameOf(HelpButtonUI)) With {.Description = $"Help on {HelpText}", .ClickMethod = AddressOf HelpButtonClick}
    '
    Private Sub HelpButtonClick()
        ' Calls Help with its defaults, TOC level 0 and centred headers.
        WPFOutput.ViewHelp($"{HelpText} Help", Help())
    End Sub
    '
    Protected Sub UpdateHelp(newText As String)
        HelpText = newText
        HelpButtonUI.Description = $"Help on {HelpText}"
        HelpButtonUI.ToolTip = $"Click to obtain help on how to enter {HelpText}."
    End Sub
    ''' <summary>
    ''' By default only the help button is offered; overrides add their input entries.
    ''' </summary>
    Overridable ReadOnly Property UserInput As IEnumerable(Of IEntry) Implements IUserInput.UserInput
        Get
            Return {HelpButtonUI}
        End Get
    End Property

    ' User Control
    ' ------------
    Public Overrides ReadOnly Property UserControl As Windows.Controls.UserControl
        Get
            ' Only the exact value "ENGLISH" selects the English control, and any other value
            ' falls to the metric one. Each control is created once and cached, so switching units
            ' back returns the same instance.
            If GlobalVars.UnitsGlobal = "ENGLISH" Then
                If _UserControlEnglish Is Nothing Then
                    _UserControlEnglish = New UCStructureUserInputAndDG(Me, Me, True, "Parameters", "Description", "Value", "Units", True, True, True, False)
                End If
                Return _UserControlEnglish
            Else
                If _UserControlMetric Is Nothing Then
                    _UserControlMetric = New UCStructureUserInputAndDG(Me, Me, True, "Parameters", "Description", "Value", "Units", True, True, True, False)
                End If
                Return _UserControlMetric
            End If
        End Get
    End Property
    '
    <NonSerialized> Private _UserControlEnglish As UCStructureUserInputAndDG
    <NonSerialized> Private _UserControlMetric As UCStructureUserInputAndDG
#End Region

    ''' <summary>
    ''' Default returns Nothing, so callers must handle a structure that defines no wind panels.
    ''' </summary>
    Overridable Function PanelsMWFRS(WindDirection As String, BasePoint As Point3D) As ClsPanel_Collection Implements IStructureBase.PanelsMWFRS
        Return Nothing
    End Function

End Class

<Serializable> Public Class StructureList
    Inherits SelectionBase(Of IStructure)
    '
    Public Delegate Function GenerateLoadOutputFunction() As ClsOutput_Collection
    Public GenerateLoadOutputDefault As GenerateLoadOutputFunction
    Public GenerateLoadOutputList As New Dictionary(Of String, GenerateLoadOutputFunction)
    ''' <summary>
    ''' Looks up the generator registered under CurrentItem.Name. If no entry exists,
    ''' GenerateLoadOutputDefault is used instead. For example, with only "Tank" registered, any
    ''' other current item uses the default.
    ''' </summary>
    Public Function GenerateLoadOutput() As ClsOutput_Collection
        If Not GenerateLoadOutputList.ContainsKey(CurrentItem.Name) Then
            Return GenerateLoadOutputDefault.Invoke
        Else
            Return GenerateLoadOutputList(CurrentItem.Name).Invoke
        End If
    End Function
End Class

<Serializable> Public Class ClsEdgeExtremes
    '   Parameters
    '   ----------
    Public XMinEdges As ClsPanelEdgeCollection
    Public XMaxEdges As ClsPanelEdgeCollection
    Public YMinEdges As ClsPanelEdgeCollection
    Public YMaxEdges As ClsPanelEdgeCollection
    Public XMinDimension As Double
    Public XMaxDimension As Double
    Public YMinDimension As Double
    Public YMaxDimension As Double
    Public ZMinDimension As Double
    Public ZMaxDimension As Double
    '
    '---------------------------------------------------------------------------------------
    ' Procedure : New
    ' Purpose   : Constructor
    '---------------------------------------------------------------------------------------
    '
    Public Sub New()

    End Sub
    '
    '---------------------------------------------------------------------------------------
    ' Procedure : New
    ' Purpose   : Constructor
    '---------------------------------------------------------------------------------------
    '
    Public Sub New(Edges As ClsPanelEdgeCollection)
        ' Sorting and taking the first item gives the minimum or maximum over all edges. For
        ' example, edges with XMin 0 and 5 give XMinDimension 0.
        XMinDimension = (From Edge In Edges Order By Edge.XMin Ascending).FirstOrDefault.XMin
        XMaxDimension = (From Edge In Edges Order By Edge.XMax Descending).FirstOrDefault.XMax
        YMinDimension = (From Edge In Edges Order By Edge.YMin Ascending).FirstOrDefault.YMin
        YMaxDimension = (From Edge In Edges Order By Edge.YMax Descending).FirstOrDefault.YMax
        ZMinDimension = (From Edge In Edges Order By Edge.ZMin Ascending).FirstOrDefault.ZMin
        ZMaxDimension = (From Edge In Edges Order By Edge.ZMax Descending).FirstOrDefault.ZMax
        ' An edge is kept only when both its XMin and XMax match the extreme within the 0.01
        ' tolerance passed to IsEqual, meaning the whole edge lies in that plane. For example,
        ' (0,0,0)-(0,3,0) is kept for XMin 0, while (0,0,0)-(4,0,0) is dropped. Each new
        ' collection carries the source WindVector. Z extremes are stored as dimensions only.
        XMinEdges = New ClsPanelEdgeCollection((From Edge In Edges Where Edge.XMin.IsEqual(XMinDimension, 0.01) AndAlso Edge.XMax.IsEqual(XMinDimension, 0.01)), Edges.WindVector)
        XMaxEdges = New ClsPanelEdgeCollection((From Edge In Edges Where Edge.XMax.IsEqual(XMaxDimension, 0.01) AndAlso Edge.XMin.IsEqual(XMaxDimension, 0.01)), Edges.WindVector)
        YMinEdges = New ClsPanelEdgeCollection((From Edge In Edges Where Edge.YMin.IsEqual(YMinDimension, 0.01) AndAlso Edge.YMax.IsEqual(YMinDimension, 0.01)), Edges.WindVector)
        YMaxEdges = New ClsPanelEdgeCollection((From Edge In Edges Where Edge.YMax.IsEqual(YMaxDimension, 0.01) AndAlso Edge.YMin.IsEqual(YMaxDimension, 0.01)), Edges.WindVector)
    End Sub
End Class


<Serializable> Public Class ClsPanelEdge

    '   Parameters
    '   ----------
    Public PointStart As Point3D
    Public PointEnd As Point3D
    Public Component As String
    Public XMin As Double
    Public XMax As Double
    Public YMin As Double
    Public YMax As Double
    Public ZMin As Double
    Public ZMax As Double

    '---------------------------------------------------------------------------------------
    ' Procedure : New
    ' Purpose   : Constructor
    '---------------------------------------------------------------------------------------
    '
    Public Sub New()

    End Sub

    '---------------------------------------------------------------------------------------
    ' Procedure : New
    ' Purpose   : Constructor
    '---------------------------------------------------------------------------------------
    '
    Public Sub New(_PointStart As Point3D, _PointEnd As Point3D, _Component As String)
        Dim Points = New List(Of Point3D) From {
            _PointStart,
            _PointEnd
        }
        ' Ordering by X, then Y, then Z makes PointStart the lexicographically smaller point. For
        ' example, (5,0,0) and (0,0,0) give a start of (0,0,0), so Vector points toward increasing
        ' coordinates whichever order the caller used.
        Points = Points.OrderBy(Function(point) point.X).ThenBy(Function(point) point.Y).ThenBy(Function(point) point.Z).ToList
        PointStart = Points(0)
        PointEnd = Points(1)
        Component = _Component
        ' Per-axis bounds, which ClsEdgeExtremes reads to find the extreme planes.
        XMin = Math.Min(PointStart.X, PointEnd.X)
        XMax = Math.Max(PointStart.X, PointEnd.X)
        YMin = Math.Min(PointStart.Y, PointEnd.Y)
        YMax = Math.Max(PointStart.Y, PointEnd.Y)
        ZMin = Math.Min(PointStart.Z, PointEnd.Z)
        ZMax = Math.Max(PointStart.Z, PointEnd.Z)
    End Sub

    Public ReadOnly Property Vector As Vector3D
        Get
            ' Rebuilt from the endpoints on every read, so it reflects any later change to
            ' PointStart or PointEnd.
            Return New Vector3D(PointStart, PointEnd)
        End Get
    End Property

    Public ReadOnly Property Line As devDept.Eyeshot.Entities.Line
        Get
            Return New devDept.Eyeshot.Entities.Line(PointStart, PointEnd)
        End Get
    End Property

    ''' <summary>
    ''' Compares the edge vector with the positive X axis; the endpoint ordering in the constructor
    ''' is what lets edges entered in reverse still match.
    ''' </summary>
    Public Function IsVectorX() As Boolean
        Return Vector.IsEqual(Vector3D.AxisX)
    End Function

    Public Function IsVectorY() As Boolean
        Return Vector.IsEqual(Vector3D.AxisY)
    End Function

    Public Function IsVectorZ() As Boolean
        Return Vector.IsEqual(Vector3D.AxisZ)
    End Function

    ''' <summary>
    ''' Horizontal means no Z change between the endpoints; vertical means neither X nor Y changes.
    ''' </summary>
    Public Function IsHorizontal() As Boolean
        Return Vector.Z.IsZero
    End Function

    Public Function IsVertical() As Boolean
        Return Vector.X.IsZero AndAlso Vector.Y.IsZero
    End Function

    Public Function IsCollinear(otherEdge As ClsPanelEdge) As Boolean
        ' A zero cross product means the vectors are parallel or antiparallel. On its own this
        ' doesn't prove the edges share a line, which is why Merge also requires a common
        ' endpoint.
        Return Vector3D.Cross(Vector, otherEdge.Vector).LengthSquared.IsZero
    End Function

    Public Function Points() As List(Of Point3D)
        ' Returns a new list on each call, so Merge can append to it without touching this edge.
        Return {PointStart, PointEnd}.ToList.Ascending
    End Function

    Public Function IsDuplicate(NewEdge As ClsPanelEdge) As Boolean
        ' Compares the ordered endpoints pairwise, so an edge given with its points reversed still
        ' counts as a duplicate.
        Return Points(0).IsEqual(NewEdge.Points(0)) AndAlso Points(1).IsEqual(NewEdge.Points(1))
    End Function

    ''' <summary>
    ''' Joins two collinear edges that touch end to end into one spanning edge, keeping this edge's
    ''' Component. It returns Nothing for duplicates and for edges that don't touch or aren't
    ''' parallel. For example, (0,0,0)-(2,0,0) merged with (2,0,0)-(5,0,0) gives (0,0,0)-(5,0,0).
    ''' </summary>
    Public Function Merge(Edge As ClsPanelEdge) As ClsPanelEdge
        If IsDuplicate(Edge) Then
            '   Can't merge duplicates
            '   ----------------------
            Return Nothing
        Else
            '   Determine if the edges are collinear
            '   ------------------------------------
            Dim otherEdge = Edge.Clone
            Dim Collinear As Boolean = False
            ' A shared endpoint together with parallel directions sets Collinear.
            For Each Point1 In Points()
                For Each Point2 In otherEdge.Points()
                    If Point1.IsEqual(Point2) AndAlso IsCollinear(otherEdge) Then Collinear = True
                Next
            Next
            If Collinear Then
                Dim AllPoints = Points()
                AllPoints.AddRange(otherEdge.Points)
                ' After sorting all four points, the first and last are the outer ends of the
                ' combined edge.
                AllPoints = AllPoints.Ascending
                Return New ClsPanelEdge(AllPoints.First, AllPoints.Last, Component)
            Else
                Return Nothing
            End If
        End If

    End Function

    Public Function IsNormalToWind(WindVector As Vector3D) As Boolean
        ' A zero dot product means the edge is perpendicular to the wind. For example, an edge
        ' along Y with wind along X is normal to the wind.
        Return Vector3D.Dot(Vector, WindVector).IsZero
    End Function

End Class
