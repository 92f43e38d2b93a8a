' Holds one validation error's message, severity and flags, plus the border and background brushes
' used to show each severity. The shared constructor fills two shared dictionaries that map
' Severity to a brush. The BorderColor and BackGroundColor properties read from those
' dictionaries. Each instance also keeps an Edit delegate and the Source object that raised the
' error.
Imports System.Windows.Media
<Serializable()>
Public Class CustomErrorType
    Private Shared Property BorderColors() As Dictionary(Of Severity, Brush) = New Dictionary(Of Severity, Brush)
    Private Shared Property BackGroundColors() As Dictionary(Of Severity, Brush) = New Dictionary(Of Severity, Brush)
    ''' <summary>
    ''' Only None, Error and Warning are registered, so any other Severity value raises
    ''' KeyNotFoundException here and in BackGroundColor.
    ''' </summary>
    Public Shared ReadOnly Property BorderColor(severityLevel As Severity) As Brush
        Get
            Return BorderColors(severityLevel)
        End Get
    End Property
    Public Shared ReadOnly Property BackGroundColor(severityLevel As Severity) As Brush
        Get
            Return BackGroundColors(severityLevel)
        End Get
    End Property
    Public Shared ReadOnly Property BackGroundColorLevel() As Integer = 0


    ''' <summary>
    ''' Runs once before the type is first used; Add would throw if the same severity were added
    ''' twice.
    ''' </summary>
    Shared Sub New()
        BorderColors.Add(Severity.None, Brushes.LightGreen)
        BackGroundColors.Add(Severity.None, Brushes.Transparent)
        BorderColors.Add(Severity.Error, Brushes.Red)
        BackGroundColors.Add(Severity.Error, Brushes.LightPink)
        BorderColors.Add(Severity.Warning, Brushes.Orange)
        BackGroundColors.Add(Severity.Warning, Brushes.Transparent)
    End Sub

    Public Property ValidationHeader() As String
    Public Property ValidationMessage() As String
    Public Property Severity() As Severity
    Public Property CollectionError() As Boolean = False
    Public Property GlobalValidation() As Boolean = True
    ''' <summary>
    ''' Edit is left out of serialization, so a deserialized error has Edit as Nothing until it is
    ''' assigned again.
    ''' </summary>
    <NonSerialized()>
    Public Edit As EditDelegate
    Public Source As IValidation
    Public Delegate Function EditDelegate() As Object
    ''' <summary>
    ''' ValidationHeader is not set here and stays Nothing until a caller assigns it.
    ''' </summary>
    Public Sub New(validationMessage As String, severity As Severity, Optional collectionError As Boolean = False, Optional globalValidation As Boolean = True)
        Me.ValidationMessage = validationMessage
        Me.Severity = severity
        Me.CollectionError = collectionError
        Me.GlobalValidation = globalValidation
    End Sub


End Class
