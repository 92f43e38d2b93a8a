''' <summary>
''' Holds the shackle catalogue as a list, and its Add overload builds each ClsShackleEntry from the
''' raw dimensions through SetAll before appending it. Each call adds a new entry, with no check for
''' duplicates.
''' </summary>
<Serializable()>
Public Class ClsShackleEntryCollection
    Inherits List(Of ClsShackleEntry)
    Public Overloads Sub Add(Capacity As String, Model_Num As String, Nom_Size As String, Description As String,
                      Jaw_Width As Double, Inside_Dia As Double, Inside_Depth As Double, Shackle_Dia As Double, Boss_Size As Double, Fillet_Rad As Double,
                      Pin_Shoulder_Dia As Double, Pin_Shoulder As Double, Pin_Length As Double,
                      Pin_HoleSize As Double, Pin_Size As Double, Pinhead_Fillet As Double,
                      Clevis_Pin_Length As Double, Capacity_Tons As Double)
        Dim tmpEntry As New ClsShackleEntry
        tmpEntry.SetAll(Capacity, Model_Num, Nom_Size, Description, Jaw_Width, Inside_Dia, Inside_Depth, Shackle_Dia, Boss_Size, Fillet_Rad, Pin_Shoulder_Dia, Pin_Shoulder, Pin_Length,
                        Pin_HoleSize, Pin_Size, Pinhead_Fillet, Clevis_Pin_Length, Capacity_Tons)
        MyBase.Add(tmpEntry)
    End Sub
End Class
