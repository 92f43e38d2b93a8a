' Holds temperature-keyed material property rows as an editable collection. Setting EnableEdit
' copies the flag to each row held at that moment, and Edit opens a grid dialog over the
' collection. Validate checks that temperatures rise strictly from row to row.
Imports System.Printing.IndexedProperties
Imports System.Runtime.CompilerServices
Imports System.Runtime.InteropServices
Imports System.Windows
Imports MathNet.Numerics
Imports MathNet.Numerics.Distributions
Imports MathNet.Numerics.LinearAlgebra.Factorization
Imports ZalsaDex.InputOutput

<Serializable> Public Class MaterialPropertyRowCol
    Inherits WPFNotificationsCollectionBase(Of MaterialPropertyRow)
    Implements IUserInputs

    Private _EnableEdit As Boolean
    Public Property EnableEdit As Boolean
        Get
            Return Me._EnableEdit
        End Get
        Set(value As Boolean)
            Me._EnableEdit = value
            For Each Cond As MaterialPropertyRow In Me
                Cond.EnableEdit = value
            Next
        End Set
    End Property

    Public Overrides Function Edit() As Boolean
        Dim Ret As Boolean = WPFUserInputDG.Edit(Me, "Material Properties at Temperature", 1050, 450, True, False, Nothing)
        Return Ret
    End Function

    Public Overrides Sub Validate()
        ' Clearing first keeps errors from an earlier run from lingering after the rows are
        ' corrected.
        Me.ClearCollectionErrorsAll()

        If Me.Count > 1 Then
            For i As Integer = 1 To Me.Count - 1
                ' Equal temperatures also fail. For example, 20 then 20 flags the second row, and
                ' only the later row of each bad pair is marked.
                If Me.Item(i).Temperature <= Me.Item(i - 1).Temperature Then
                    Me.Item(i).ValidateTemperatureAscending()
                End If
            Next
        End If

        ' Notifies listeners of SaveEnabled once errors have been cleared and re-marked.
        Me.RaisePropertyChanged("SaveEnabled")
    End Sub

End Class
