' Defines one user-input form with a single stress entry for the weld electrode classification,
' which starts at 70000 psi. The IUserInput members expose that entry and an empty help
' collection. Validate clears earlier errors and then checks the psi value against one hard limit
' and two typical-range messages.
Imports ZalsaDex
Imports System.Windows
Imports System.Windows.Media

<Serializable>
Public Class WPFTest
    Inherits WPFNotificationsBase
    Implements IUserInput

    ''' <summary>
    ''' The default is set while DisableValidation is true, so Validate returns at once instead of
    ''' checking an object that is still being built.
    ''' </summary>
    Public Sub New()
        DisableValidation = True
        Fexx.PSI.Value = 70000
        DisableValidation = False
    End Sub

    Public Property Fexx As New Units.Stress(Me, NameOf(Fexx), "Weld Electrode Classification",
                          "Enter the welding electrode classification, usually 60,0 Or 70,0 psi",
                           Sign:=PublicConst.Sign.PosOnly) With {.Col0Color = Brushes.LightYellow}

    ReadOnly Property Help(Optional TOCLevel As Integer = 0,
                           Optional HeaderTextHorizontalAlignment As HorizontalAlignment =
                           HorizontalAlignment.Center) As ClsOutput_Collection Implements IUserInput.Help
        Get
            Return New ClsOutput_Collection
        End Get
    End Property


    Public ReadOnly Property UserInput As System.Collections.Generic.IEnumerable(Of IEntry) Implements IUserInput.UserInput
        Get
            ' A new one-element array on each read; adding an input means adding it here too.
            Return New IEntry() {Fexx}
        End Get
    End Property

    Public Overrides Sub Validate()
        If DisableValidation Then Exit Sub
        ' Setting the flag here makes any Validate call triggered during these checks return
        ' early, so it cannot run again inside itself.
        DisableValidation = True
        MyBase.ClearErrorsAll()
        ClearCollectionErrorsAll()

        Fexx.PSI.ValueMeets(">", 0)
        ' These two bounds give a range of 62000 to 120000 psi with advisory text; for example,
        ' the 70000 default meets both, while 50000 fails this check.
        Fexx.PSI.ValueMeets(">=", 62000, "Typical weld electrode classification would be higher.", False, True)
        Fexx.PSI.ValueMeets("<=", 120000, "Typical weld electrode classification would be lower.", False, True)

        DisableValidation = False
    End Sub

End Class
