' Describes one boundary of a roof slope band: a comparison operator, a slope in degrees and a
' severity for slopes that fall in the band it starts. The SlopeCriteria setter normalizes and
' filters the operator before storing it.
Imports System.Math

<Serializable()>
Public Class ClsRoofCriteria

    Private _SlopeCriteria As String

    Public Property SlopeCriteria As String
        Set(value As String)
            ' "=>" is stored as ">=". Any operator other than "=", ">" or ">=" leaves the stored
            ' value unchanged, and only a master user is shown the message.
            Select Case value
                Case "=>"
                    _SlopeCriteria = ">="

                Case "=", ">", ">="
                    _SlopeCriteria = value

                Case Else
                    If ZalsaDex.Valretro_ApplicationInfo.IsValretroMasterUser Then _
                        ZalsaDex.ValretroBox.Show("There is an incorrect criteria specified: " + value, "", System.Windows.MessageBoxButton.OK, System.Windows.MessageBoxImage.None, System.Windows.MessageBoxResult.None, "Yes", "No", "Cancel")

            End Select
        End Set
        Get
            Return _SlopeCriteria
        End Get
    End Property
    Public Property SlopeValue As Double

    Public Property CriteriaSeverity As ZalsaDex.Severity

    Public Sub New()

    End Sub

    Public Sub New(_SlopeCriteria As String, _SlopeValue As String, Optional _CriteriaSeverity As ZalsaDex.Severity = ZalsaDex.Severity.None)

        SlopeCriteria = _SlopeCriteria
        ' The value arrives as a String and is converted to Double on assignment.
        SlopeValue = _SlopeValue
        CriteriaSeverity = _CriteriaSeverity

    End Sub

    Public Sub ConsoleWriteline()

    End Sub

End Class
