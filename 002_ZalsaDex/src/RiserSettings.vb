''' <summary>
''' Holds one riser's settings: a name and three flags that include the riser in the lateral,
''' dynamic and lifting analyses. Each flag has a plain visibility Boolean, read by its SetEnable
''' lambda to decide whether its entry can be edited. UserInput lists the name entry and the three
''' flags, and it is the list given to the help and edit builders. Setting Name runs Validate, which
''' clears the errors and checks the name length. A DisableValidation guard stops Validate from
''' running inside itself. FileIO reads or writes each value under keys built from a prefix.
''' </summary>
<Serializable>
Public Class RiserSettings
    Inherits WPFNotificationsBaseRiser
    Implements IUserInput
    Public Sub New()
        Defaults()
    End Sub
    ''' <summary>
    ''' Name is set before Defaults runs, so its setter's Validate call sees whatever
    ''' DisableValidation holds then. Defaults runs last and sets it to False, so later edits are
    ''' validated.
    ''' </summary>
    Public Sub New(_Name As String, _IsLat As Boolean, _IsLatVisible As Boolean, _IsDyn As Boolean, _IsDynVisible As Boolean, _IsLift As Boolean, _IsLiftVisible As Boolean)
        Name = _Name
        ' VB runs the field initializers before this body, so _IsLat already holds a Units.Boolean
        ' and only its Value is changed here.
        IsLat.Value = _IsLat
        IsLatVisible = _IsLatVisible
        IsDyn.Value = _IsDyn
        IsDynVisible = _IsDynVisible
        IsLift.Value = _IsLift
        IsLiftVisible = _IsLiftVisible
        Defaults()
    End Sub
    Private Sub Defaults()
        DisableValidation = False
    End Sub

    Private _Name As String
    Public Property Name As String
        Get
            Return _Name
        End Get
        Set(value As String)
            _Name = value
            Validate()
        End Set
    End Property
    ''' <summary>
    ''' The entry binds to Name through NameOf, so the edit dialog and Validate's errors point at
    ''' the same property name.
    ''' </summary>
    Private _NameUI As New UIEntry(Me, "Name", PublicConst.UITypes.String, PublicUnits.Unit.String, NameOf(Name), "Enter the name of the riser. The name should be a unique name that was not used elsewhere for other risers, and will be used in the output to identify this riser. It should be kept short, preferably less than 10 characters, so that it doesn't make the output too cumbersome", NameOf(NameUI)) With {.Description = "Unique Name of Riser"}
    Public Property NameUI As UIEntry
        Get
            Return _NameUI
        End Get
        Set(value As UIEntry)
            _NameUI = value
        End Set
    End Property

    ''' <summary>
    ''' The visibility flags default to True and are neither in UserInput nor saved by FileIO. Their
    ''' only effect is through the SetEnable lambdas.
    ''' </summary>
    Private _IsLatVisible As Boolean = True
    Public Property IsLatVisible As Boolean
        Get
            Return _IsLatVisible
        End Get
        Set(value As Boolean)
            _IsLatVisible = value
        End Set
    End Property
    ''' <summary>
    ''' SetEnable enables this entry only while IsLatVisible is True. For example, the second
    ''' constructor called with _IsLatVisible False leaves the lateral flag shown but disabled.
    ''' </summary>
    Private _IsLat As New Units.Boolean(Me, "IsAnal", "Is Included in Analysis", "Is the riser to be included in the lateral load resisting analysis (Wind, Seismic, etc..). If checked then the stiffness of this riser is included in the overall lateral analysis, and if unchecked the stiffness of this riser is ignored and not included. One important consideration is whether the riser may not exist in the future, such as it being removed or corroded. If the original analysis was done assuming the riser exists and then it doesn't exist in the future, the structure could be inadequate.  For this reason it is generally considered to be more conservative to ignore the stiffness of any riser that isn't the main structural riser.", NameOf(IsLat)) With {.SetEnable = Function(x As RiserSettings) x.IsLatVisible}
    Public Property IsLat As Units.Boolean
        Get
            Return _IsLat
        End Get
        Set(value As Units.Boolean)
            _IsLat = value
        End Set
    End Property

    Private _IsDynVisible As Boolean = True
    Public Property IsDynVisible As Boolean
        Get
            Return _IsDynVisible
        End Get
        Set(value As Boolean)
            _IsDynVisible = value
        End Set
    End Property
    Private _IsDyn As New Units.Boolean(Me, NameOf(IsDyn), "Is Included in Dynamic Analysis", "Is the riser to be included in the dynamic analysis where the modes of vibration are determined.  If checked then the stiffness of this riser is included in the overall lateral analysis, and if unchecked the stiffness of this riser is ignored and not included. One important consideration is whether the riser may not exist in the future, such as it being removed or corroded. It is recommended to run the analysis with this option checked and then again with it unchecked, so that the user can be sure that the solution is bracketed and that there isn't a situation where vortex shedding could be critical", NameOf(IsDyn)) With {.SetEnable = Function(x As RiserSettings) x.IsDynVisible}
    Public Property IsDyn As Units.Boolean
        Get
            Return _IsDyn
        End Get
        Set(value As Units.Boolean)
            _IsDyn = value
        End Set
    End Property

    Private _IsLiftVisible As Boolean = True
    Public Property IsLiftVisible As Boolean
        Get
            Return _IsLiftVisible
        End Get
        Set(value As Boolean)
            _IsLiftVisible = value
        End Set
    End Property
    Private _IsLift As New Units.Boolean(Me, NameOf(IsLift), "Is Included in Lifting Analysis", "Is the riser to be included in the Lifting Analysis.  If checked then the stiffness of this riser is included in the overall lifting analysis, and if unchecked the stiffness of this riser is ignored and not included. Even if unchecked, the dead weight of this riser is included in the analysis. The most conservative approach is to uncheck this option so that the stiffness is ignored, but the weight is still considered.", NameOf(IsLift)) With {.SetEnable = Function(x As RiserSettings) x.IsLiftVisible}
    Public Property IsLift As Units.Boolean
        Get
            Return _IsLift
        End Get
        Set(value As Units.Boolean)
            _IsLift = value
        End Set
    End Property

    ''' <summary>
    ''' The order of this array sets the order of rows in the help built from it.
    ''' </summary>
    Public ReadOnly Property UserInput As IEnumerable(Of IEntry) Implements IUserInput.UserInput
        Get
            Return {NameUI, IsLat, IsDyn, IsLift}
        End Get
    End Property

    Public ReadOnly Property Help(Optional TOCLevel As Integer = 0, Optional HeaderTextHorizontalAlignment As System.Windows.HorizontalAlignment = System.Windows.HorizontalAlignment.Center) As ClsOutput_Collection Implements IUserInput.Help
        Get
            Return HelpBuilders.HelpBuilder.Standard(UserInput,
                                    "Riser Settings",
                                    "Riser Settings",
                                    "",
                                    "The main riser provides the structural support and must have all options checked. Additional risers are considered secondary and the user has the following options to determine how they are handled in the analysis.",
                                    Nothing,
                                    TOCLevel:=TOCLevel, HeaderTextHorizontalAlignment:=HeaderTextHorizontalAlignment)
        End Get
    End Property

    Public ReadOnly Property InputEcho(TOCLevel As Integer) As ClsOutput_Collection
        Get
            ' The title is the riser's name followed by "Settings" with no space between, so a
            ' riser named "R1" gives "R1Settings".
            Dim TitleSubTitle As String = $"{Riser.Name}Settings"
            Return InputEchoBuilder.Standard(Me, TOCLevel, TitleSubTitle, TitleSubTitle, "", "")
        End Get
    End Property

    Public Overrides Function Edit() As Boolean
        Return WPFUserInput.Edit(Me, "Riser Settings", "Parameters", "Description", "Value", "Units")
    End Function

    Public Overrides Sub Validate()
        If DisableValidation = True Then Exit Sub
        ' The flag stays set while errors are cleared and added, so any call back into Validate
        ' during that work returns at once.
        DisableValidation = True
        ClearErrorsAll()

        Header = "Riser Settings"

        ' A name that is still Nothing counts as length 0.
        Dim NameLength As Integer = If(Name Is Nothing, 0, Name.Length)
        ' The ElseIf means one message at most. A name of 15 characters gets only the warning, 25
        ' gets only the error, and 10 or fewer gets neither.
        If NameLength > 20 Then
            AddError(NameOf(Name), "Length of name is too long, keep ≤ 20 characters", Header)
        ElseIf NameLength > 10 Then
            AddWarning(NameOf(Name), "Recommend keeping name ≤ 10 characters", Header)
        End If

        ' Clearing the guard here lets the next change to Name validate again.
        DisableValidation = False
    End Sub

    Public Overrides Sub FileIO(prefix As String)
        Dim pre As String = $"{prefix}.RiserSettings."

        ' The third argument is the parent riser's type, or an empty string when no riser is
        ' attached yet.
        ValretroFileIO.LineIO($"{pre}Name", Name, If(Riser IsNot Nothing, Riser.RiserType, ""))
        ' A prefix of "Stack" gives keys such as "Stack.RiserSettings.IsLat". Each flag passes its
        ' whole state through All rather than just Value.
        IsLat.All.LineIO($"{pre}IsLat")
        IsDyn.All.LineIO($"{pre}IsDyn")
        IsLift.All.LineIO($"{pre}IsLift")

    End Sub

End Class
