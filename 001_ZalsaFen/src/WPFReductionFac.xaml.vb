Imports ZalsaDex
Imports ZalsaDex.Extensions
''' <summary>
''' Interaction logic for WPFReductionFac.xaml
''' </summary>
Partial Public Class WPFReductionFac
    Private Property Saved As Boolean = False
    Private Property UserInputClone As IUserInput

    Public Shared Function Edit(ByRef UserInputClass As IUserInput) As Boolean
        Dim ReductionFac As WPFReductionFac
        Try
            ' The constructor shows the dialog modally, so this line returns only after the window
            ' closes.
            ReductionFac = New WPFReductionFac(UserInputClass) ' Le constructeur fait l'edition, sauvegarde le résultat et retourne
            Return ReductionFac.Saved
        Catch ex As Exception
            WPFError.ShowMessage(ex)
            Return False
        End Try
    End Function

    Private Sub New(ByRef UserInputClass As IUserInput)
        'Initialisation
        InitializeComponent()

        'Passer UserInputClass à UserInputClone
        UserInputClone = UserInputClass.Clone

        ' Assigner UserInputClone au fond du UC pour permettre de passer de CharUserInput à IUserInput
        Me.DataContext = UserInputClone

        ' Création du UC de saisie
        Dim UserInputUC As New UCUserInput(UserInputClone, "Parameters", "Description", "Value", "Units", True, True, True, True)

        ' Ajout du UC au GridUC.Children
        GridUC.Children.Add(UserInputUC)

        'Assigner  l'original au UC de Savebar
        Me.ButtonBar.UserInput = UserInputClass
        Me.ShowDialog() 'Lancer le W
        Saved = ButtonBar.Saved 'Vérifier si sauvegardé
        ' Because both parameters are ByRef, the caller's variable is replaced by the edited copy.
        If Saved Then UserInputClass = UserInputClone 'Enregistrer le résultat de UserInputClone à UserInputClass
    End Sub

End Class
