Imports System.Globalization
Imports System.Text.RegularExpressions
Imports System.Windows.Data

''' <summary>
''' Binds a numeric source value to a text field shown in display units. The converter parameter
''' must be indexable as unit object, source units and display units, in that order.
''' </summary>
Public Class ImperialMetricConverter
    Implements IValueConverter
#Region "Conversion"
    Protected Function Convert(value As Object, targetType As Type, parameter As Object, culture As CultureInfo) As Object Implements IValueConverter.Convert
        'parameter contains units and input units and output units
        Dim unit As ClsUnit = parameter(0)
        Dim InputUnits As String = parameter(1)
        Dim OutputUnits As String = parameter(2)

        'We need to add the reference elevation and then convert it
        If unit.UseReferenceElevation Then
            ' The reference elevation is added in source units before conversion. ConvertBack
            ' undoes the two steps in reverse order.
            value += ClsReferenceElevations.ReferenceElevation
        End If

        If InputUnits <> OutputUnits AndAlso IsNumeric(value) Then
            value = unit.Conversion(value, InputUnits, OutputUnits)
        End If

        Return unit.SendStrToFormSame(value, OutputUnits)

    End Function

    Public Function ConvertBack(value As Object, targetType As Type, parameter As Object, culture As CultureInfo) As Object Implements IValueConverter.ConvertBack
        'parameter contains units and input units and output units
        Dim unit As ClsUnit = parameter(0)
        Dim InputUnits As String = parameter(1)
        Dim OutputUnits As String = parameter(2)
        Dim strValue As String = value.ToString

        ' Rejects text that is still being typed, so the source is not overwritten mid-entry. This
        ' covers a trailing dot, a decimal ending in 0 such as 2.50, a lone minus, and an exponent
        ' with at most one digit.
        Const RegPatternNumeric As String = "^[0-9,\-,\+,\.,E,e]*$"
        'this is for wpf don't forget
        If Not Regex.Match(strValue, RegPatternNumeric).Success _
        OrElse Not IsNumeric(strValue) _
        OrElse Regex.Match(strValue, "\.$").Success _
        OrElse Regex.Match(strValue, "\..*0$").Success _
        OrElse strValue.IsBlank OrElse strValue = "-" _
        OrElse Regex.Match(strValue, "^[0-9]+(e|E)(\+|\-)?[0-9]?$").Success Then
            ' Binding.DoNothing leaves the source property untouched.
            Return Binding.DoNothing
        End If


        If InputUnits <> OutputUnits Then
            ' The unit arguments are swapped here to go from display units back to source units.
            value = unit.Conversion(value, OutputUnits, InputUnits)
        End If
        If unit.UseReferenceElevation Then
            value = CDbl(value) - ClsReferenceElevations.ReferenceElevation
        End If

        Return value
    End Function
#End Region
End Class
