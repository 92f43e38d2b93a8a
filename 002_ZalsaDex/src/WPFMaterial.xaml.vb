' Defines a serializable column descriptor, a material record with a temperature-indexed property
' table, and a modal dialog for editing a pair of user-input objects. The dialog clones both
' inputs before showing, blocks in its constructor until closed, and on cancel writes the clones
' back through the ByRef parameters so callers see the original state.
Imports System.Windows.Controls

<Serializable>
Public Class ColumnDT
    Public Name As String
    Public Type As Type

    Public Sub New()
    End Sub

    Public Sub New(_Name As String, _Type As Type)
        Name = _Name
        Type = _Type
    End Sub


End Class

<Serializable>
Partial Public Class MaterialPropertiesStruc
    Public ProductForm As String = "All"
    Public Database As String = "Custom"
    Public HighestTemperature As Double = 100
    Public Density As Double = 490
    Public MillTolerance As Double = 1
    Public Notes As String = "User Entered"
    Public MaterialProperties As MaterialPropertyRowCol

    Public Sub New()
        ' The default table has a single row at temperature 100, and HighestTemperature is also
        ' 100. Any request at or below 100 is clamped to 100 and returns that row.
        MaterialProperties = New MaterialPropertyRowCol From {New MaterialPropertyRow(100, 29300, 36, 0.0000065, 58, 16.6)}
        ' Gives the row collection a back-reference to its owning material.
        MaterialProperties.Parent = Me
    End Sub

    ''' <summary>
    ''' Rows must be in ascending temperature order for the bracketing test to work. Requests above
    ''' HighestTemperature, or against an empty table, return a default row.
    ''' </summary>
    Public Function PropertiesAtTemperature(TemperatureF As Double) As MaterialPropertyRow
        If TemperatureF > HighestTemperature Then
            Return New MaterialPropertyRow
        ElseIf MaterialProperties Is Nothing OrElse MaterialProperties.Count = 0 Then
            Return New MaterialPropertyRow
        Else
            ' Temperatures below the first row are clamped to it, so no extrapolation happens on
            ' the low side.
            If TemperatureF < MaterialProperties(0).Temperature Then TemperatureF = MaterialProperties(0).Temperature
            For i As Integer = 0 To MaterialProperties.Count - 1
                Dim lower As MaterialPropertyRow = MaterialProperties(i)
                ' On the last row, upper equals lower, so only an exact match can return. A
                ' temperature above the last row but within HighestTemperature falls through to a
                ' default row.
                Dim upper As MaterialPropertyRow = If(i < MaterialProperties.Count - 1, MaterialProperties(i + 1), lower)
                ' An exact match within 0.01 returns the stored row itself, not a copy.
                If lower.Temperature.IsEqual(TemperatureF, 0.01) Then Return lower
                ' With rows at 100 and 200, a request for 150 passes this test on the first row
                ' and is built from rows 100 and 200. Fields not listed below keep their defaults.
                If TemperatureF >= lower.Temperature AndAlso TemperatureF < upper.Temperature Then
                    Dim t1 As Double = lower.Temperature
                    Dim t2 As Double = upper.Temperature
                    Return New MaterialPropertyRow With {
                        .ModulusOfElasticity = ValretroFunctions.Interpolate_LinLin(t1, TemperatureF, t2, lower.ModulusOfElasticity, upper.ModulusOfElasticity, True),
                        .YieldStress = ValretroFunctions.Interpolate_LinLin(t1, TemperatureF, t2, lower.YieldStress, upper.YieldStress, True),
                        .CoeffOfExpansion = ValretroFunctions.Interpolate_LinLin(t1, TemperatureF, t2, lower.CoeffOfExpansion, upper.CoeffOfExpansion, True),
                        .UltTensileStress = ValretroFunctions.Interpolate_LinLin(t1, TemperatureF, t2, lower.UltTensileStress, upper.UltTensileStress, True),
                        .AllowTensileStress = ValretroFunctions.Interpolate_LinLin(t1, TemperatureF, t2, lower.AllowTensileStress, upper.AllowTensileStress, True)
                    }
                End If
            Next
            Return New MaterialPropertyRow
        End If
    End Function
End Class

Partial Public Class WPFMaterial

    Private ReadOnly Property UCUserInputsDG As UCUserInputDG

    Private ReadOnly Property UCUserInputs As UCUserInput

    Private ReadOnly Property ButtonBar As UCButtonBar

#Region "Parameters"

    ''' <summary>
    ''' This is shared, so it holds the result of the most recently closed dialog, which Edit reads
    ''' after construction.
    ''' </summary>
    Public Shared Property Saved As Boolean

#End Region  'Parameters

    Private Property UserInput As IUserInput

    Private Property UserInputDG As IUserInputs

    Private Property UserInputClone As IUserInput

    Private Property UserInputDGClone As IUserInputs

    Sub New(ByRef _userInput As IUserInput, ByRef _userInputDG As IUserInputs)

        ' This call is required by the designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.
        UserInputDGClone = _userInputDG.Clone()
        ' Clones are taken before any control can edit the originals, so a cancel can restore the
        ' state the caller passed in.
        UserInputClone = _userInput.Clone()

        ' Insert code required on object creation below this point.
        UserInputDG = _userInputDG
        UserInput = _userInput

        ' user inputs
        _UCUserInputsDG = New UCUserInputDG(UserInputDG, False, True, False)
        ' All three controls and the button bar edit the original objects, not the clones.
        _UCUserInputs = New UCUserInput(UserInput, "Parameters", "Description", "Value", "Units", True, True, True, True, 10)
        _ButtonBar = New UCButtonBar With {.UserInput = UserInput}

        Grid.SetRow(UCUserInputs, 1)
        Grid.SetColumn(UCUserInputs, 0)
        GridUC.Children.Add(UCUserInputs)

        Grid.SetRow(UCUserInputsDG, 3)
        Grid.SetColumn(UCUserInputsDG, 0)
        GridUC.Children.Add(UCUserInputsDG)

        Grid.SetRow(ButtonBar, 4)
        Grid.SetColumn(ButtonBar, 0)
        GridUC.Children.Add(ButtonBar)

        ' Binds the save button to both inputs before the window is shown.
        UpdateSaveBinding()
        Me.NewSet.DataContext = MaterialPropertiesMaster.DtMaterialData.DefaultView

        ' ShowDialog blocks until the window closes, so everything after it runs only once editing
        ' has finished.
        Me.ShowDialog()

        Saved = ButtonBar.Saved
        If Not Saved Then
            ' Because the parameters are ByRef, assigning the clones replaces the caller's
            ' variables, discarding the edits made on the originals.
            _userInput = UserInputClone
            _userInputDG = UserInputDGClone
        End If

    End Sub

    Public Shared Function Edit(ByRef userInputClass As IUserInput, ByRef userInputDGClass As IUserInputs) As Boolean
        Try

            ' The window does all of its work inside its constructor, so the instance itself is
            ' not used afterwards.
            Dim materialWindow As New WPFMaterial(userInputClass, userInputDGClass)

            Return Saved
        Catch ex As Exception
            ' A failure shows the error and reports the edit as not saved.
            WPFError.ShowMessage(ex)
            Return False
        End Try
    End Function

    Private Sub UpdateSaveBinding()
        SaveButtonHelper.SaveButtonBinding(ButtonBar.SaveButton, New Object() {UserInput, UserInputDG})
    End Sub

End Class
