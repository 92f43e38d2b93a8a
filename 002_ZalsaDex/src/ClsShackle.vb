' Selects shackles from a table loaded once from embedded resources, where capacities are stored
' in pounds and shown in tons of 2000 lbs. The shared constructor builds the "model tons" labels,
' ending with "N/A". GetShackleData snaps a requested tonnage to a tabulated capacity for one
' model and copies that row's dimensions into the instance. CalculateShackleSize returns the label
' of the first row whose capacity meets a breaking strength divided by the guy safety factor.
Imports System.Data
Imports System.Windows
Imports Devdept.Eyeshot.Entities
Imports Devdept.Eyeshot.Translators


<Serializable> Public Class ClsShackle
#Region "Constructors"
    Public Sub New()
    End Sub
#End Region

#Region "Properties"
    Private Shared Property Table As DataTable
    Shared Property DropDownList As List(Of Object)
    Public Property Capacity As Integer
    Public Property Model As String
    Public Property Weight As Double
    Public Property Size As Double
    Public Property Description As String
    Public Property Jaw_Width As Double
    Public Property Inside_Dia As Double
    Public Property Inside_Depth As Double
    Public Property Shackle_dia As Double
    Public Property Boss_size As Double
    Public Property Fillet_rad As Double
    Public Property Pin_shoulder_dia As Double
    Public Property Pin_shoulder As Double
    Public Property Pin_length As Double
    Public Property Pin_holesize As Double
    Public Property Pin_size As Double
    Public Property Pinhead_fillet As Double
    Public Property Clevis_pin_length As Double
    ''' <summary>
    ''' Collects the capacities, in pounds, of rows whose trimmed model text equals the given model
    ''' exactly. An unknown model gives an empty list.
    ''' </summary>
    Private ReadOnly Property CapacityLbs_List(_ModelNo As String) As List(Of Double)
        Get
            Dim list As New List(Of Double)
            For Each row As DataRow In Table.Rows
                If row("Model").ToString.Trim = _ModelNo Then
                    list.Add(Convert.ToDouble(row("Capacity").ToString))
                End If
            Next
            Return list
        End Get
    End Property

#End Region

#Region "Methods"
    Shared Sub New()
        Table = XMLResources.GetTable(My.Resources.Shackle, "Shackle")
        DropDownList = New List(Of Object)
        Try
            For Each row As DataRow In Table.Rows
                ' Label example: a capacity of 4000 lbs gives the model followed by 2.
                DropDownList.Add(row("Model").ToString & " " & (Convert.ToDouble(row("Capacity").ToString) / 2000).ToString)
            Next
            DropDownList.Add("N/A")
        Catch ex As Exception
            WPFError.ShowMessage(ex)
        End Try

    End Sub

    Sub GetShackleData(Capacity_tons As Double, Optional ModelNo As String = "G-2130/S-2130")
        Try
            Dim filter As String
            ' Tons are converted to pounds before matching, so 2.5 tons becomes 5000 lbs. The
            ' closest capacity is then taken only from the chosen model's capacities.
            Dim list_FindCapacity As Double = ValretroFunctions.List_Find_Closest(CapacityLbs_List(ModelNo), Capacity_tons * 2000)
            Dim _closest As String = list_FindCapacity.ToString
            ' Capacity is compared as a decimal, and single quotes in the model are doubled so the
            ' model stays a literal inside the filter expression.
            filter = "Convert(Capacity, 'System.Decimal') =" & _closest & " And Model='" & Replace(ModelNo, "'", "''") & "'"
            Dim rows() As DataRow = Table.Select(filter)

            ' With no matching row, the properties keep their previous values.
            If rows.Length > 0 Then

                Capacity = CInt(Convert.ToDouble(rows(0)("Capacity")))
                Model = rows(0)("Model").ToString.Trim
                Weight = Convert.ToDouble(rows(0)("Weight"))
                Size = Convert.ToDouble(rows(0)("Size"))
                Description = rows(0)("Description").ToString.Trim
                Jaw_Width = Convert.ToDouble(rows(0)("Jaw_Width"))
                Inside_Dia = Convert.ToDouble(rows(0)("Inside_Dia"))
                Inside_Depth = Convert.ToDouble(rows(0)("Inside_Depth"))
                Shackle_dia = Convert.ToDouble(rows(0)("Shackle_dia"))
                Boss_size = Convert.ToDouble(rows(0)("Boss_size"))
                Fillet_rad = Convert.ToDouble(rows(0)("Fillet_rad"))
                Pin_shoulder_dia = Convert.ToDouble(rows(0)("Pin_shoulder_dia"))
                Pin_shoulder = Convert.ToDouble(rows(0)("Pin_shoulder"))
                Pin_length = Convert.ToDouble(rows(0)("Pin_length"))
                Pin_holesize = Convert.ToDouble(rows(0)("Pin_holesize"))
                Pin_size = Convert.ToDouble(rows(0)("Pin_size"))
                Pinhead_fillet = Convert.ToDouble(rows(0)("Pinhead_fillet"))
                Clevis_pin_length = Convert.ToDouble(rows(0)("Clevis_pin_length"))

            End If

        Catch ex As Exception
            WPFError.ShowMessage(ex)
        End Try
    End Sub

    Public Shared Function CalculateShackleSize(BS As Double, GuySettings As ClsSettings_Guy) As String
        ' Find shackles data
        Dim ShackleSize As String = " "
        Dim Capacity_Shackle_lbs As Double = 0

        If BS <= 0 Then BS = 784 ' lbs 3/8" EIPS
        ' The required capacity is the breaking strength divided by the ASD safety factor, for
        ' example 784 / 2 = 392 lbs.
        Dim _BS As Double = (BS / GuySettings.Guy_SF_ASD)

        ' Rows are checked in table order and the first adequate one is taken. The pick is the
        ' smallest adequate shackle only when the table is sorted by ascending capacity. If no row
        ' qualifies, the single-space default is returned.
        For Each row As DataRow In Table.Rows
            ' A capacity that fails to parse leaves 0, so that row is skipped for any positive
            ' requirement.
            Double.TryParse(row("Capacity").ToString, Capacity_Shackle_lbs)
            If Capacity_Shackle_lbs >= _BS Then
                ShackleSize = row("Model").ToString & " " & (Convert.ToDouble(row("Capacity").ToString) / 2000).ToString
                Exit For
            End If
        Next

        Return ShackleSize
    End Function
#End Region

End Class
