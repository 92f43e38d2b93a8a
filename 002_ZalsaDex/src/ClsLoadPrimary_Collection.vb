' Keeps primary loads in order and gives each load a Number equal to its 1-based position as it is
' added. It looks loads up by load type, lists the distinct load types, builds a numbered
' description/abbreviation table and zeroes every load's forces.
Imports MathNet.Numerics.LinearAlgebra.Double

<Serializable>
Public Class ClsLoadPrimary_Collection
    Inherits WPFNotificationsCollectionBase(Of ZalsaDex.ClsLoadPrimary)
    Implements IUserInputs

#Region "QuickAdd"
    Public Overloads Sub Add(Desc_Long As String,
                             Desc_Short As String,
                             LoadType As String,
                             Forces As DenseVector,
                             Optional Config As ClsConfig = Nothing)

        ' Numbering is Count + 1, so after n additions the loads are numbered 1..n.
        Me.Add(New ClsLoadPrimary(Me.Count + 1, Desc_Long, Desc_Short, LoadType, Config, Forces))
    End Sub

    Public Overrides Sub AddRange(Loads As IEnumerable(Of ClsLoadPrimary))
        For Each load In Loads
            Me.Add(load)
            ' Any Number the incoming load already carries is replaced by its new position.
            Me.Last.Number = Me.Count
        Next
    End Sub

#End Region

    Public Function Find_LoadType(LoadType As String) As ClsLoadPrimary
        ' Case-insensitive match; returns the first hit, or Nothing when no load type matches.
        Return Me.FirstOrDefault(Function(loadPrimary As ClsLoadPrimary) UCase(loadPrimary.LoadType) = UCase(LoadType), Nothing)
    End Function

    Public Function Find_LoadType_Index(LoadType As String) As Integer
        For i = 0 To Me.Count - 1
            ' This comparison is case-sensitive, unlike Find_LoadType, so "dead" and "Dead" can
            ' give different results; -1 means not found.
            If Me(i).LoadType = LoadType Then Return i
        Next
        Return -1
    End Function

    Public Function Unique_Primary_Loads() As List(Of Object)
        Dim UniqueLoadTypes As New List(Of Object)

        For Each load In Me
            List_Add_Unique_Object(UniqueLoadTypes, load.LoadType)
        Next

        Return UniqueLoadTypes
    End Function

    Public Function Generate_Output() As ClsOutput_Collection

        Dim Desc_Long As New List(Of Object)
        Dim Desc_Short As New List(Of Object)
        Dim LoadNum As New List(Of Integer)
        For i = 0 To Me.Count - 1
            Dim Load = Me(i)
            ' Table numbers come from position (i + 1), not from each load's Number property.
            LoadNum.Add(i + 1)
            Desc_Long.Add(Load.Desc_Long)
            Desc_Short.Add(Load.Desc_Short)
        Next

        Dim TableData As New Reports.Add.ClsTableData(Me, 0, "Primary Loads", "Abbreviations are used in Load Combinations", "", False, True, True)

        With TableData.Cols
            .AddInteger(LoadNum, "Number", "")
            .AddCol("Description", "", Unit.String, 0, 1, Desc_Long)
            .AddCol("Abbreviation", "", Unit.String, 1, 1, Desc_Short)
        End With

        Return TableData.Output(Nothing, True)

    End Function

    Public Sub SetForcesToZero()
        For Each loadPrimary In Me
            ' Each load's vector is zeroed in place, and the loads stay in the collection.
            loadPrimary.SetForcesToZero()
        Next
    End Sub

End Class
