' Binding converter between a System.Drawing.Color source and a WPF SolidColorBrush target,
' copying alpha, red, green and blue channel by channel in both directions.
Imports System.Globalization

Public Class ColorToBrushConverter
	Implements System.Windows.Data.IValueConverter

	Public Function Convert(ByVal value As Object, ByVal targetType As System.Type, ByVal parameter As Object, ByVal culture As System.Globalization.CultureInfo) As Object Implements System.Windows.Data.IValueConverter.Convert
		' The implicit cast needs a boxed System.Drawing.Color; any other source type throws.
		Dim drawingColor As System.Drawing.Color = value
		Dim mediaColor As System.Windows.Media.Color = System.Windows.Media.Color.FromArgb(drawingColor.A, drawingColor.R, drawingColor.G, drawingColor.B)

		Return New System.Windows.Media.SolidColorBrush(mediaColor)
	End Function

	Public Function ConvertBack(ByVal value As Object, ByVal targetType As System.Type, ByVal parameter As Object, ByVal culture As System.Globalization.CultureInfo) As Object Implements System.Windows.Data.IValueConverter.ConvertBack
		Dim mediaBrush As System.Windows.Media.SolidColorBrush = value
		Dim mediaColor As System.Windows.Media.Color = mediaBrush.Color
		' The result is built from ARGB numbers only, so a named color such as Red comes back as
		' an unnamed color with the same four channels.
		Dim drawingColor As System.Drawing.Color = System.Drawing.Color.FromArgb(mediaColor.A, mediaColor.R, mediaColor.G, mediaColor.B)
		Return drawingColor
	End Function
End Class
