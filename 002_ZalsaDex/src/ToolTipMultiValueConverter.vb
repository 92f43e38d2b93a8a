' Merges the SaveToolTips values of several data contexts into one tooltip. It drops the two stock
' texts and falls back to the first value when nothing else remains.
Imports System.Globalization
Imports System.Windows
Imports System.Windows.Data

Public Class ToolTipMultiValueConverter
    Implements IMultiValueConverter

    Public Function Convert(values() As Object, targetType As Type, parameter As Object, culture As CultureInfo) As Object Implements IMultiValueConverter.Convert
        Try
            Dim defaultToolTip As Object = If(values.Count > 0, values(0), "Save edited values.")
            ' Example: {"Save edited values.", "Height missing"} gives "Height missing". {"Save
            ' edited values.", "Analyze Lift."} filters down to empty, so the first value is
            ' returned.
            Dim toolTips As String = String.Join(Environment.NewLine, values.Select(Function(item) CStr(item)).Where(Function(item) Not item.In({"Save edited values.", "Analyze Lift."}))).Trim
            Return If(ValretroFunctions.IsBlank(toolTips), defaultToolTip, toolTips)
        Catch ex As Exception
            Return "Save edited values."
        End Try
    End Function

    Public Function ConvertBack(ByVal value As Object, targetTypes() As Type, parameter As Object, culture As CultureInfo) As Object() Implements IMultiValueConverter.ConvertBack
        Throw New NotImplementedException
    End Function
End Class
