' Gathers numeric codes about a finished lift or lug and sends them to
' SecurityLibrary.PostClosingDataToSolo. Both methods build Count1 from a product ID joined with
' OS, 64-bit and memory codes, fill Count2 to Count5, and post all five.
Imports ZalsaDex, ZalsaDex.Computer_Sys_Info

Public Class ClsCountPostData
    Private Count1 As Integer? = Nothing
    Private Count2 As Integer? = Nothing
    Private Count3 As Integer? = Nothing
    Private Count4 As Integer? = Nothing
    Private Count5 As Integer? = Nothing

    Public Sub LiftCountPostData(Lift As ClsLiftSys)
        Dim SoloPostID = Lift.SelectedLift.SoloPostID
        Dim Sli = New Computer_Sys_Info
        Dim SoloPostCode_OS, SoloPostCode_bit, SoloPostCode_Mem As String
        SoloPostCode_OS = Sli.Post_Code_OS.ToString
        SoloPostCode_bit = Sli.Post_Code_64bit
        SoloPostCode_Mem = Sli.Post_Code_Memory
        'Combine Product ID and Code in String then convert back to int
        Count1 = SoloPostID & SoloPostCode_OS & SoloPostCode_bit & SoloPostCode_Mem

        With Lift.SelectedLift
            ' Each lug slot that is empty sends 0 instead of Nothing.
            Count2 = If(.Lug1Selected?.SelectedLug.SoloPostID, 0)
            Count3 = If(.Lug2Selected?.SelectedLug.SoloPostID, 0)
            Count4 = If(.Lug3Selected?.SelectedLug.SoloPostID, 0)
            Count5 = If(.Lug4Selected?.SelectedLug.SoloPostID, 0)
        End With


        SecurityLibrary.PostClosingDataToSolo(Count1, Count2, Count3, Count4, Count5)
    End Sub

    Public Sub LugCountPostData(_Lug_Config As Integer)
        ' Lug-only runs use "0" as the product ID prefix.
        Dim ProductID = "0"
        Dim Sli = New Computer_Sys_Info
        Dim SoloPostCode_OS, SoloPostCode_bit, SoloPostCode_Mem As String
        SoloPostCode_OS = Sli.Post_Code_OS.ToString
        SoloPostCode_bit = Sli.Post_Code_64bit
        SoloPostCode_Mem = Sli.Post_Code_Memory
        'Combine Product ID and Code in String then convert back to int
        Count1 = ProductID & SoloPostCode_OS & SoloPostCode_bit & SoloPostCode_Mem

        Count2 = _Lug_Config
        ' Count2 carries the lug configuration, and the other three counts are posted as Nothing.
        Count3 = Nothing
        Count4 = Nothing
        Count5 = Nothing
        SecurityLibrary.PostClosingDataToSolo(Count1, Count2, Count3, Count4, Count5)
    End Sub

End Class
