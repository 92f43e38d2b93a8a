' Turns a Visibility value into a grid row height for WPF bindings. Hidden or Collapsed give a
' zero-height row, Visible gives Auto, and converting back leaves the source untouched.
Imports System.Windows
Imports System.Windows.Controls
Imports System.Windows.Data

Public Class RowVisibilityConverter
    Implements IValueConverter

    Public Function Convert(ByVal value As Object, targetType As Type, parameter As Object, culture As System.Globalization.CultureInfo) As Object Implements IValueConverter.Convert
        Dim InputValue = value

        If InputValue = Visibility.Hidden OrElse InputValue = Visibility.Collapsed Then
            Return New GridLength(0)
        End If

        ' Both branches return Auto, so Visible gets an auto-sized row just as any other value
        ' that reaches this point does.
        Select Case InputValue
            Case Visibility.Visible
                Return GridLength.Auto
            Case Else
                Return GridLength.Auto
        End Select

    End Function

    Public Function ConvertBack(ByVal value As Object, targetType As Type, parameter As Object, culture As System.Globalization.CultureInfo) As Object Implements IValueConverter.ConvertBack
        Return Binding.DoNothing
    End Function

End Class
