''' <summary>
''' Looks up take-up and thimble hardware in tables loaded from embedded XML resources, with one
''' shared DataTable per class. Each lookup first snaps the requested diameter to a diameter listed
''' in the table. It then builds a DataTable.Select filter and copies the first matching row into
''' the instance's properties. Call GetTakeUpData or GetThimbleData before reading those properties.
''' When nothing matches, or an exception is caught and shown through WPFError.ShowMessage, the
''' properties keep whatever values they held before.
''' </summary>
<Serializable()> Public Class ClsTakeUp

#Region "Data"
    ''' <summary>
    ''' Shared field initializers run before the body of Shared Sub New, so the table is already
    ''' loaded when the constructor reads it.
    ''' </summary>
    Private Shared Property Table As System.Data.DataTable = XMLResources.GetTable(My.Resources.TakeUp, "TakeUp")


    Shared _DropDownList As New List(Of Object)


#End Region
    ''' <summary>
    ''' Runs once per type and fills DropDownList with each distinct Take_Up value; ToTable(True,
    ''' ...) keeps only distinct rows of that single column.
    ''' </summary>
    Shared Sub New()
        Dim Tbl As System.Data.DataTable
        Try
            Tbl = Table.DefaultView.ToTable(True, "Take_Up")
            For Each Row As System.Data.DataRow In Tbl.Rows
                DropDownList.Add(Row.Item("Take_Up").ToString)
            Next

        Catch exp As Exception
            WPFError.ShowMessage(exp)
        End Try
    End Sub

    ''' <summary>
    ''' Returns the smallest listed diameter that is at or above Dia, marking smaller rows with a
    ''' 9e99 sentinel. For example, rows 0.25, 0.375 and 0.5 with Dia 0.3 give gaps 9e99, 0.075 and
    ''' 0.2, so 0.375 is returned.
    ''' </summary>
    Private Function FindClosestDia(Dia As Double, GuyType As String) As Double
        Dim lstDiff As New List(Of Double)
        Dim lstDataDia As New List(Of Double)
        For Each row As System.Data.DataRow In Table.Rows
            Dim RowDia As Double
            ' Any type other than "strand", compared case-insensitively, reads the rope column,
            ' just as the Else branch of GetTakeUpData does.
            If GuyType.ToLower <> "strand" Then
                RowDia = Val(row.Item("Dia_Rope"))
            Else
                RowDia = Val(row.Item("Dia_Strand"))
            End If
            lstDataDia.Add(RowDia)

            If RowDia >= Dia Then
                lstDiff.Add(System.Math.Abs(RowDia - Dia))
            Else
                lstDiff.Add(9.0E+99)
            End If

        Next
        ' IndexOf returns the first row with the minimum gap. If no row is large enough, Dia is
        ' returned, so no row matches. An empty table makes Min throw, which the caller's Catch
        ' reports.
        If lstDiff.Min = 9.0E+99 Then Return Dia
        Return lstDataDia(lstDiff.IndexOf(lstDiff.Min))
    End Function

    Public Sub GetTakeUpData(_Dia As Double, _TakeupLength As Integer, GuyWireType As String)
        Try
            ' A missing wire type is treated as rope, both here and in FindClosestDia.
            If GuyWireType Is Nothing Then GuyWireType = "Rope"
            Dim SearchExpression As String
            Dim Dia As Double = Me.FindClosestDia(_Dia, GuyWireType)
            ' Only these five lengths are accepted; any other value, such as 60, falls back to 48.
            Select Case _TakeupLength
                Case 24, 36, 48, 72, 96
                    Take_Up = _TakeupLength
                Case Else
                    Take_Up = 48
            End Select


            Dim SortExpression As String
            Dim Dia_Str As String = Dia.ToString
            ' Dia.ToString follows the current culture, but DataTable expressions need a dot as
            ' the decimal separator, so "0,375" becomes "0.375".
            Dia_Str = Dia_Str.Replace(",", ".")
            If GuyWireType.ToLower.Equals("Rope".ToLower) Then
                SearchExpression = "Convert(Dia_Rope, 'System.Decimal') >=" & Dia_Str
                SortExpression = "Dia_Rope ASC"
            ElseIf GuyWireType.ToLower.Equals("Strand".ToLower) Then
                SearchExpression = "Convert(Dia_Strand, 'System.Decimal') >=" & Dia_Str
                SortExpression = "Dia_Strand ASC"
            Else
                SearchExpression = "Convert(Dia_Rope, 'System.Decimal') >=" & Dia_Str
                SortExpression = "Dia_Rope ASC"
            End If
            ' Take_Up is compared as a quoted string literal. Together with the diameter bound and
            ' the ascending sort, f(0) is the smallest qualifying diameter for that length.
            SearchExpression &= " And Take_Up='" & Take_Up.ToString & "'"
            Dim f As System.Data.DataRow()
            f = Table.Select(SearchExpression, SortExpression)
            ' If no row matches, for example when that length has no row at the snapped diameter,
            ' every property keeps its previous value.
            If f.Length > 0 Then
                Dia_Strand = Convert.ToDouble(f(0)("Dia_Strand"))
                Dia_Rope = Convert.ToDouble(f(0)("Dia_Rope"))
                Take_Up = Convert.ToInt32(f(0)("Take_Up"))
                PartNo = Convert.ToInt32(f(0)("PartNo"))
                A_Overall_Length = Convert.ToDouble(f(0)("A_Overall_Length"))
                B_Guy_Hole_Dia = Convert.ToDouble(f(0)("B_Guy_Hole_Dia"))
                C_Rod_Spacing = Convert.ToDouble(f(0)("C_Rod_Spacing"))
                D_Rod_Dia = Convert.ToDouble(f(0)("D_Rod_Dia"))
                D_Pin_Dia = Convert.ToDouble(f(0)("D_Pin_Dia"))
                E_Rod_Travel_Length = Convert.ToDouble(f(0)("E_Rod_Travel_Length"))
                H_Jaw_Spacing = Convert.ToDouble(f(0)("H_Jaw_Spacing"))
                J_Carriage_Length = Convert.ToDouble(f(0)("J_Carriage_Length"))
                K_Carriage_Depth = Convert.ToDouble(f(0)("K_Karriage_Depth"))
                P_Eye_Depth = Convert.ToDouble(f(0)("P_Eye_Depth"))
                R_Jaw_Depth = Convert.ToDouble(f(0)("R_Jaw_Depth"))
                TT_Eye_Edge_Dist = Convert.ToDouble(f(0)("T_Eye_Edge_Dist"))
                V_Jaw_Thk = Convert.ToDouble(f(0)("V_Jaw_Thk"))
                Y_Carriage_Width = Convert.ToDouble(f(0)("Y_Carriage_Width"))
                Half_Len = Convert.ToDouble(f(0)("Half_Len"))
                Capacity = Convert.ToInt32(f(0)("Capacity"))
                Weight = Convert.ToDouble(f(0)("Weight"))
            End If
        Catch exp As Exception
            WPFError.ShowMessage(exp)
        End Try
    End Sub
#Region "Properties"
    ''' <summary>
    ''' This list is filled once by the shared constructor and is the same instance for every object
    ''' of the class.
    ''' </summary>
    Public Shared ReadOnly Property DropDownList As List(Of Object)
        Get
            Return _DropDownList
        End Get
    End Property
    Public Property Dia_Strand As Double
    Public Property Dia_Rope As Double
    Public Property Take_Up As Integer
    Public Property PartNo As Integer
    Public Property A_Overall_Length As Double
    Public Property B_Guy_Hole_Dia As Double
    Public Property C_Rod_Spacing As Double
    Public Property D_Rod_Dia As Double
    Public Property D_Pin_Dia As Double
    Public Property E_Rod_Travel_Length As Double
    Public Property H_Jaw_Spacing As Double
    Public Property J_Carriage_Length As Double
    Public Property K_Carriage_Depth As Double
    Public Property P_Eye_Depth As Double
    Public Property R_Jaw_Depth As Double
    Public Property TT_Eye_Edge_Dist As Double
    Public Property V_Jaw_Thk As Double
    Public Property Y_Carriage_Width As Double
    Public Property Half_Len As Double
    Public Property Capacity As Integer
    Public Property Weight As Double
#End Region
End Class


<Serializable()> Public Class ClsThimble

#Region "Data"
    Private Shared Property Table As System.Data.DataTable = XMLResources.GetTable(My.Resources.Thimble, "Thimble")

    Shared Sub New()
        Try
            For Each row As System.Data.DataRow In Table.Rows

            Next

        Catch exp As System.Exception
            WPFError.ShowMessage(exp)
        End Try
    End Sub
    ''' <summary>
    ''' Unlike the take-up version, this picks the nearest diameter in either direction, and the
    ''' first row wins a tie. For example, Dia 0.4 with rows 0.375 and 0.5 gives 0.375. An empty
    ''' table makes Min throw, and GetThimbleData's Catch reports it.
    ''' </summary>
    Private Function FindClosestDia(Dia As Double) As Double
        Dim lstDiff As New List(Of Double)
        Dim lstDataDia As New List(Of Double)
        For Each row As System.Data.DataRow In Table.Rows
            Dim RowDia As Double = Val(row.Item("Dia"))
            lstDataDia.Add(RowDia)
            lstDiff.Add(System.Math.Abs(RowDia - Dia))
        Next
        Return lstDataDia(lstDiff.IndexOf(lstDiff.Min))
    End Function

    ''' <summary>
    ''' The model defaults to "G-414". The Dia property is not set by this method.
    ''' </summary>
    Public Sub GetThimbleData(_Dia As Double, Optional _ModelNo As String = "G-414")
        Try
            Dim Dia As Double = Me.FindClosestDia(_Dia)
            ' The snapped diameter comes from the table itself, so the exact equality succeeds
            ' whenever the chosen model has a row at that diameter. The decimal separator is
            ' normalised the same way as in the take-up lookup.
            Dim SearchExpression As String = "Convert(Dia, 'System.Decimal') =" & Dia.ToString.Replace(",", ".") & " And Model='" & _ModelNo & "'"
            Dim f As System.Data.DataRow()
            f = Table.Select(SearchExpression)
            If f.Length > 0 Then
                Model = f(0)("Model").ToString.Trim
                PartNo = Convert.ToInt32(f(0)("PartNo"))
                Weight = Convert.ToDouble(f(0)("Weight"))
                A_Length = Convert.ToDouble(f(0)("A_Length"))
                B_Inside_Length = Convert.ToDouble(f(0)("B_Inside_Length"))
                D_Inside_Dia = Convert.ToDouble(f(0)("D_Inside_Dia"))
            End If
        Catch exp As Exception
            WPFError.ShowMessage(exp)
        End Try
    End Sub
#End Region
#Region "Properties"

    Public Property Dia As Double
    Public Property PartNo As Integer
    Public Property Weight As Double
    Public Property Model As String
    Public Property A_Length As Double
    Public Property B_Inside_Length As Double
    Public Property D_Inside_Dia As Double
#End Region
End Class
