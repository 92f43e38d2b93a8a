''' <summary>
''' Extension helpers for IEntry collections and IRaisePropertyChanged objects. They read a property
''' by name through reflection, with one optional dot level, and look up entries by header. They
''' also raise property changes for every entry of an IUserInput, followed by the save button's
''' enabled state and tooltips. A failed property read is logged and returns Nothing instead of
''' throwing.
''' </summary>
Public Module IEntryHelper
    <Runtime.CompilerServices.Extension()>
    Public Function GetPropertyValue(ByVal src As Object, ByVal propName As String) As Object

        Try
            ' A dotted name reads only its first two segments, so "A.B.C" returns A.B. A missing
            ' property makes GetProperty return Nothing, so the GetValue after it throws and the
            ' Catch logs it.
            If propName.Contains(".") Then
                Dim temp = propName.Split(New Char() {"."c})

                Dim Temp1 = src.GetType().GetProperty(temp(0)).GetValue(src, System.Reflection.BindingFlags.GetProperty, Nothing, Nothing, Nothing)

                Return Temp1.GetType().GetProperty(temp(1)).GetValue(Temp1, System.Reflection.BindingFlags.GetProperty, Nothing, Nothing, Nothing)
            End If
            Return src.GetType().GetProperty(propName).GetValue(src, System.Reflection.BindingFlags.GetProperty, Nothing, Nothing, Nothing)
        Catch ex As Exception
            ValretroLogAppend("Error Getting Property: " & propName, False)
            Return Nothing
        End Try
    End Function

    <System.Runtime.CompilerServices.Extension()>
    Public Function UIEntriesContains(ByVal UIEntries As IEnumerable(Of IEntry), ByVal Parameter As String) As Boolean
        ' UIEntriesContains and Contains below use the same logic: a Nothing collection gives
        ' False, otherwise the result is True when any entry's Header IsEqual to Parameter.
        If UIEntries Is Nothing Then Return False
        Return UIEntries?.Any(Function(IEntry) IEntry?.Header.IsEqual(Parameter))
    End Function

    <System.Runtime.CompilerServices.Extension()>
    Public Function Contains(ByVal UIEntries As IEnumerable(Of IEntry), ByVal Parameter As String) As Boolean
        If UIEntries Is Nothing Then Return False
        Return UIEntries.Any(Function(IEntry) IEntry?.Header.IsEqual(Parameter))
    End Function

    <System.Runtime.CompilerServices.Extension()>
    Public Sub TryRaise(ByVal source As IRaisePropertyChanged, ByVal entry As String)
        If IsNotBlank(entry) Then
            source?.RaisePropertyChanged(entry)
        End If
    End Sub

    <Runtime.CompilerServices.Extension()>
    Public Sub RaisePropertyChangedAll(ByVal source As IRaisePropertyChanged)
        ' A source that is not an IUserInput, or whose UserInput is Nothing, returns here without
        ' raising anything, including the two save-related names at the end.
        Dim UserInputs = TryCast(source, IUserInput)?.UserInput
        If UserInputs Is Nothing Then Return
        For Each IEntry In From x In UserInputs
                           Where x IsNot Nothing
            If IEntry Is Nothing Then
                Continue For
            Else
                IEntry.RaisePropertyChanged()
            End If
        Next
        source.RaisePropertyChanged(NameOf(ISaveButton.SaveEnabled))
        source.RaisePropertyChanged(NameOf(WPFNotificationsBase.SaveToolTips))
    End Sub

End Module
