' Looks up rope clip data for a rope diameter in a table loaded once from embedded resources.
' GetRopeClipsData snaps the requested diameter to the nearest tabulated one through
' FindClosestDia, then filters the table on that value and copies the first matching row into the
' instance properties.
Imports System.Data
Imports System.Windows
Imports Devdept.Eyeshot.Entities
Imports Devdept.Eyeshot.Translators


<Serializable> Public Class ClsRopeClip
#Region "Constructors"
    Public Sub New()
    End Sub
#End Region

#Region "Properties"
    Private Shared Property Table As DataTable = XMLResources.GetTable(My.Resources.RopeClips, "RopeClips")
    Public Property Dia As Double
    Public Property Num_Clips As Double
    Public Property Rope_Turnback As Double
    Public Property Torque As Double
    Public Property PartNo As Integer
    Public Property Weight As Double
#End Region

#Region "Methods"
    ''' <summary>
    ''' Scans every row and keeps the diameter with the smallest absolute difference. For rows 0.375
    ''' and 0.5 and input 0.45, the differences are 0.075 and 0.05, so 0.5 is returned. An empty
    ''' table makes Min throw.
    ''' </summary>
    Public Function FindClosestDia(Dia As Double) As Double
        Dim absValues As New List(Of Double)
        Dim Diameters As New List(Of Double)

        For Each row As DataRow In Table.Rows ' Dia is in,Torque is ft-lb,Rope_Turnback is in
            Dim DiaRope As Double = Val(row("Dia"))
            Diameters.Add(DiaRope)
            absValues.Add(Math.Abs(DiaRope - Dia))
        Next

        ' IndexOf returns the first minimum, so on a tie the earlier row wins.
        Dim index As Integer = absValues.IndexOf(absValues.Min())
        Dim min_Dia As Double = Diameters(index)
        Return min_Dia
    End Function

    Sub GetRopeClipsData(_Dia As Double)
        Try
            Dim filter As String

            ' Find rope clip data
            Dim closest_Dia As Double = FindClosestDia(_Dia)
            Dim _closest As String = closest_Dia.ToString
            ' Forces a dot decimal separator so the filter expression still parses when the
            ' current culture formats numbers with a comma.
            _closest = _closest.Replace(",", ".")
            filter = "Convert(Dia, 'System.Decimal') =" & _closest
            Dim rows() As DataRow = Table.Select(filter)

            ' With no matching row, the properties keep their previous values.
            If rows.Length > 0 Then

                Num_Clips = Convert.ToDouble(rows(0)("Num_Clips"))
                Rope_Turnback = Convert.ToDouble(rows(0)("Rope_Turnback"))
                Torque = Convert.ToDouble(rows(0)("Torque"))
                PartNo = Convert.ToInt32(rows(0)("PartNo"))
                Weight = Convert.ToDouble(rows(0)("Weight"))
            End If

        Catch ex As Exception
            WPFError.ShowMessage(ex)
        End Try
    End Sub
#End Region

End Class
