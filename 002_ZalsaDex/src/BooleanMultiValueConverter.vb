' ANDs several bound values into one Boolean, which SaveButtonBinding uses for the SaveEnabled
' flags of every data context.
Imports System.Globalization
Imports System.Windows
Imports System.Windows.Data

Public Class BooleanMultiValueConverter
    Implements IMultiValueConverter

    Public Function Convert(values() As Object, targetType As Type, parameter As Object, culture As CultureInfo) As Object Implements IMultiValueConverter.Convert
        Try
            Return values.All(Function(value) CBool(value))
        Catch ex As Exception
            ' A value that CBool cannot convert lands here and yields True. An empty array also
            ' gives True, from All.
            Return True
        End Try
    End Function

    Public Function ConvertBack(ByVal value As Object, targetTypes() As Type, parameter As Object, culture As CultureInfo) As Object() Implements IMultiValueConverter.ConvertBack
        Throw New NotImplementedException
    End Function
End Class
