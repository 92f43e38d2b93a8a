' Stand-in for devDept Eyeshot (CAD control and renderer, not to be had here): namespaces devDept.Eyeshot
' and devDept.Graphics. EntityList and the layer collection keep what they are given (entities, layer
' names, colours, visibility) and move entities with real transforms; the view, display and render
' enums only carry values; render contexts and draw/render parameters do nothing.
Option Strict Off
Imports System.Collections.Generic
Imports System.Linq
Imports devDept.Geometry
Imports devDept.Eyeshot.Entities

Namespace devDept.Eyeshot

    ''' <summary>View directions (numbered as the suite's view buttons expect).</summary>
    Public Enum viewType
        Front = 0
        Right = 1
        Rear = 2
        Left = 3
        Top = 4
        Bottom = 5
        Isometric = 6
        Dimetric = 7
        Trimetric = 8
        Other = 9
        None = 10
    End Enum

    ''' <summary>Viewport display modes (Flat is 3, the suite's reset value).</summary>
    Public Enum displayType
        Wireframe = 0
        Shaded = 1
        Rendered = 2
        Flat = 3
        HiddenLines = 4
    End Enum

    Public Enum projectionType
        Orthographic = 0
        Perspective = 1
    End Enum

    Public Enum actionType
        None = 0
        SelectByPick
        SelectByBox
        SelectVisibleByPick
        SelectVisibleByBox
        Zoom
        Pan
        Rotate
        ZoomWindow
    End Enum

    Public Enum orientationType
        UpAxisY = 0
        UpAxisZ = 1
    End Enum

    Public Enum linearUnitsType
        Unitless = 0
        Inches
        Feet
        Millimeters
        Centimeters
        Meters
    End Enum

    ''' <summary>A list of entities; adding with a layer name stamps the entity's LayerName.</summary>
    <Serializable>
    Public Class EntityList
        Inherits List(Of Entity)

        ''' <summary>The layers of the design holding this list (entities on hidden layers are left out of the box).</summary>
        Friend Property OwnerLayers As LayerKeyedCollection

        Public Sub New()
        End Sub

        Public Sub New(items As IEnumerable(Of Entity))
            MyBase.New(items)
        End Sub

        Public Overloads Sub Add(ent As Entity, layerName As String)
            If ent Is Nothing Then Return
            ent.LayerName = layerName
            MyBase.Add(ent)
        End Sub

        Public Overloads Sub Add(ent As Entity, layerName As String, color As System.Drawing.Color)
            If ent Is Nothing Then Return
            ent.LayerName = layerName
            ent.Color = color
            ent.ColorMethod = colorMethodType.byEntity
            MyBase.Add(ent)
        End Sub

        Public Overloads Sub AddRange(items As IEnumerable(Of Entity))
            If items Is Nothing Then Return
            MyBase.AddRange(items.Where(Function(e) e IsNot Nothing).ToList())
        End Sub

        Public Overloads Sub AddRange(items As IEnumerable(Of Entity), layerName As String)
            If items Is Nothing Then Return
            For Each e In items.ToList()
                Add(e, layerName)
            Next
        End Sub

        Public Overloads Sub AddRange(items As IEnumerable(Of Entity), layerName As String, color As System.Drawing.Color)
            If items Is Nothing Then Return
            For Each e In items.ToList()
                Add(e, layerName, color)
            Next
        End Sub

        ''' <summary>Adds the entity only when the same instance is not already present.</summary>
        Public Sub AddUnique(ent As Entity)
            If ent IsNot Nothing AndAlso Not Contains(ent) Then MyBase.Add(ent)
        End Sub

        Public Sub Translate(dx As Double, dy As Double, Optional dz As Double = 0)
            For Each e In Me
                e.Translate(dx, dy, dz)
            Next
        End Sub

        Public Sub Translate(v As Vector3D)
            Translate(v.X, v.Y, v.Z)
        End Sub

        Public Sub Rotate(angleInRadians As Double, axis As Vector3D)
            For Each e In Me
                e.Rotate(angleInRadians, axis)
            Next
        End Sub

        Public Sub Rotate(angleInRadians As Double, axis As Vector3D, center As Point3D)
            For Each e In Me
                e.Rotate(angleInRadians, axis, center)
            Next
        End Sub

        Public Sub TransformBy(t As Transformation)
            For Each e In Me
                e.TransformBy(t)
            Next
        End Sub

        Public Sub Regen(Optional tolerance As Object = Nothing)
            For Each e In Me
                e.Regen(0)
            Next
        End Sub

        ''' <summary>Size of the box around the visible entities on visible layers (infinite when there are none).</summary>
        Public ReadOnly Property BoxSize As Size3D
            Get
                Return BoxSizeOf(Shown())
            End Get
        End Property

        Private Function Shown() As IEnumerable(Of Entity)
            If OwnerLayers Is Nothing Then Return Me
            Return Me.Where(Function(e)
                                Dim l = OwnerLayers(e.LayerName)
                                Return l Is Nothing OrElse l.Visible
                            End Function)
        End Function

        ''' <summary>Box of the given (visible) entities' stored points; infinite sizes when there are none.</summary>
        Friend Shared Function BoxSizeOf(items As IEnumerable(Of Entity)) As Size3D
            Dim b = Bounds(items)
            If b.Item1 Is Nothing Then Return New Size3D(Double.PositiveInfinity, Double.PositiveInfinity, Double.PositiveInfinity)
            Return New Size3D(b.Item2.X - b.Item1.X, b.Item2.Y - b.Item1.Y, b.Item2.Z - b.Item1.Z)
        End Function

        Friend Shared Function Bounds(items As IEnumerable(Of Entity)) As Tuple(Of Point3D, Point3D)
            Dim mn As Point3D = Nothing, mx As Point3D = Nothing
            For Each e In items
                If e Is Nothing OrElse Not e.Visible Then Continue For
                If e.BoxMin Is Nothing OrElse e.BoxMax Is Nothing Then Continue For
                If mn Is Nothing Then
                    mn = CType(e.BoxMin.Clone(), Point3D) : mx = CType(e.BoxMax.Clone(), Point3D)
                Else
                    mn = New Point3D(Math.Min(mn.X, e.BoxMin.X), Math.Min(mn.Y, e.BoxMin.Y), Math.Min(mn.Z, e.BoxMin.Z))
                    mx = New Point3D(Math.Max(mx.X, e.BoxMax.X), Math.Max(mx.Y, e.BoxMax.Y), Math.Max(mx.Z, e.BoxMax.Z))
                End If
            Next
            Return Tuple.Create(mn, mx)
        End Function
    End Class

    ''' <summary>A named layer with a colour and visibility.</summary>
    <Serializable>
    Public Class Layer
        Public Property Name As String
        Public Property Color As System.Drawing.Color = System.Drawing.Color.Black
        Public Property Visible As Boolean = True

        Public Sub New(name As String)
            Me.Name = name
        End Sub

        Public Sub New(name As String, color As System.Drawing.Color)
            Me.Name = name
            Me.Color = color
        End Sub

        Public Overrides Function ToString() As String
            Return Name
        End Function
    End Class

    ''' <summary>A named FEM material with a colour; its property values are kept as given.</summary>
    <Serializable>
    Public Class Material
        Public Property Name As String
        Public Property Color As System.Drawing.Color = System.Drawing.Color.Black
        Public Property Values As Double()

        Public Sub New(name As String, color As System.Drawing.Color, ParamArray values As Double())
            Me.Name = name
            Me.Color = color
            Me.Values = values
        End Sub

        Public Overrides Function ToString() As String
            Return Name
        End Function
    End Class

    ''' <summary>The layers of a design, by index or by name. Layer 0 ("Default") always exists.</summary>
    Public Class LayerKeyedCollection
        Inherits System.Collections.ObjectModel.Collection(Of Layer)

        ''' <summary>The entities the layers apply to (set by the design); Empty removes from it.</summary>
        Public Property Owner As EntityList

        Public Sub New()
            MyBase.Add(New Layer("Default"))
        End Sub

        Public Sub New(owner As EntityList)
            Me.New()
            Me.Owner = owner
            If owner IsNot Nothing Then owner.OwnerLayers = Me
        End Sub

        Default Public Overloads Property Item(name As String) As Layer
            Get
                Return Me.FirstOrDefault(Function(l) String.Equals(l.Name, name, StringComparison.OrdinalIgnoreCase))
            End Get
            Set(value As Layer)
                Dim i = IndexOf(Item(name))
                If i >= 0 Then MyBase.Item(i) = value Else MyBase.Add(value)
            End Set
        End Property

        Public Overloads Function Add(name As String) As Integer
            Return Add(name, System.Drawing.Color.Black)
        End Function

        Public Overloads Function Add(name As String, color As System.Drawing.Color) As Integer
            MyBase.Add(New Layer(name, color))
            Return Count - 1
        End Function

        Public Overloads Function Contains(name As String) As Boolean
            Return Item(name) IsNot Nothing
        End Function

        ''' <summary>Clears the collection down to the default layer 0.</summary>
        Protected Overrides Sub ClearItems()
            MyBase.ClearItems()
            MyBase.InsertItem(0, New Layer("Default"))
        End Sub

        ''' <summary>Removes every entity on the named layer from the owner list.</summary>
        Public Sub Empty(name As String)
            If Owner Is Nothing Then Return
            Owner.RemoveAll(Function(e) String.Equals(e.LayerName, name, StringComparison.OrdinalIgnoreCase))
        End Sub

        Public ReadOnly Property HasItems As Boolean
            Get
                Return Count > 0
            End Get
        End Property

    End Class

    ''' <summary>Parameters passed to Entity.Draw (nothing is drawn in this stand-in).</summary>
    Public Class DrawParams
        Public Property RenderContext As devDept.Graphics.RenderContextBase = New devDept.Graphics.RenderContextBase()
    End Class

    ''' <summary>Parameters passed to Entity.Render (nothing is rendered in this stand-in).</summary>
    Public Class RenderParams
        Public Property RenderContext As devDept.Graphics.RenderContextBase = New devDept.Graphics.RenderContextBase()
    End Class

End Namespace

Namespace devDept.Graphics

    Public Enum backgroundStyleType
        Solid = 0
        LinearGradient = 1
        Image = 2
        CubicGradient = 3
    End Enum

    Public Enum rasterizerStateType
        CCW_PolygonFill_CullFaceBack_NoPolygonOffset = 0
        CCW_PolygonFill_NoCullFace_NoPolygonOffset
        DepthStencilClipDisabled
    End Enum

    ''' <summary>Render state holder; Push/Pop and SetState only track a nesting depth here.</summary>
    Public Class RenderContextBase
        Private ReadOnly states As New Stack(Of Integer)
        Public Sub PushRasterizerState()
            states.Push(0)
        End Sub

        Public Sub PopRasterizerState()
            If states.Count > 0 Then states.Pop()
        End Sub

        Public Sub SetState(state As rasterizerStateType, Optional value As Boolean = True)
        End Sub
    End Class

End Namespace
