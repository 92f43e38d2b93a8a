''' <summary>
''' Holds how a guy wire's pretension is specified: either as a percentage of the parent cable's
''' breaking strength or as a direct force. It produces the resulting value in kips along with short
''' text descriptions. The Basis string selects which path Pretension takes and which of the two
''' entry fields the UI shows, so the strings in BasisList must match those compared throughout.
''' Setting Basis or Percentage reruns Validate, which rebuilds the error list and refreshes both
''' entry fields.
''' </summary>
<Serializable> Public Class ClsPretension
    Inherits WPFNotificationsBase
    Implements IUserInput
    Public ReadOnly Property BasisList As List(Of String)
        Get
            ' A new list is built on each read. The dropdown binds to it by the name "BasisList".
            Return New List(Of String) From {"% of Breaking Strength", "Pretension Force"}
        End Get
    End Property
    Public Property Basis As String
        Get
            Return _Basis
        End Get
        Set(value As String)
            _Basis = value
            Me.Validate()
        End Set
    End Property
    Dim _Basis As String

    Public ReadOnly Property BasisDesc As String
        Get
            Select Case Basis
                Case = "Pretension Force" : Return "Manual"
                ' Any basis other than "Pretension Force", including an unset one, is described as
                ' a percentage.
                Case Else : Return Percentage.ToString + "% of BS"
            End Select
        End Get
    End Property

    Public Property PretensionBasisUI As UIDropDown

    Public Property Percentage As Double
        Get
            Return _percentage
        End Get
        Set(value As Double)
            _percentage = value
            Me.Validate()
        End Set
    End Property
    Dim _percentage As Double
    Public Property PercentageOfBSUI As UIEntry


    Public ReadOnly Property Pretension As Double
        Get
            Select Case Basis = "% of Breaking Strength"
                ' Breaking strength is in pounds, and dividing by 1000 gives kips. For example,
                ' 100,000 lb at 6% gives 100 × 0.06 = 6 kips.
                Case True : Return BreakingStrength / 1000.0 * (Percentage / 100.0)
                Case Else : Return Force
            End Select
        End Get
    End Property

    Public Property Force As Double
        Get
            ' A stored force within 0.01 of zero is treated as unset and replaced by the
            ' percentage-based value. This means a zero force cannot be kept, and the replacement
            ' is written back into the field.
            If ValretroFunctions.IsMatch(_force, 0, 0.01) Then _force = Percentage / 100.0 * (BreakingStrength / 1000.0)
            Return _force
        End Get
        Set(value As Double)
            _force = value
        End Set
    End Property
    Dim _force As Double
    Public Property PretensionForceUI As UIEntry

    Private ReadOnly Property BreakingStrength As Double
        Get
            ' When there is no parent, the null-conditional yields Nothing, which converts to 0,
            ' so every strength-based value is then zero.
            Return Me.Parent?.Cable.BS_lbs
        End Get
    End Property

    Public ReadOnly Property ShortDesc As String
        Get
            Select Case Basis
                Case = "% of Breaking Strength" : Return Percentage.ToString + "% of BS"
                Case Else : Return PublicUnits.Unit.Force.Kip_KN.SendStrToForm(Force, True, False)
            End Select
        End Get
    End Property
    Public Overrides Sub Validate()
        Me.ClearErrorsAll()
        Header = "Guy Pretension"

        ' Catches fractions such as 0.06 entered where 6 was meant. The check applies only under
        ' the percentage basis.
        If Percentage < 0.2 And Basis = "% of Breaking Strength" Then
            Me.AddError("Percentage", "The percentage appears too low, to enter a 6% pretension please enter a value of 6", Header)
        End If
        ' Both entry fields are re-announced so that bindings, including the SetVisibility checks,
        ' refresh after Basis or Percentage changes.
        RaisePropertyChanged("PercentageOfBSUI")
        RaisePropertyChanged("PretensionForceUI")
    End Sub

    Public ReadOnly Property UserInput As IEnumerable(Of IEntry) Implements IUserInput.UserInput
        Get
            Return {PretensionBasisUI, PercentageOfBSUI, PretensionForceUI}
        End Get
    End Property

    Public ReadOnly Property Help(Optional TOCLevel As Integer = 0, Optional HeaderTextHorizontalAlignment As System.Windows.HorizontalAlignment = System.Windows.HorizontalAlignment.Center) As ClsOutput_Collection Implements IUserInput.Help
        Get
            Return HelpBuilders.HelpBuilder.Standard(UserInput, "Pretension", "Pretension", "", "The guy wire must have some pretension so that it has a level of tension in it when no lateral load is applied.  This pretension helps keep the structure supported. ", Nothing, TOCLevel, HeaderTextHorizontalAlignment)
        End Get
    End Property


    Public Sub New()
        PretensionBasisUI = New UIDropDown(Me, "Basis", "Pretension Type", "Select how pretension will be specified, either as an actual force value or as a percentage of breaking strength for the cable.", "PretensionBasisUI") With {.Description = "Pretension Determination", .BindItemSource = "BasisList"}
        ' Each entry is shown only for its matching basis string, so only one of Percentage and
        ' Force is visible at a time.
        PercentageOfBSUI = New UIEntry(Me, "Percentage", PublicConst.UITypes.DoubleU, PublicUnits.Unit.Percentage, "Percentage", "Specify the percentage of breaking strength that is to be used for determination of the pretension on the guy wire.  For example, if the breaking strength is 100,000 lbs and 6% is specified, then the pretension value would be 0.06*100,000 = 6,000 lbs.  The pretension is generally between 4% and 12%, with 6% being a typical value.", "PercentageOfBSUI") With {.Description = "Pretension as Percentage of Breaking Strength", .SetVisibility = Function(x As ClsPretension) x.Basis.In("% of Breaking Strength")}
        PretensionForceUI = New UIEntry(Me, "Force", PublicConst.UITypes.DoubleU, PublicUnits.Unit.Force.Kip_KN, "Pretension", "Enter the actual pretension force that is to be applied to the guy wires.", "PretensionForceUI") With {.Description = "Pretension on Cable", .SetVisibility = Function(x As ClsPretension) x.Basis = "Pretension Force"}
        Me.Defaults()
    End Sub

    Private Sub Defaults()
        Me.Basis = "% of Breaking Strength"
        Me.Percentage = 6.0
        ' If breaking strength is still zero here, Force stays zero, and its getter recomputes it
        ' once a value is read.
        Me.Force = Me.Percentage / 100.0 * Me.BreakingStrength
    End Sub

End Class
