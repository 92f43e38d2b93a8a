' Holds ClsMWFRSCh27Pt2 items built from a description, wind direction and mean height, and merges
' each item's output into one collection.
Option Explicit On
Option Strict On
Imports ZalsaDex

<Serializable>
Public Class ClsMWFRSCh27Pt2Col
    Inherits List(Of ClsMWFRSCh27Pt2)

    Overloads Sub Add(ByVal _Description As String, ByVal _WindDir As String, ByVal _h_mean As Double)
        MyBase.Add(New ClsMWFRSCh27Pt2(_Description, _WindDir, _h_mean))
    End Sub

    Function Generate_Output(ByVal Bldg_Panels As ClsPanel_Collection, ByRef Model3D As ClsModel3D) As ClsOutput_Collection
        Dim result As New ClsOutput_Collection

        For Each _ClsMWFRSCh27Pt2 As ClsMWFRSCh27Pt2 In Me
            ' Each item is passed Bldg_Panels.Clone, not Bldg_Panels itself, while all items share
            ' the one Model3D.
            result.Add(_ClsMWFRSCh27Pt2.Generate_Output(Bldg_Panels.Clone, Model3D))
        Next

        ' Runs once, after every item's output is gathered, and only when ShowReacs is "Detailed"
        ' or "Summary".
        If MainMenuGlobal.ASCE.Settings.ShowReacs.In({"Detailed", "Summary"}) Then Model3D.ReactionSummary(result)

        Return result
    End Function
End Class
