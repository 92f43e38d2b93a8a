''' <summary>
''' Reads a turnbuckle table from a resource once into a shared DataTable and builds shared
''' drop-down labels of the form DiaXTake_Up, one per row. GetTurnbuckleData copies every column of
''' the first row accepted for a given diameter and take-up into the instance properties.
''' CalculateAdjSize divides a breaking strength by the guy safety factor and returns the label of
''' the first row whose work load, times 1000, covers it. If no row covers it, the row with the
''' largest work load is used instead.
''' </summary>
<Serializable()>
Public Class ClsTurnbuckle
    ''' <summary>
    ''' Shared initializers run before the shared constructor, so the table is loaded before the
    ''' drop-down list is built; the methods below iterate copies of it.
    ''' </summary>
    Private Shared Property Table As DataTable = XMLResources.GetTable(My.Resources.Turnbuckle, "Turnbuckle")
    Public Shared ReadOnly Property DropDownList As New List(Of Object)

    Shared Sub New()
        'this section is to create drop down combobox on the UI for Turnbuckle
        Try
            ' Labels follow the resource's row order; an exception shows a message and leaves the
            ' list partly filled.
            For Each row As DataRow In Table.Rows
                DropDownList.Add(row("Dia").ToString & "X" & row("Take_Up").ToString)
            Next
        Catch ex As Exception
            WPFError.ShowMessage(ex)
        End Try
    End Sub

    Public Property Dia As Double
    Public Property Take_Up As Double
    Public Property Work_Load As Double
    Public Property Weight As Double
    Public Property B_Jaw_Width As Double
    Public Property G_Jaw_Depth As Double
    Public Property SS_Eye_ID As Double
    Public Property OO_Pin_Dia As Double
    Public Property Half_Len_JawJaw As Double
    ''' <summary>
    ''' Size of Round Hole
    ''' </summary>
    Public Property U_Eye_Round_Dia As Double
    Public Property Weight_JawEye As Double
    Public Property Half_Len_JawEye As Double

    Public Sub GetTurnbuckleData(Dia As Double, TakeUp As Integer)
        Try
            ' The local name shadows the shared table, and the loop walks a copy of it.
            Dim Table As DataTable = ClsTurnbuckle.Table.Copy
            For Each row As DataRow In Table.Rows
                Dim sDia As Double = Val(row("Dia"))
                Dim sTU As Double = Val(row("Take_Up"))
                ' Only the first row that IsMatch accepts for both values is used; if none is
                ' accepted, every property keeps its earlier value.
                If ValretroFunctions.IsMatch(sDia, Dia, 0.01) And ValretroFunctions.IsMatch(sTU, TakeUp, 0.01) Then
                    Me.Dia = Val(row("Dia"))
                    Take_Up = Val(row("Take_Up"))
                    Work_Load = Val(row("Work_Load"))
                    Weight = Val(row("Weight"))
                    B_Jaw_Width = Val(row("B_Jaw_Width"))
                    G_Jaw_Depth = Val(row("G_Jaw_Depth"))
                    ' The SS_Eye_ID property is filled from the S_Eye_ID column.
                    SS_Eye_ID = Val(row("S_Eye_ID"))
                    OO_Pin_Dia = Val(row("OO_Pin_Dia"))
                    Half_Len_JawJaw = Val(row("Half_Len_JawJaw"))
                    U_Eye_Round_Dia = Val(row("U_Eye_Round_Dia"))
                    Weight_JawEye = Val(row("Weight_JawEye"))
                    Half_Len_JawEye = Val(row("Half_Len_JawEye"))
                    Exit For
                End If
            Next
        Catch ex As Exception
            WPFError.ShowMessage(ex)
        End Try
    End Sub

    Public Shared Function CalculateAdjSize(BS As Double, GuySettings As ClsSettings_Guy) As String
        Dim AdjSize As String = " "
        Dim AdjBS As Double
        Dim TurnBuckleDataWLL As Double = 0.0

        ' A non-positive strength becomes 784; with Guy_SF_ASD 2, AdjBS is 392, so a row with
        ' Work_Load 0.5 (500) qualifies.
        If BS <= 0 Then BS = 784
        AdjBS = BS / GuySettings.Guy_SF_ASD
        Dim TurnBuckleData As DataTable = ClsTurnbuckle.Table.Copy
        For Each tBuckleRow As DataRow In TurnBuckleData.Rows
            ' On a failed parse TryParse sets the value to 0, so that row qualifies only when
            ' AdjBS is zero or negative.
            Double.TryParse(tBuckleRow("Work_Load").ToString, TurnBuckleDataWLL)
            ' The first qualifying row wins, so the table's row order decides the result.
            If (TurnBuckleDataWLL * 1000 >= AdjBS) Then
                AdjSize = tBuckleRow("Dia").ToString & "X" & tBuckleRow("Take_Up").ToString
                Exit For
            End If
        Next
        ' The single-space starting value means no row qualified.
        If AdjSize = " " Or AdjSize Is Nothing Then
            Dim MaxWorkLoad As Object = TurnBuckleData.Compute("MAX([Work_Load])", "")
            ' The maximum is matched back to its rows as a string, and the first row found
            ' supplies the label.
            Dim tBuckleRows As DataRow() = TurnBuckleData.Select("Work_Load = '" & Convert.ToString(MaxWorkLoad, System.Globalization.CultureInfo.InvariantCulture) & "'")
            If tBuckleRows IsNot Nothing AndAlso tBuckleRows.Length > 0 Then
                AdjSize = tBuckleRows(0)("Dia").ToString & "X" & tBuckleRows(0)("Take_Up").ToString
            End If
        End If

        Return AdjSize
    End Function
End Class
