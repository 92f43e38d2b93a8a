' Keeps a list of per-mode damping/frequency entries whose length follows NumOfModes, numbered 1,
' 2, 3… in list order. It checks that overridden frequencies rise from each entry to the next, and
' forwards damping-enable changes and file I/O to every entry.
Imports System.Drawing.Printing
Imports Ookii.Dialogs.Wpf

<Serializable()>
Partial Public Class ClsDampFreq_Collection
    Inherits WPFNotificationsCollectionBase(Of ClsDampFreq)
    Implements IUserInputs

    Private _NumOfModes As Double

    Public Property NumOfModes As Double
        Get
            Return _NumOfModes
        End Get
        Set(value As Double)
            ' Growing appends new entries at the end, so existing ones keep their values. From
            ' Count 2 to 4, entries at indexes 2 and 3 get Mode 3 and 4. Shrinking removes from
            ' the end: from 5 to 3, indexes 4 then 3 go.
            _NumOfModes = value
            If value > Count Then
                For X As Double = Count To value - 1
                    Me.Add(New ClsDampFreq)
                    Me(X).Mode = X + 1
                Next
            ElseIf value < Count Then
                For X As Double = Count To value + 1 Step -1
                    RemoveAt(X - 1)
                Next
            Else
                'Same
            End If
            Validate()
        End Set
    End Property

    Public Sub New()
    End Sub
    Public Overrides Sub Validate()
        ' The pair check only applies when both entries override their frequency. An equal
        ' frequency counts as an error, so overridden frequencies must strictly increase.
        ElevationHelper.ValidateListNext(Me, "Frequency", AddressOf Validate2Items)
        If Count > 0 Then
            For Each item As ClsDampFreq In Me
                item.RaisePropertyChanged("Damping")
            Next
        End If
        ' Every entry's Damping is re-raised, and so are these two, so bindings refresh after
        ' errors change.
        RaisePropertyChanged("SaveEnabled")
        RaisePropertyChanged("SaveToolTips")
    End Sub
    Private Sub Validate2Items(Current As ClsDampFreq, Other As ClsDampFreq, propertyName As String)
        If Current.OverrideFrequency And Other.OverrideFrequency Then
            If Other.Frequency <= Current.Frequency Then
                Other.AddCollectionError(propertyName, String.Format("The mode for this frequency should be greater than the previous mode: > {0}", Current.Frequency), Severity.Error)
            End If
        End If
    End Sub

    Public Sub OverrideDampingEnableChanged()
        For Each Item As ClsDampFreq In Me
            Item.OverrideDampingEnableChanged()
        Next
    End Sub
    Public Sub FileIO(prefix As String)
        ' Each entry writes or reads under the same prefix, in list order.
        For Each item As ClsDampFreq In Me
            item.FileIO(prefix)
        Next
    End Sub

End Class
