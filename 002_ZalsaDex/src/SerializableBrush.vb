' Stores a brush as an ARGB hex string so it can be serialized, and rebuilds a SolidColorBrush
' from that string on demand. Implicit conversions in both directions let callers assign Brush and
' SerializableBrush interchangeably, and only a solid color's value is kept across that round
' trip.
Imports System.Windows
Imports System.Windows.Media
Imports System.Xml.Serialization

<Serializable>
Public Class SerializableBrush
    Private _color As String

    ' Public parameterless constructor required by XmlSerializer
    Public Sub New()
        _color = "#FFFFFFFF" ' Default
    End Sub

    Public Sub New(ByVal brush As Brush)
        If TypeOf brush Is SolidColorBrush Then
            Me._color = ColorToHex(DirectCast(brush, SolidColorBrush).Color)
        Else
            ' Gradient or other brush types keep none of their content and become opaque white.
            _color = "#FFFFFFFF" ' Default to white, if not a SolidColorBrush
        End If
    End Sub

    Public Sub New(ByVal color As Color)
        Me._color = ColorToHex(color)
    End Sub

    <XmlAttribute("Color")>
    Public Property Color As String
        Get
            Return Me._color
        End Get
        Set(ByVal value As String)
            Me._color = value
        End Set
    End Property

    Public Function ToBrush() As Brush
        Return New SolidColorBrush(HexToColor(Me._color))
    End Function

    ' Implicit conversions to ease the use of this class
    Public Shared Widening Operator CType(ByVal brush As Brush) As SerializableBrush
        Return New SerializableBrush(brush)
    End Operator

    Public Shared Widening Operator CType(ByVal sb As SerializableBrush) As Brush
        Return sb.ToBrush()
    End Operator

    Private Shared Function ColorToHex(ByVal color As Color) As String
        ' Each channel becomes two uppercase hex digits in A, R, G, B order, e.g. opaque red
        ' becomes #FFFF0000.
        Return $"#{color.A:X2}{color.R:X2}{color.G:X2}{color.B:X2}"
    End Function

    Private Shared Function HexToColor(ByVal hex As String) As Color
        Dim converted As Object = ColorConverter.ConvertFromString(hex)
        ' A Nothing result from the converter is replaced by a default Color instead of being
        ' cast.
        Return If(converted Is Nothing, New Color(), DirectCast(converted, Color))
    End Function
End Class
