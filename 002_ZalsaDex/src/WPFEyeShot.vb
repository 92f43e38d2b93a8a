' Converts colors between System.Drawing.Color, WPF Color, SolidColorBrush and a packed 32-bit
' ARGB integer, and lets Eyeshot entity lists take a WPF color. The integer form packs the bytes
' as B, G, R, A in BitConverter order. ToMediaColor and ToDrawingColor unpack them in reverse
' order, so a color passed through ToArgb and then either unpacker keeps all four channels
' unchanged.
Imports devDept.Eyeshot
Imports devDept.Eyeshot.Entities
Imports System.Windows.Media
Imports MathNet.Numerics
Imports System.Runtime.CompilerServices

Public Module WPFEyeShot

    <Extension()>
    Public Function ToBrush(drawingColor As System.Drawing.Color) As Brush
        Dim mediaColor As System.Windows.Media.Color = ToMediaColor(drawingColor)
        Return New SolidColorBrush(mediaColor)
    End Function

    <Extension()>
    Public Function ToBrush(mediaColor As System.Windows.Media.Color) As Brush
        Return New SolidColorBrush(mediaColor)
    End Function

    <Extension()>
    Public Function ToMediaColor(drawingColor As System.Drawing.Color) As System.Windows.Media.Color
        Return System.Windows.Media.Color.FromArgb(drawingColor.A, drawingColor.R, drawingColor.G, drawingColor.B)
    End Function

    <Extension()>
    Public Function ToDrawingColor(mediaColor As System.Windows.Media.Color) As System.Drawing.Color
        Return System.Drawing.Color.FromArgb(mediaColor.A, mediaColor.R, mediaColor.G, mediaColor.B)
    End Function

    Public Function ToArgb(solidBrush As SolidColorBrush) As Integer
        Return ToArgb(solidBrush.Color)
    End Function

    Public Function ToArgb(color As System.Drawing.Color) As Integer
        Dim bytes() As Byte = New Byte() {color.B, color.G, color.R, color.A}
        ' On little-endian hardware B lands in the lowest byte, giving 0xAARRGGBB. For example,
        ' A=255, R=16, G=32, B=48 gives 0xFF102030, which as an Int32 is -15720400.
        Return BitConverter.ToInt32(bytes, 0)
    End Function

    Public Function ToArgb(color As System.Windows.Media.Color) As Integer
        Dim bytes() As Byte = New Byte() {color.B, color.G, color.R, color.A}
        Return BitConverter.ToInt32(bytes, 0)
    End Function

    Public Function ToMediaColor(argb As Integer) As System.Windows.Media.Color
        Dim bytes() As Byte = BitConverter.GetBytes(argb)
        ' GetBytes returns the same byte order that ToArgb built from, so index 3 is alpha and
        ' index 0 is blue.
        Return System.Windows.Media.Color.FromArgb(bytes(3), bytes(2), bytes(1), bytes(0))
    End Function

    Public Function ToDrawingColor(argb As Integer) As System.Drawing.Color
        Dim bytes() As Byte = BitConverter.GetBytes(argb)
        Return System.Drawing.Color.FromArgb(bytes(3), bytes(2), bytes(1), bytes(0))
    End Function

    Public Function ToBrush(argb As Integer) As Brush
        Dim mediaColor As System.Windows.Media.Color = ToMediaColor(argb)
        Return New SolidColorBrush(mediaColor)
    End Function

    Public Function ToMediaColor(setting As Setting) As System.Windows.Media.Color
        ' Convert.ToInt32 must accept setting.Value, or the call throws. The result is then
        ' unpacked the same way as in ToMediaColor(argb).
        Dim argb As Integer = Convert.ToInt32(setting.Value)
        Dim bytes() As Byte = BitConverter.GetBytes(argb)
        Return System.Windows.Media.Color.FromArgb(bytes(3), bytes(2), bytes(1), bytes(0))
    End Function

    ''' <summary>
    ''' Extension to allow Color to be referenced as System.Windows.Color instead of System.Drawing.Color
    ''' </summary>
    <Extension()>
    Public Sub AddRange(ByVal entitySourc As EntityList, entities As EntityList,
                        layerName As String, color As System.Windows.Media.Color)
        ' Qualifying with the module name picks the Media-to-Drawing ToDrawingColor overload, then
        ' the list, layer name and converted color go to EntityList.AddRange.
        entitySourc.AddRange(entities, layerName, WPFEyeShot.ToDrawingColor(color))
    End Sub

End Module
