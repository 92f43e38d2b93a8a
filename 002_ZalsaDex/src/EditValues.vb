Imports System.Windows.Controls

Partial Public Class EditValues

    ''' <summary>
    ''' Opens the shared editor on one value and writes the edited value back through the ByRef
    ''' source only when the editor reports acceptance. The return value tells the caller whether
    ''' that happened.
    ''' </summary>
    Public Shared Function SingleInput(ByRef source As Object,
                                       uiType As PublicConst.UITypes,
                                       unitType As ClsUnit,
                                       headerText As String,
                                       ToolTip As String,
                                       Description As String,
                                       Optional Title As String = "",
                                       Optional EnableEdit As Boolean = True,
                                       Optional DescCol0 As String = "Parameters",
                                       Optional DescCol1 As String = "Description",
                                       Optional DescCol2 As String = "Value",
                                       Optional DescCol3 As String = "Units",
                                       Optional VisibleCol0 As Boolean = True,
                                       Optional VisibleCol1 As Boolean = True,
                                       Optional VisibleCol2 As Boolean = True,
                                       Optional VisibleCol3 As Boolean = True, Optional Col2MinWidth As Integer = 10) As Boolean

        ' Wraps the incoming value with its UI type, unit, header, tooltip and description so the
        ' editor can show them together.
        Dim viewmodel As New SingleInputClass With {
            .UiType = uiType,
            .UnitType = unitType,
            .HeaderText = headerText,
            .SingleItem = source,
            .ToolTip = ToolTip,
             .Description = Description,
            .EnableEdit = EnableEdit
            }

        ' Column captions, visibility flags and minimum width are forwarded as given. The trailing
        ' True and Nothing are passed to WPFUserInput.Edit unchanged.
        If WPFUserInput.Edit(viewmodel, Title, DescCol0, DescCol1, DescCol2, DescCol3, VisibleCol0, VisibleCol1, VisibleCol2, VisibleCol3, Col2MinWidth, True, Nothing) Then
            source = viewmodel.SingleItem
            Return True
        Else
            ' On cancel or rejection, source keeps its original value.
            Return False
        End If
    End Function


End Class
