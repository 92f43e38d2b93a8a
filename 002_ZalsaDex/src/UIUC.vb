' Builds a UCUserInput editor for an IUserInput object and optionally places it in a WPF Grid. The
' overload taking direct clones the input first, returns the clone through direct and builds the
' editor on that copy, so edits land on the clone rather than on the caller's object.
Imports System.Windows.Controls

Public Module UIUC
    Public Function BuildUIUC(ByRef userInputClass As IUserInput, ByRef direct As Object, Optional wpfGrid As Grid = Nothing, Optional DescCol0 As String = "Parameters", Optional DescCol1 As String = "Description", Optional DescCol2 As String = "Value", Optional DescCol3 As String = "Units", Optional _VisibleCol0 As Boolean = True, Optional _VisibleCol1 As Boolean = True, Optional _VisibleCol2 As Boolean = True, Optional _VisibleCol3 As Boolean = True) As UCUserInput
        ' direct receives the clone, letting the caller keep the original untouched and decide
        ' later whether to use the edited copy.
        direct = userInputClass.Clone()
        Return BuildUIUC(CType(direct, IUserInput), wpfGrid, DescCol0, DescCol1, DescCol2, DescCol3, _VisibleCol0, _VisibleCol1, _VisibleCol2, _VisibleCol3)
    End Function

    Public Function BuildUIUC(ByRef userInputClass As IUserInput, Optional wpfGrid As Grid = Nothing, Optional DescCol0 As String = "Parameters", Optional DescCol1 As String = "Description", Optional DescCol2 As String = "Value", Optional DescCol3 As String = "Units", Optional _VisibleCol0 As Boolean = True, Optional _VisibleCol1 As Boolean = True, Optional _VisibleCol2 As Boolean = True, Optional _VisibleCol3 As Boolean = True) As UCUserInput
        Dim ucuserinput = New UCUserInput(userInputClass, DescCol0, DescCol1, DescCol2, DescCol3, _VisibleCol0, _VisibleCol1, _VisibleCol2, _VisibleCol3, 10)
        ' Without a grid the control is only returned, and the caller must place it.
        If Not wpfGrid Is Nothing Then wpfGrid.Children.Add(ucuserinput)
        Return ucuserinput
    End Function

End Module
