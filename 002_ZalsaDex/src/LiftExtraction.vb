' Holds the elevation range of a stack section that is extracted to a separate file, along with
' its entry fields, help text and validation. The elevation properties read and write shared
' fields, so every instance sees one common range. The shared Top and Bottom report that range
' only while Extract is set. Otherwise they report the full stack height and zero. Each change to
' an elevation re-runs Validate.
Imports System.Windows

<Serializable>
Public Class LiftExtraction
    Inherits WPFNotificationsBase
    Implements IUserInput
    ''' <summary>
    ''' Although this is an instance property, it is backed by a shared field, so setting it on any
    ''' instance changes Top for every caller.
    ''' </summary>
    Public Property TopElev As Double
        Get
            Return _TopElev
        End Get
        Set(value As Double)
            _TopElev = value
            Validate()
        End Set
    End Property
    Public Property TopElevUI As UIEntry

    Public Property BotElev As Double
        Get
            Return _BotElev
        End Get
        Set(value As Double)
            _BotElev = value
            Validate()
        End Set
    End Property
    Public Property BotElevUI As UIEntry

    Public Shared Property Extract As Boolean
        Get
            Return _Extract
        End Get
        Set(value As Boolean)
            _Extract = value
        End Set
    End Property
    ''' <summary>
    ''' While Extract is off, the whole stack is used: Top comes from StackHtGlobal and Bottom is
    ''' zero.
    ''' </summary>
    Public Shared ReadOnly Property Top As Double
        Get
            Return If(_Extract, _TopElev, ElevationHelper.StackHtGlobal)
        End Get
    End Property
    Public Shared ReadOnly Property Bottom As Double
        Get
            Return If(_Extract, _BotElev, 0)
        End Get
    End Property

    Public ReadOnly Property UserInput As IEnumerable(Of IEntry) Implements IUserInput.UserInput
        Get
            ' Exposes the two entries to the input UI and to Help.
            Return {TopElevUI, BotElevUI}
        End Get
    End Property

    Public ReadOnly Property Help(Optional TOCLevel As Integer = 0, Optional HeaderTextHorizontalAlignment As HorizontalAlignment = HorizontalAlignment.Center) As ClsOutput_Collection Implements IUserInput.Help
        Get
            Return HelpBuilders.HelpBuilder.Standard(UserInput,
                                                     "Lift Extraction",
                                                     "Lift Extraction",
                                                     $"",
                                                     "Since the stack may be lifted in sections, this option allows you to extract a section of the entire stack to a separate file.  For example, if you have a 100 ft stack, and you wanted to lift it in two equal sections, then the first extraction would have a Top Elevation of 100 ft and a bottom Elevation of 50 ft.",
                                                     Nothing,
                                                     TOCLevel,
                                                     HeaderTextHorizontalAlignment)
        End Get
    End Property

    ''' <summary>
    ''' Clears errors before checking, so changing either elevation to make the range valid removes
    ''' the earlier error.
    ''' </summary>
    Public Overrides Sub Validate() Implements IUserInput.Validate
        ClearErrorsAll()
        ValidationElevationRange(NameOf(TopElev), TopElev, NameOf(BotElev), BotElev, Header:="Lift Extraction")
    End Sub

    ''' <summary>
    ''' Creating an instance resets the shared range to the full stack and turns Extract off, which
    ''' changes Top and Bottom everywhere.
    ''' </summary>
    Public Sub New()
        ' The entries are created before the elevations are assigned, and they bind to TopElev and
        ' BotElev by name.
        TopElevUI = New UIEntry(Me, NameOf(TopElev), PublicConst.UITypes.DoubleU, PublicUnits.Unit.Elevation.Flex3, "ElevTop", "Enter the top elevation for the lift extraction.  The elevation must be greater than the Bottom Elevation,a nd should be between the top and bottom of the stack.", NameOf(TopElevUI)) With {.Description = "Top Elevation for the Stack Section to be Extracted"}
        BotElevUI = New UIEntry(Me, NameOf(BotElev), PublicConst.UITypes.DoubleU, PublicUnits.Unit.Elevation.Flex3, "ElevBot", "Enter the bottom elevation for the section to be extracted.  It should be below the top elevation, and should be located between the top and bottom of the stack. ", NameOf(BotElevUI)) With {.Description = "Bottom Elevation for the Stack Section to be Extracted"}

        TopElev = ElevationHelper.StackHtGlobal
        BotElev = 0
        Extract = False
    End Sub
    ''' <summary>
    ''' This shared state is read by the shared Top and Bottom properties. _Extract starts as False,
    ''' so extraction stays off until it is set.
    ''' </summary>
    Private Shared _Extract As Boolean = False
    Private Shared _TopElev As Double
    Private Shared _BotElev As Double

End Class
