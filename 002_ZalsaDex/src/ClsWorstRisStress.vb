''' <summary>
''' Records the worst riser stress ratio found so far, with its elevations, load number and case
''' names. CheckWorst takes a candidate and copies its values in when the candidate's ratio is
''' higher, and Result grades the ratio that is kept.
''' </summary>
<Serializable>
Public Class ClsWorstRisStress
    Property ElTop As Units.Elevation
    Property ElBot As Units.Elevation
    Property LoadNum As Units.Integer
    Property LoadCase As String
    Property ControllingCase As String
    Property Ratio As Units.Unity
    ReadOnly Property Result As String
        Get

            ' A ratio of exactly 1 still reports PASS; only values above 1 fail.
            Return If(Ratio > 1, "FAIL", "PASS")
        End Get
    End Property

    Sub New()
        ElTop = New Units.Elevation(Me, "Top El", "Top Elevation", Nothing, PublicConst.Sign.Signed, "ElTop") With {.SetDefaultFeetMeters = True}
        ElBot = New Units.Elevation(Me, "Bot El", "Bottom Elevation", Nothing, PublicConst.Sign.Signed, "ElBot") With {.SetDefaultFeetMeters = True}
        LoadNum = New Units.Integer(Me, "Load #", "Load Number", Nothing, PublicConst.Sign.Signed, "LoadNum")
        Ratio = New Units.Unity(Me, "Ratio", "", Nothing, PublicConst.Sign.Signed, "Ratio")
        ElTop.Feet.Value = 0
        ElBot.Feet.Value = 0
        LoadNum.All.Value = 0
        LoadCase = ""
        ControllingCase = ""
        Ratio.Places3.Value = 0
    End Sub

    Function CheckWorst(CheckCase As ClsWorstRisStress) As Boolean
        ' Both ratios are rounded to 0.0001, and only a strictly greater candidate wins, so a tie
        ' keeps the current record. Starting from the constructor's 0, any positive ratio replaces
        ' it.
        If Round_Precision(CDbl(CheckCase.Ratio.Places3), 0.0001) > Round_Precision(Ratio.Places3.Value, 0.0001) Then
            With CheckCase
                ElTop = .ElTop
                ElBot = .ElBot
                LoadNum = .LoadNum

                LoadCase = .LoadCase

                ControllingCase = .ControllingCase
                Ratio = .Ratio
            End With
            Return True
        End If
        Return False
    End Function
End Class
