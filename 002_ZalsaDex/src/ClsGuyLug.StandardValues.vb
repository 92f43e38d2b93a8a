' Looks up a standard guy lug row by guy wire diameter and copies its dimensions onto the lug.
' GuyLugType chooses the Double or Single table. IsWireRope chooses which pair of min/max columns
' the diameter is tested against. GetStandardValues must run first because it sets dtGuyLug, which
' SetStandardValues then reads. Validation stays disabled while the values are filled in.
Option Explicit On
Option Strict On

Partial Public Class ClsGuyLug
    Inherits StackAttachDiscrete
    Implements IUserInput

    ''' <summary>
    ''' Assigned only in GetStandardValues; SetStandardValues assumes it is already set.
    ''' </summary>
    Private dtGuyLug As DataTable

    Private Sub GetStandardValues()
        DisableValidation = True
        ' Stays 0 when no range contains the diameter, so the first row becomes the fallback.
        Dim rowNumber = 0

        ' Only an exact "Double" match selects the double table.
        Select Case GuyLugType
            Case "Double"
                dtGuyLug = dtGuyLug_Double
            Case Else
                dtGuyLug = dtGuyLug_Single
        End Select

        ' Bounds are inclusive and the first matching row wins, so a diameter on a shared boundary
        ' takes the earlier row.
        For i = 0 To dtGuyLug.Rows.Count - 1
            If IsWireRope Then
                Dim mn = Val(dtGuyLug.Rows(i)(0))
                Dim mx = Val(dtGuyLug.Rows(i)(1))
                If GuyWireDia.Inches >= mn AndAlso GuyWireDia.Inches <= mx Then
                    rowNumber = i
                    Exit For
                End If
            ElseIf Not IsWireRope Then
                Dim mn = Val(dtGuyLug.Rows(i)(2))
                Dim mx = Val(dtGuyLug.Rows(i)(3))
                If GuyWireDia.Inches >= mn AndAlso GuyWireDia.Inches <= mx Then
                    rowNumber = i
                    Exit For
                End If
            End If

        Next
        SetStandardValues(rowNumber)

        Fuw.KSI.Value = 70

        DisableValidation = False
    End Sub

    Private Sub SetStandardValues(ByVal rowNumber As Integer)
        ' The two tables order their columns differently, so each type maps its own indices. Any
        ' other type leaves every value unchanged.
        If GuyLugType.ToLower.Equals("Single".ToLower) Then
            RadialDistToHole_A = Val(dtGuyLug.Rows(rowNumber)(4))
            Radius_R.Inches.Value = Val(dtGuyLug.Rows(rowNumber)(5))
            DistTopToHole_D.Inches.Value = Val(dtGuyLug.Rows(rowNumber)(6))
            LugThk_Bt = Val(dtGuyLug.Rows(rowNumber)(7))
            HoleDia_Hd = Val(dtGuyLug.Rows(rowNumber)(8))
            StiffThk_Rt = Val(dtGuyLug.Rows(rowNumber)(9))
            BandThk_Rt1 = Val(dtGuyLug.Rows(rowNumber)(10))
            BandExt_Rs = Val(dtGuyLug.Rows(rowNumber)(11))
            CheekThk_Tp = Val(dtGuyLug.Rows(rowNumber)(12))
            Weld_Tw = Val(dtGuyLug.Rows(rowNumber)(14))
            CheekOD_Pd = Val(dtGuyLug.Rows(rowNumber)(13))
        ElseIf GuyLugType.ToLower.Equals("Double".ToLower) Then
            LugHt_H.Inches.Value = Val(dtGuyLug.Rows(rowNumber)(4))
            DistStiffToHole_Hl.Inches.Value = Val(dtGuyLug.Rows(rowNumber)(5))
            Radius_R.Inches.Value = Val(dtGuyLug.Rows(rowNumber)(6))
            LugThk_Bt = Val(dtGuyLug.Rows(rowNumber)(7))
            HoleDia_Hd = Val(dtGuyLug.Rows(rowNumber)(8))
            CheekThk = Val(dtGuyLug.Rows(rowNumber)(13))
            StiffThk_Ts = Val(dtGuyLug.Rows(rowNumber)(11))
            StiffDepth_Hs = Val(dtGuyLug.Rows(rowNumber)(10))
            Weld_Tw = Val(dtGuyLug.Rows(rowNumber)(9))
            CheekOD_Pd = Val(dtGuyLug.Rows(rowNumber)(12))
        End If

    End Sub
End Class
