' Modal dialog for editing the ladders and platforms of one riser in two data grids. The
' constructor builds both grids, the combined help and the save binding, and then calls
' ShowDialog. It therefore does not return until the window closes, which is why Edit can read
' Saved straight afterwards. Saved becomes True only through the Save button. Cancel tells both
' grids to cancel before closing.
Imports System.Windows

Public Class WPFLadderAndPlatForm
    Private ReadOnly Property UserInputDGLadders As UCUserInputDG
    Private ReadOnly Property UserInputDGPlatforms As UCUserInputDG
    ''' <summary>
    ''' Stays False for every way of closing except SaveButton_Click, and Edit returns it.
    ''' </summary>
    Private Property Saved As Boolean = False
    ''' <summary>
    ''' Built once in the constructor from both input classes and shown unchanged by
    ''' HelpButton_Click.
    ''' </summary>
    Private Property Help As ClsOutput_Collection = New ClsOutput_Collection

    Private Property Form_Ladder_Col As ClsLadder_Collection
    Private Property Form_Platform_Col As ClsPlatform_Collection

    Private ReadOnly Property Riser As ClsRiser

    Public Sub New(ByRef LadderInputClass As IUserInputs,
                   ByRef PlatformInputClass As IUserInputs,
                   _Riser As ClsRiser)
        ' This call is required by the designer.
        InitializeComponent()

        ' Kept for BtnGenerate_Click, which hands it to ladder generation.
        Me.Riser = _Riser

        'Add any initialization after the InitializeComponent() call.
        _UserInputDGLadders = UIDG.BuildDG(LadderInputClass, Form_Ladder_Col, GridUCLadders, False, True)
        _UserInputDGPlatforms = UIDG.BuildDG(PlatformInputClass, Form_Platform_Col, GridUCPlatforms, False, True)

        'Alternative way to add to the class after it is declared
        Help.Add(HelpBuilders.Help(LadderInputClass), Blank,
                 HelpBuilders.Help(PlatformInputClass)
                )

        'Bind to the Save Button to add changes to the collection status variables 
        SaveButtonHelper.SaveButtonBinding(SaveButton, {Form_Ladder_Col, Form_Platform_Col})

        'Show the Dialog
        ShowDialog()

    End Sub

    Public Shared Function Edit(ByRef LadderInputClass As IUserInputs,
                                ByRef PlatformInputClass As IUserInputs,
                                _Riser As ClsRiser) As Boolean
        ' The constructor itself shows the dialog, so Saved is read only after the user has closed
        ' it.
        Return New WPFLadderAndPlatForm(LadderInputClass, PlatformInputClass, _Riser).Saved
    End Function

    Private Sub BtnGenerate_Click(sender As Object, e As RoutedEventArgs) Handles BtnGenerate.Click
        WPFLadGenerate.GenerateLadder(Form_Ladder_Col, Form_Platform_Col, Riser)
    End Sub

    Private Sub SaveButton_Click(sender As Object, e As RoutedEventArgs) Handles SaveButton.Click
        Saved = True
        Close()
    End Sub

    Private Sub HelpButton_Click(sender As Object, e As RoutedEventArgs) Handles HelpButton.Click
        WPFOutput.ViewHelp("Help", Help)
    End Sub

    Private Sub CancelButton_Click(sender As Object, e As RoutedEventArgs) Handles CancelButton.Click
        ' Both grids are cancelled before closing, so neither keeps pending edits.
        UserInputDGLadders.Cancel()
        UserInputDGPlatforms.Cancel()
        Close()
    End Sub

End Class
