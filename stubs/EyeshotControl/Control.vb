' Stand-in for devDept Eyeshot (CAD control and renderer, not to be had here): the WPF Design control
' (namespace devDept.Eyeshot.Control). It is a plain WPF Control that keeps its entities, layers,
' viewports and view settings; it draws nothing: rendering, picking, bitmaps and raster output give
' blank or empty results.
Option Strict Off
Imports System.Collections.Generic
Imports System.Collections.ObjectModel
Imports System.Linq
Imports devDept.Eyeshot
Imports devDept.Eyeshot.Entities
Imports devDept.Geometry

Namespace devDept.Eyeshot.Control

    ''' <summary>Camera settings of a viewport.</summary>
    Public Class Camera
        Public Property ProjectionMode As projectionType = projectionType.Perspective
    End Class

    ''' <summary>Viewport background: style and gradient brushes.</summary>
    Public Class BackgroundSettings
        Public Property StyleMode As devDept.Graphics.backgroundStyleType = devDept.Graphics.backgroundStyleType.Solid
        Public Property TopColor As System.Windows.Media.Brush = System.Windows.Media.Brushes.White
        Public Property BottomColor As System.Windows.Media.Brush = System.Windows.Media.Brushes.White
        Public Property IntermediateColor As System.Windows.Media.Brush = System.Windows.Media.Brushes.White
        Public Property IntermediateColorPosition As Double = 0.5
    End Class

    ''' <summary>An on-screen viewport element that can be shown or hidden.</summary>
    Public Class ViewportElement
        Public Property Visible As Boolean = True
    End Class

    Public Class OriginSymbol
        Inherits ViewportElement
    End Class

    Public Class CoordinateSystemIcon
        Inherits ViewportElement
    End Class

    Public Class ViewCubeIcon
        Inherits ViewportElement
        Public Property Size As Integer = 120
    End Class

    ''' <summary>The viewport toolbar (not drawn: it covers no screen point).</summary>
    Public Class ToolBar
        Inherits ViewportElement

        Public Enum positionType
            UpperLeft = 0
            UpperCenter
            UpperRight
            LowerLeft
            LowerCenter
            LowerRight
            VerticalTopLeft
            VerticalMiddleLeft
            VerticalBottomLeft
            VerticalTopRight
            VerticalMiddleRight
            VerticalBottomRight
        End Enum

        Public Property Position As positionType = positionType.LowerRight

        Public Function Contains(location As System.Drawing.Point) As Boolean
            Return False
        End Function
    End Class

    ''' <summary>A viewport: display mode, camera, background and screen elements.</summary>
    Public Class Viewport
        Implements ICloneable

        Public Property DisplayMode As displayType = displayType.Rendered
        Public Property Camera As New Camera
        Public Property Background As New BackgroundSettings
        Public Property OriginSymbol As New OriginSymbol With {.Visible = False}
        Public Property CoordinateSystemIcon As New CoordinateSystemIcon
        Public Property ViewCubeIcon As New ViewCubeIcon
        Public Property ToolBar As New ToolBar
        Public Property Size As System.Drawing.Size = New System.Drawing.Size(640, 480)
        Public Property ViewType As viewType = viewType.Trimetric

        Public Function Clone() As Object Implements ICloneable.Clone
            Dim v = CType(MemberwiseClone(), Viewport)
            v.Camera = New Camera With {.ProjectionMode = Camera.ProjectionMode}
            v.Background = New BackgroundSettings With {.StyleMode = Background.StyleMode, .TopColor = Background.TopColor,
                .BottomColor = Background.BottomColor, .IntermediateColor = Background.IntermediateColor,
                .IntermediateColorPosition = Background.IntermediateColorPosition}
            v.OriginSymbol = New OriginSymbol With {.Visible = OriginSymbol.Visible}
            v.CoordinateSystemIcon = New CoordinateSystemIcon With {.Visible = CoordinateSystemIcon.Visible}
            v.ViewCubeIcon = New ViewCubeIcon With {.Visible = ViewCubeIcon.Visible, .Size = ViewCubeIcon.Size}
            v.ToolBar = New ToolBar With {.Visible = ToolBar.Visible, .Position = ToolBar.Position}
            Return v
        End Function
    End Class

    ''' <summary>The viewports of a workspace (XAML adds to it).</summary>
    Public Class ViewportList
        Inherits List(Of Viewport)
    End Class

    ''' <summary>Base of the workspace controls.</summary>
    Public Class WorkspaceBase
        Inherits System.Windows.Controls.Control

        ''' <summary>Nothing to create: there is no native drawing surface here.</summary>
        Public Sub CreateControl()
        End Sub

        ''' <summary>Requests a redraw (nothing is drawn).</summary>
        Public Overridable Sub Invalidate()
        End Sub

        Public Overridable Sub Refresh()
        End Sub

        Public Sub CompileUserInterfaceElements()
        End Sub
    End Class

    ''' <summary>A workspace: entities, layers and viewports.</summary>
    Public Class Workspace
        Inherits WorkspaceBase

        Public Sub New()
            Layers = New LayerKeyedCollection(Entities)
        End Sub

        Public ReadOnly Property Entities As New EntityList
        Public ReadOnly Property Layers As LayerKeyedCollection
        Public ReadOnly Property Viewports As New ViewportList

        Public ReadOnly Property ActiveViewport As Viewport
            Get
                If Viewports.Count = 0 Then Viewports.Add(New Viewport)
                Return Viewports(0)
            End Get
        End Property

        Public Property ActionMode As actionType = actionType.None
        Public Property OrientationMode As orientationType = orientationType.UpAxisZ

        Public Sub SetView(view As viewType)
            ActiveViewport.ViewType = view
        End Sub

        Public Sub ZoomFit(Optional flag As Boolean = False, Optional margin As Integer = 0)
        End Sub

        Public Sub AdjustNearAndFarPlanes()
        End Sub

        ''' <summary>Recomputes nothing: entity extents are computed when read.</summary>
        Public Sub UpdateBoundingBox()
        End Sub

        ''' <summary>Removes every entity and every layer but the default one.</summary>
        Public Sub Clear()
            Entities.Clear()
            Layers.Clear()
        End Sub

        ''' <summary>No picking without a renderer: always -1.</summary>
        Public Function GetEntityUnderMouseCursor(location As System.Drawing.Point, Optional firstOnly As Boolean = True) As Integer
            Return -1
        End Function

        ''' <summary>No camera here, so a screen point cannot be projected: the point becomes Nothing.</summary>
        Public Function ScreenToPlane(location As System.Drawing.Point, plane As Plane, ByRef pt As Point3D) As Boolean
            pt = Nothing
            Return False
        End Function

        ''' <summary>A blank bitmap of the requested size (nothing is rendered).</summary>
        Public Function RenderToBitmap(size As System.Drawing.Size, Optional transparentBackground As Boolean = False, Optional flag As Boolean = False) As System.Drawing.Bitmap
            Return BlankBitmap(size)
        End Function

        Public Function RenderToBitmap(size As System.Drawing.Size, lineWeightFactor As Double, transparentBackground As Boolean, flag As Boolean) As System.Drawing.Bitmap
            Return BlankBitmap(size)
        End Function

        Private Shared Function BlankBitmap(size As System.Drawing.Size) As System.Drawing.Bitmap
            Dim bmp As New System.Drawing.Bitmap(Math.Max(1, size.Width), Math.Max(1, size.Height))
            Using g = System.Drawing.Graphics.FromImage(bmp)
                g.Clear(System.Drawing.Color.White)
            End Using
            Return bmp
        End Function

        ''' <summary>Raster output is not produced.</summary>
        Public Sub WriteToFileRaster(scale As Integer, fileName As String, format As System.Drawing.Imaging.ImageFormat)
        End Sub

        Public Sub CopyToClipboardRaster()
        End Sub

        ''' <summary>Runs a work unit (translators write nothing).</summary>
        Public Sub StartWork(work As WorkUnit)
            If work IsNot Nothing Then work.DoWork()
        End Sub
    End Class

    ''' <summary>The CAD design control.</summary>
    Public Class Design
        Inherits Workspace
    End Class

End Namespace

Namespace devDept.Eyeshot

    ''' <summary>A unit of work run by a workspace.</summary>
    Public MustInherit Class WorkUnit
        Public Overridable Sub DoWork()
        End Sub
    End Class

End Namespace

Namespace devDept.Eyeshot.Control.Labels

    ''' <summary>A list of viewport labels (kept, not drawn).</summary>
    Public Class LabelList
        Inherits System.Collections.ObjectModel.Collection(Of Object)
    End Class

End Namespace
