''' <summary>
''' Looks up spelter socket dimensions and part numbers for a given rope or strand diameter from a
''' table shared by every instance. The shared constructor loads that table once from an embedded
''' XML resource. GetSpelterData first snaps the requested diameter to a table diameter with
''' FindClosestDia, then selects the first row at or above it and copies that row into the
''' properties. If no row matches, or the input is rejected, the properties keep their earlier
''' values.
''' </summary>
<Serializable> _
Public Class ClsSpelter
    Private Shared Property Table As DataTable
    Property Dia_Rope() As Double
    Property Dia_Strand() As Double
    Property PartNo_G416() As Integer
    Property PartNo_S416() As Integer
    Property Weight() As Double
    Property A_Overall_Length() As Double
    Property C_Jaw_Width() As Double
    Property D_Pin_Dia() As Double
    Property F_End_ID() As Double
    Property G_End_OD() As Double
    Property H_Cone_OD() As Double
    Property J_Cone_Length() As Double
    Property L_Jaw_Depth() As Double
    Property MM_Eye_OD() As Double
    Property N_Jaw_Thk() As Double
    Property Closed_PartNo() As Integer
    Property Closed_Weight() As Double
    Property Closed_D_Hole_ID() As Double
    Property Closed_K_Thk() As Double
    Property Closed_L_Hole_Depth() As Double
    Shared Sub New()
        ' Loaded once per type before first use, so every instance reads the same rows.
        Table = XMLResources.GetTable(My.Resources.Spelter, "Spelter")
        Try
            For Each r As DataRow In Table.Rows
            Next

        Catch ex As Exception
            WPFError.ShowMessage(ex)
        End Try
    End Sub


    ''' <summary>
    ''' For "strand" or "user_strand" it compares against Dia_Strand, otherwise against Dia_Rope,
    ''' and returns the table value with the smallest absolute difference. Example: input 0.47 with
    ''' rope rows 0.375, 0.5 and 0.625 gives diffs sentinel, 0.03 and 0.155, so it returns 0.5.
    ''' </summary>
    Private Function FindClosestDia(Dia As Double, GuyType As String) As Double
        Dim DiffsList As Generic.List(Of Double) = New Generic.List(Of Double)
        Dim DiaList As Generic.List(Of Double) = New Generic.List(Of Double)
        Dim Index As Integer
        Dim DiaTemp As Double
        For Each r As DataRow In Table.Rows
            'Getting the closest dia
            If Not (GuyType.ToLower = "strand" Or GuyType.ToLower = "user_strand") Then
                DiaTemp = Val(r("Dia_Rope"))
            Else
                DiaTemp = Val(r("Dia_Strand"))
            End If
            DiaList.Add(DiaTemp)
            Dim ThisDiff As Double = DiaTemp - Dia
            ' Table diameters more than 1/16 below the input are ruled out with a huge sentinel,
            ' so only slightly smaller sizes can win.
            If ThisDiff < -0.0625 Then
                DiffsList.Add(9.0E+99)
            Else
                DiffsList.Add(ThisDiff)
            End If
        Next
        Dim ClosestNumber As Double = MathNet.Numerics.Statistics.Statistics.MinimumAbsolute(DiffsList)
        ' Every row was too small, so the input comes back unchanged, and the later filter may
        ' then match nothing.
        If ClosestNumber = 9.0E+99 Then Return Dia
        Index = 0
        ' When +x and -x tie, the later match sets Index, but IndexOf still returns the first
        ' position holding that value.
        For Each Diff1 In DiffsList.Where(Function(D) D = ClosestNumber Or Math.Abs(D) = ClosestNumber)
            Index = DiffsList.IndexOf(Diff1)
        Next
        Return DiaList(Index)
    End Function
    Sub GetSpelterData(_Dia As Double, GuyType As String)
        Try
            ' Diameters within 0.01 of zero or a missing guy type leave the properties untouched.
            If IsMatch(_Dia, 0, 0.01) Or GuyType Is Nothing Or GuyType = "" Then
                Exit Sub
            End If
            'Getting the closest dia
            Dim Dia As Double = FindClosestDia(_Dia, GuyType)

            Dim Filter As String
            Dim Sort As String
            Dim DiaStr As String = Dia.ToString
            ' DataTable filter expressions need a period decimal separator, whatever the current
            ' culture.
            DiaStr = DiaStr.Replace(",", ".")
            If GuyType.ToLower.Equals("Rope".ToLower) Then
                Filter = "Convert(Dia_Rope, 'System.Decimal') >=" & DiaStr
                Sort = "Dia_Rope ASC"
            ElseIf GuyType.ToLower.Equals("Strand".ToLower) Or GuyType.ToLower.Equals("USER_STRAND".ToLower) Then
                Filter = "Convert(Dia_Strand, 'System.Decimal') >=" & DiaStr
                Sort = "Dia_Strand ASC"
            Else
                Filter = "Convert(Dia_Rope, 'System.Decimal') >=" & DiaStr
                Sort = "Dia_Rope ASC"
            End If

            ' The ascending sort makes the first row the smallest diameter at or above the snapped
            ' value.
            Dim r As DataRow() = Table.Select(Filter, Sort)
            If r.Length > 0 Then
                Me.Dia_Rope = Val(r(0)("Dia_Rope"))
                ' Rows marked "none" leave Dia_Strand at its previous value.
                If Not r(0)("Dia_Strand").ToString.Trim.ToLower.Equals("none") Then
                    Me.Dia_Strand = Val(r(0)("Dia_Strand"))
                End If
                Me.PartNo_G416 = Convert.ToInt32(r(0)("PartNo_G416"))
                Me.PartNo_S416 = Convert.ToInt32(r(0)("PartNo_S416"))
                Me.Weight = Val(r(0)("Weight"))
                Me.A_Overall_Length = Val(r(0)("A_Overall_Length"))
                Me.C_Jaw_Width = Val(r(0)("C_Jaw_Width"))
                Me.D_Pin_Dia = Val(r(0)("D_Pin_Dia"))
                Me.F_End_ID = Val(r(0)("F_End_ID"))
                Me.G_End_OD = Val(r(0)("G_End_OD"))
                Me.H_Cone_OD = Val(r(0)("H_Cone_OD"))
                Me.J_Cone_Length = Val(r(0)("J_Cone_Length"))
                Me.L_Jaw_Depth = Val(r(0)("L_Jaw_Depth"))
                ' The source column is named M_Eye_OD, not MM_Eye_OD.
                Me.MM_Eye_OD = Val(r(0)("M_Eye_OD"))
                Me.N_Jaw_Thk = Val(r(0)("N_Jaw_Thk"))

                Me.Closed_PartNo = Convert.ToInt32(r(0)("Closed_PartNo"))
                Me.Closed_Weight = Val(r(0)("Closed_Weight"))
                Me.Closed_D_Hole_ID = Val(r(0)("Closed_D_Hole_ID"))
                Me.Closed_K_Thk = Val(r(0)("Closed_K_Thk"))
                Me.Closed_L_Hole_Depth = Val(r(0)("Closed_L_Hole_Depth"))
            End If
        Catch ex As Exception
            WPFError.ShowMessage(ex)
        End Try
    End Sub


End Class
