' Returns external pressure coefficients for the windward, center and leeward parts of an arched
' roof. The inputs are the rise ratio R and whether the roof sits on an elevated structure, both
' fixed at construction. A ratio above 0.6 yields 0 in every method.
Imports ZalsaDex
''' <summary>
'''     ASCE 7-22  Fig 27.4-2
''' </summary>
<Serializable>
Public Class ClsMWFRSArched
    Private Property R() As Double
    Private Property Roof_on_Elevated_Struc As Boolean


    ''' <summary>
    ''' Leaves R at 0 and treats the roof as springing from the ground.
    ''' </summary>
    Public Sub New()

    End Sub

    Public Sub New(_r As Double, _Roof_on_Elevated_Struc As Boolean)
        R = _r
        Me.Roof_on_Elevated_Struc = _Roof_on_Elevated_Struc
    End Sub

    ''' <summary>
    ''' Output is optional. When a collection is given, each branch logs its terms and result, and
    ''' when it is Nothing the null-conditional calls skip logging.
    ''' </summary>
    Public Function Cp_Windward(Optional ByVal Output As ClsOutput_Collection = Nothing) As Double

        Try

            Dim Cp As Double


            If Me.Roof_on_Elevated_Struc = True Then  'ROOF on ELEV STRUCTURE

                ' Cases are tested in order, so the "< 0.3" branch only sees 0.2 ≤ R < 0.3 and the
                ' "<= 0.6" branch only sees 0.3 ≤ R ≤ 0.6.
                Select Case R
                    Case < 0.2
                        Cp = -0.9
                        Output?.Add("Cp", "Roof on Elev Struc:  r < 0.2", Cp, "ENGLISH", PublicUnits.Unit.None.Places3)

                    Case < 0.3
                        Dim Cp1 = 1.5 * R - 0.3
                        Dim Cp2 = 6 * R - 2.1
                        ' Example: R = 0.25 gives Cp1 = 0.075 and Cp2 = -0.6, so Cp = -0.6.
                        Cp = MathNet.Numerics.Statistics.Statistics.
                            Minimum(New Double() {Cp1, Cp2})
                        Output?.Add("Cp1", "Roof on Elev Struc: 0.2 <= r < 0.3: 1.5*r-0.3", Cp1, "ENGLISH", PublicUnits.Unit.None.Places3)
                        Output?.Add("Cp2", "Roof on Elev Struc: 0.2 <= r < 0.3: 6r-2.1", Cp2, "ENGLISH", PublicUnits.Unit.None.Places3)
                        Output?.Add("Cp", "Lessor of Cp1 or Cp2", Cp, "ENGLISH", PublicUnits.Unit.None.Places3)

                    Case Is <= 0.6
                        Cp = 2.75 * R - 0.7
                        Output?.Add("Cp", "Roof on Elev Struc:  0.3 <= r <= 0.6", Cp, "ENGLISH", PublicUnits.Unit.None.Places3)


                    Case > 0.6
                        Cp = 0
                        Output?.Add("Cp", "Roof on Elev Struc:  r > 0.6 which isn't addressed", Cp, "ENGLISH", PublicUnits.Unit.None.Places3)
                End Select


            Else                                'ROOF SPRINGING FROM GROUND

                Select Case R
                    Case Is <= 0.6
                        Cp = 1.4 * R
                        Output?.Add("Cp", "Roof Springing from Ground: 0 <= r <= 0.6", Cp, "ENGLISH", PublicUnits.Unit.None.Places2)

                    Case > 0.6
                        Cp = 0
                        Output?.Add("Cp", "Roof Springing from Ground: r > 0.6 which isn't addressed", Cp, "ENGLISH", PublicUnits.Unit.None.Places2)
                End Select
            End If

            Return Cp

        Catch ex As Exception
            ' Rethrows with the original stack trace and does no handling here.
            Throw
        End Try

    End Function

    Function Cp_Center() As Double
        Dim Cp As Double

        If R <= 0.6 Then
            ' Example: R = 0.3 gives -0.7 - 0.3 = -1.0.
            Cp = -0.7 - R
        Else
            Cp = 0
        End If


        Return Cp

    End Function

    Public Function Cp_Leeward() As Double

        Dim Cp As Double

        If R <= 0.6 Then
            Cp = -0.5
        Else
            Cp = 0
        End If

        Return Cp

    End Function


End Class
