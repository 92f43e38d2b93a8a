' Partial Stiffener code whose behavior depends on the StiffenerApplication string: it decides
' when configuration and the shell width override are shown, returns a factor per application, and
' builds instances from defaults plus the caller's values.
Imports Ookii.Dialogs.Wpf

Partial Public Class Stiffener
    Inherits ShapeProperties
    Implements IUserInput

    Public Property ChgViewport As New ClsEntityChange_Collection

    Public Function ConfigVisibility(s As Stiffener) As Boolean?
        ' Returns False for a Stiffening Ring only when StiffType is Custom, and also returns
        ' False for any other unlisted application.
        Select Case StiffenerApplication
            Case "Stiffening Ring"
                If StiffType = "Custom" Then
                    Return False
                Else
                    Return True
                End If

            Case "Vertical Stiffener"
                ' A Vertical Stiffener with CustomShape "Bar Pivot" or "Pad Eye Bar Pivot" gives
                ' False, while any other shape gives True.
                Return Not {"Bar Pivot", "Pad Eye Bar Pivot"}.Contains(CustomShape)

            Case Else
                Return False
        End Select
    End Function
    Public Sub New(_StiffenerApplication As String, Optional _TitlePrefix As String = Nothing, Optional Elev As Double = 0)

        'This sets up default values.
        DefaultValues()
        ' These assignments come after DefaultValues so that the defaults do not overwrite the
        ' caller's application and prefix.
        StiffenerApplication = _StiffenerApplication
        TitlePrefix = _TitlePrefix
        Me.StiffenerCustomCol = New StiffenerCustomCol
        DisableValidation = False

    End Sub

    Public Function FQGet(x As Stiffener) As Double
        Select Case StiffenerApplication
            Case "LugAttachment"
                Return 1
            Case "Stiffening Ring"
                Return 1
            ' Applications without a factor give NaN, and any arithmetic that uses it also yields
            ' NaN.
            Case Else
                Return Double.NaN
        End Select
    End Function

    Public Property ShellWidthOverride As Units.Boolean = New Units.Boolean(Me, "WidthOverride", "Shell Width Override", ShellWidthOverrideTT, "ShellWidthOverride") With {.SetVisibility = Function(x As Stiffener) x.StiffenerApplication = "Stiffening Ring"}

    Public Property UseSummaryUI As Boolean = True
    Public Property Title As String = "Stiffener Entry"

End Class
