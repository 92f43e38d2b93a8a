' Holds the nozzles attached to a riser stack and turns them into reports and analysis input:
' input echo tables, a weight table, a nozzle load check report and an FEA load vector. Report
' numbering comes from each nozzle's position in the list (index + 1), so reordering the list
' renumbers the output. Nozzle geometry is solved on each nozzle before its elevations are read
' for analysis. The DisableValidation flag is shared state that stops validation from re-entering
' itself.
Imports MathNet.Numerics.LinearAlgebra.Double
Imports ZalsaDex.General


<Serializable()>
Public Class ClsNozzle_Collection
    Inherits StackAttachDiscreteCollection(Of ClsNozzle)
    Implements IUserInputs
    Implements IInputEcho
    Public Overrides Function InputEcho(TOCLevel As Integer) As ClsOutput_Collection

        ' An empty collection returns before any renumbering or table building.
        If Count = 0 Then Return New ClsOutput_Collection
        For Each Noz In Me
            Noz.Number = IndexOf(Noz) + 1
        Next
        Dim UIEntries = Props.UIEntries1.ToList

        ' Keeps only the first nine UI entries for the geometry table; with 12 entries this
        ' removes 3 items starting at index 9. Fewer than nine entries would make RemoveRange
        ' throw.
        UIEntries.RemoveRange(9, UIEntries.Count - 9)

        Dim UIEntries_Loads = Props.UIEntries1.ToList
        ' Keeps entry 0 and everything from index 9 onward, so the loads table repeats the leading
        ' column of the geometry table.
        UIEntries_Loads.RemoveRange(1, 8)

        Dim Output = InputEchoBuilderCollection(TOCLevel, Riser.RiserType, UIEntries, Nothing, False)
        Output.Add(InputEchoBuilderCollection(TOCLevel, Riser.RiserType, UIEntries_Loads, Nothing, True))
        For Each Noz In Me.Where(Function(x) x.IsLoads)
            ' The parent is set just before the echo so the load echo is tied to the nozzle that
            ' owns it.
            Noz.NozLoads.Parent = Noz
            Output.Add(Noz.NozLoads.InputEchoNozzle(TOCLevel, Riser.RiserType, IndexOf(Noz) + 1))
        Next

        Return Output

    End Function

    Sub New()

        Defaults()
        DisableValidation = False
    End Sub

    Private Sub Defaults()
        Header = "Nozzle(s)"

        StackAttachLoadType = "Point"
        Layer = "Nozzle"
        FileIOKey = "_Nozzle_"
    End Sub

    Public Overrides Function Edit() As Boolean
        Return WPFUserInputDG.Edit(Me, "Nozzles", 500, 450, True, False, Nothing)
    End Function

    ''' <summary>
    ''' With "Analysis", each nozzle adds top, bottom, mid and elevation (four values). Any other
    ''' sequence type adds only the elevation.
    ''' </summary>
    Public Function List_Elev1(Optional SequenceType As String = "Analysis") As List(Of Double)
        Dim List_Elev As New List(Of Double)

        For Each Noz In Me
            Noz.SolveNozzleGeometry()
            Select Case SequenceType
                Case "Analysis"
                    List_Elev.Add(Noz.ELtop)
                    List_Elev.Add(Noz.ELbot)
                    List_Elev.Add(Noz.ElMid)
            End Select
            List_Elev.Add(Noz.Elevation)
        Next

        Return List_Elev
    End Function
    Public Function CheckNozLoads(TOCLevel As Integer) As OutputResult
        Try
            Dim OutputText = New ClsOutput_Collection

            Dim Result = "PASS"
            For i = 0 To Count - 1
                Dim Noz = Me(i)
                Dim ResultNoz = "" 'default("") needed so ResultNoz is not lost
                Dim Output = Noz.CheckNozLoads(TOCLevel + 2, $"{RiserName}Nozzle # {i + 1} ", RisElems, ResultNoz)
                ' One failing nozzle makes the whole check FAIL. Every nozzle is checked, but only
                ' nozzles with loads and WRC107 set add report text.
                If ResultNoz = "FAIL" Then Result = "FAIL"
                If Noz.IsLoads And Noz.WRC107 Then
                    OutputText.Add(Noz.Generate_Output(TOCLevel + 1, i + 1, ResultNoz))
                    OutputText.Add(Output)
                End If
            Next

            Dim Out = New ClsOutput_Collection
            ' With no nozzles, the result is an empty output that still carries PASS.
            If Count > 0 Then
                Out.AddHdr(TOCLevel, $"{RiserName}Nozzle Load Analysis", $"{RiserName}Nozzle Load Analysis", "", Result, System.Windows.HorizontalAlignment.Left, Nothing, 12, HTMLFontStyle.BoldUnderline)
                Out.AddBlank()
                Out.Add(OutputText)
            End If

            Return New OutputResult(Out.With(), Result)
        Catch
            Return Nothing
        End Try
    End Function

    Public Function LoadVector(FEA As ClsRisFEA, LoadType As String, Incl_Weight As Boolean) As DenseVector

        ' Six degrees of freedom per joint, so 10 joints give a 60-length vector. Without joints,
        ' the length stays 3.
        Dim NumDOF = 3
        If FEA IsNot Nothing Then
            If FEA.Joints.HasItems Then NumDOF = FEA.Joints.Count * 6
        End If
        Dim NozLoadVector As New DenseVector(NumDOF)
        Dim i As Integer
        ' Without an FEA model, a zero vector is returned and no nozzle is read.
        If FEA Is Nothing Then Return NozLoadVector

        For Each Noz In Me
            Dim Worst = Noz.NozLoads.Global_Worst_Load(Noz, i, LoadType)
            Dim ElemLoad = New DenseVector(NumDOF)

            ' Loads are applied at the joint found at the nozzle's elevation, with X and Z set to
            ' zero.
            Dim JointNum = FEA.Joints.FindJointNum(0, Noz.Elevation, 0, False)
            Dim JointIndex = FEA.Joints.FindJointNumIndex(JointNum)
            'Calculate from Joint JointIndex
            If Incl_Weight Then FEA.Apply_Joint_Force(JointIndex, ValretroFunctions.Direction_Vector(0.0, 1.0, 0), ElemLoad, Worst.Fy)
            ' Absolute values mean the force always acts along +X and the moment about -Z,
            ' whatever the sign of the worst load.
            FEA.Apply_Joint_Force(JointIndex, ValretroFunctions.Direction_Vector(1.0, 0, 0), ElemLoad, Math.Abs(Worst.Fx))
            FEA.Apply_Joint_Moment(JointIndex, ValretroFunctions.Direction_Vector(0, 0, -1.0), ElemLoad, Math.Abs(Worst.Mz) * 12)
            ' Nozzles that map to the same joint add their loads together at that joint.
            NozLoadVector = NozLoadVector.Add(ElemLoad)
        Next

        Return NozLoadVector
    End Function

    Protected Overrides Function OutputWeightTable(TOCLevel As Integer) As ClsOutput_Collection

        Dim Output As New Reports.Add.ClsTableData(Me, TOCLevel, $"{Riser.RiserType}{StackComponent} [{LoadType}]", Nothing, "", True, True, True)

        Output.Cols.Add(Props.ElevUI, "Total")
        Output.Cols.Add(Props.COGUI, COG)
        Output.Cols.Add({Props.WtRemovedShellUI, Props.WtNozzleNeckUI, Props.WtRepadUI, Props.WtFlangeUI}, Nothing, False)
        Output.Cols.Add(Props.Weight, Weight)

        Return Output.Output(Nothing, True)

    End Function

    Public Function IsError() As Boolean
        ' The collection is in error when any nozzle has a non-positive Dact or T.
        Return Any(Function(Noz) Noz.Dact.Inches <= 0 OrElse Noz.T.Inches <= 0)
    End Function

    Public Sub SolveNozzleGeometry()
        If IsZero(Count) Then Exit Sub
        For Each nzl In Me
            nzl.SolveNozzleGeometry()
        Next
    End Sub

    Public Function QuantityAtElevation(Elevation As Double) As Integer
        ' Elevations within 0.01 count as equal, so 120.004 and 120.0 are treated as the same
        ' level.
        Return Me.Where(Function(noz) noz.Elevation.IsEqual(Elevation, 0.01)).Count
    End Function

    Public Overrides Sub Validate()
        If DisableValidation Then Exit Sub
        ' The flag is raised during the loop so nested calls back into Validate return at once.
        DisableValidation = True
        For Each Item As ClsNozzle In Me
            Item.Validate()
        Next
        DisableValidation = False
    End Sub
End Class
