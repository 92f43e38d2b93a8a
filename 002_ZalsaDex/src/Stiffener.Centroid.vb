' Computes the signed distance to a stiffener's centroid as a Units.Length whose description also
' records the formula used. The method first branches on whether the stiffener is vertical or sits
' on a spherical landing. It then branches on the Shape string and finally on the Config string,
' reading the section dimensions D, Bf, Xc, Yc and FlatDepth held on the instance. Only the
' vertical branch applies a curvature adjustment from ArcDrop, and only for the weak-direction
' I-beam and the fallback channel configuration. Every other formula is identical in both
' branches.
Partial Public Class Stiffener
    Inherits ShapeProperties
    Implements IUserInput

    ''' <summary>
    ''' Ver_Stiff_OD is read only when IsVerStiff is True, so landing callers can omit it. The two
    ''' branches are kept parallel, so adding a shape or configuration means adding a matching case
    ''' to each.
    ''' </summary>
    Public Function Dist_Stiff_Centroid(IsVerStiff As Boolean, Optional Ver_Stiff_OD As Double = 0) As Units.Length
        Try
            Dim Y As New Units.Length(Me, Html.Subscript("Y", "cen"), "Dist to Stiff Centroid", Nothing, PublicConst.Sign.Signed, "Dist_Stiff_Centroid") '! This is the distance to the stiffener centroid from the knuckle tangent line
            Dim D_a As New Units.Length(Me, Html.Subscript("D", "a"), "Adjustment for the Curvature", Nothing, PublicConst.Sign.Signed, "Dist_Stiff_Centroid") '! Used to adjust for the curvature of the plate and the stiffeners

            ' Each case sets the value of Y and appends its formula to Y.Description, so the
            ' reported text shows how the number was reached.
            If IsVerStiff Then

                Select Case Shape

                    Case "IBEAM"

                        ' In the strong direction the centroid sits at mid-depth; with D = 10 this
                        ' gives 5.
                        If Config = "IBeam Strong Direction" Then
                            Y.Inches.Value = D.Inches / 2
                            Y.Description &= String.Format(": {0}/2", D)
                        Else
                            ' D_a comes from ArcDrop of the stiffener OD and depth D, and is
                            ' subtracted from half the flange width. With Bf = 8 and D_a = 0.25
                            ' this gives 3.75. Putting D_a in EntriesPre attaches it to Y, so it
                            ' travels with the result.
                            D_a.Inches.Value = ArcDrop(Ver_Stiff_OD, D.Inches)
                            Y.Inches.Value = Bf.Inches / 2 - D_a.Inches
                            Y.Description &= String.Format(": {0}/2-{1}", Bf, D_a)
                            Y.EntriesPre = New Entries From {D_a}
                        End If


                    Case "CHANNEL"

                        If Config = "Channel in Strong Direction" Then
                            Y.Inches.Value = D.Inches / 2
                            Y.Description &= String.Format(": {0}/2", D)
                        ElseIf Config = "Channel in Weak Direction with web Welded" Then
                            Y.Inches.Value = Xc.Inches
                            Y.Description &= String.Format(": {0}", Xc)
                        Else
                            ' Half the flange width, minus the centroid offset, minus the
                            ' curvature drop. With Bf = 6, Xc = 0.5 and D_a = 0.2 this gives 3 -
                            ' 0.5 - 0.2 = 2.3.
                            D_a.Inches.Value = ArcDrop(Ver_Stiff_OD, D.Inches)
                            Y.Inches.Value = Bf.Inches / 2 - Xc.Inches - D_a.Inches
                            Y.Description &= String.Format(": {0}/2-{1}-{2}", Bf, Xc, D_a)
                            Y.EntriesPre = New Entries From {D_a}
                        End If


                    Case "TEE"

                        ' An inward web measures from the opposite face, giving D - Yc; with D = 6
                        ' and Yc = 1.5 this is 4.5. Any other tee configuration uses Yc alone.
                        If Config = "Tee with the Web Directed Inward" Then
                            Y.Inches.Value = D.Inches - Yc.Inches
                            Y.Description &= String.Format(": {0}-{1}", D, Yc)
                        Else
                            Y.Inches.Value = Yc.Inches
                            Y.Description &= String.Format(": {0}", Yc)
                        End If

                    Case "ANGLE"

                        ' Equal angles and unequal angles with the long leg share the Yc and D
                        ' formulas. Short-leg cases use Xc and Bf instead; with Bf = 4 and Xc =
                        ' 1.2 the inward case gives 2.8.
                        Select Case Config
                            Case "Equal Angle w/ Leg Outward", "Unequal Angle w/ Long Leg Outward"
                                Y.Inches.Value = Yc.Inches
                                Y.Description &= String.Format(": {0}", Yc)
                            Case "Equal Angle w/ Leg Inward", "Unequal Angle w/ Long Leg Inward"
                                Y.Inches.Value = D.Inches - Yc.Inches
                                Y.Description &= String.Format(": {0}-{1}", D, Yc)
                            Case "Unequal Angle w/ Short Leg Outward"
                                Y.Inches.Value = Xc.Inches
                                Y.Description &= String.Format(": {0}", Xc)
                            Case "Unequal Angle w/ Short Leg Inward"
                                Y.Inches.Value = Bf.Inches - Xc.Inches
                                Y.Description &= String.Format(": {0}-{1}", Bf, Xc)
                        End Select

                    Case "FLAT"

                        ' A flat bar is symmetric, so its centroid is at half its depth.
                        Y.Inches.Value = FlatDepth.Inches / 2
                        Y.Description &= String.Format(": {0}/2", FlatDepth)

                    Case "NONE"

                        ' With no stiffener there is no section, so the distance is zero.
                        Y.Inches.Value = 0
                        Y.Description &= ": 0"

                End Select

            Else 'IsSpherical Landing

                ' Same shape and configuration rules as the vertical branch, but with no curvature
                ' adjustment, so Ver_Stiff_OD is ignored here.
                Select Case Shape

                    Case "IBEAM"

                        If Config = "IBeam Strong Direction" Then
                            Y.Inches.Value = D.Inches / 2
                            Y.Description &= String.Format(": {0}/2", D)
                        Else
                            ' With no D_a here, Bf = 8 gives 4, compared with 3.75 in the vertical
                            ' branch.
                            Y.Inches.Value = Bf.Inches / 2
                            Y.Description &= String.Format(": {0}/2", Bf)
                        End If


                    Case "CHANNEL"

                        If Config = "Channel in Strong Direction" Then
                            Y.Inches.Value = D.Inches / 2
                            Y.Description &= String.Format(": {0}/2", D)
                        ElseIf Config = "Channel in Weak Direction with web Welded" Then
                            Y.Inches.Value = Xc.Inches
                            Y.Description &= String.Format(": {0}", Xc)
                        Else
                            ' Same as the vertical fallback without D_a; with Bf = 6 and Xc = 0.5
                            ' this gives 2.5.
                            Y.Inches.Value = Bf.Inches / 2 - Xc.Inches
                            Y.Description &= String.Format(": {0}/2-{1}", Bf, Xc)
                        End If


                    Case "TEE"

                        If Config = "Tee with the Web Directed Inward" Then
                            Y.Inches.Value = D.Inches - Yc.Inches
                            Y.Description &= String.Format(": {0}-{1}", D, Yc)
                        Else
                            Y.Inches.Value = Yc.Inches
                            Y.Description &= String.Format(": {0}", Yc)
                        End If

                    Case "ANGLE"

                        Select Case Config
                            Case "Equal Angle w/ Leg Outward", "Unequal Angle w/ Long Leg Outward"
                                Y.Inches.Value = Yc.Inches
                                Y.Description &= String.Format(": {0}", Yc)
                            Case "Equal Angle w/ Leg Inward", "Unequal Angle w/ Long Leg Inward"
                                Y.Inches.Value = D.Inches - Yc.Inches
                                Y.Description &= String.Format(": {0}-{1}", D, Yc)
                            Case "Unequal Angle w/ Short Leg Outward"
                                Y.Inches.Value = Xc.Inches
                                Y.Description &= String.Format(": {0}", Xc)
                            Case "Unequal Angle w/ Short Leg Inward"
                                Y.Inches.Value = Bf.Inches - Xc.Inches
                                Y.Description &= String.Format(": {0}-{1}", Bf, Xc)
                        End Select

                    Case "FLAT"

                        Y.Inches.Value = FlatDepth.Inches / 2
                        Y.Description &= String.Format(": {0}/2", FlatDepth)

                    Case "NONE"

                        Y.Inches.Value = 0
                        Y.Description &= ": 0"

                End Select

            End If

            ' Y carries its value, its formula text and, in the adjusted cases, D_a.
            Return Y

        Catch ex As Exception
            ' Any exception is passed on to the caller, so no partial or default Length is
            ' returned.
            Throw
        End Try
    End Function
End Class
