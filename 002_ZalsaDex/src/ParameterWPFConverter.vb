Imports System.Globalization
Imports System.Text.RegularExpressions
Imports System.Windows.Data

''' <summary>
''' Passes values through unchanged in both directions. Its only job is to keep partial numeric text
''' from reaching the source while the user types.
''' </summary>
Public Class ParameterWPFConverter
    Implements IValueConverter
#Region "Conversion"
    Protected Function Convert(value As Object, targetType As Type, parameter As Object, culture As CultureInfo) As Object Implements IValueConverter.Convert

        ' No formatting is applied on the way to the target.
        Return value
    End Function

    Public Function ConvertBack(value As Object, targetType As Type, parameter As Object, culture As CultureInfo) As Object Implements IValueConverter.ConvertBack

        Dim strValue As String = value.ToString
        Const RegPatternNumeric As String = "^[0-9,\-,\+,\.,E,e]*$"
        'this is for wpf don't forget
        If Not Regex.Match(strValue, RegPatternNumeric).Success _
        OrElse Not IsNumeric(strValue) _
        OrElse Regex.Match(strValue, "\.$").Success _
        OrElse Regex.Match(strValue, "\..*0$").Success _
        OrElse strValue.IsBlank OrElse strValue = "-" _
        OrElse Regex.Match(strValue, "^[0-9]+(e|E)(\+|\-)?[0-9]?$").Success Then
            ' Uses the same filter as ImperialMetricConverter: "3.", "3.10" or "-" are held back,
            ' while "3.1" passes.
            Return Binding.DoNothing
        End If

        Return value
    End Function
#End Region
End Class
