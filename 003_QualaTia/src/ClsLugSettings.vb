' Holds the lug analysis settings (detailed or summary output, and how many elements the lug
' length is split into) as Units entries that feed the WPF input form, the help tab, file reading
' and writing, and validation. The constructor sets defaults of False and 8. FileIO stores the
' same two values under a caller-supplied prefix with those same defaults. Validate range-checks
' the element count. UserInput is the single list that both the form and Help draw from.
Imports System.ComponentModel
Imports System.Windows
Imports System.Windows.Media
Imports ZalsaDex
Imports ZalsaDex.HelpBuilders

<Serializable()> Public Class ClsLugSettings : Inherits WPFNotificationsBase : Implements IUserInput


    'Output
    Public Property DetailedOutput As New Units.Boolean(Me, "Detailed", "Detailed Output",
                                                                                "Check to display detailed output for the lug. The " +
                                                                                "detailed output consists of calculations for all load " +
                                                                                "cases. If box is NOT checked, then a shorter summary " +
                                                                                "is produced. The summary will only show the stress " +
                                                                                "checks that only show the Worst Cases.",
                                                                                "DetailedOutput") With {.Col0Color = Brushes.LightBlue}


    'Options
    Dim Ne = Html.Subscript("N", "e")
    ''' <summary>
    ''' Ne is a field declared above, and VB runs field initializers in declaration order, so Ne is
    ''' already built when this description text is interpolated; declaring it below would leave it
    ''' Nothing here.
    ''' </summary>
    Public Property NumElements As New Units.Integer(Me, Ne, "Number of Elements",
                                                                                $"The lug is broken into a number of elements ({Ne}) " +
                                                                                $"along it's length, and the section properties are " +
                                                                                $"calcualted along this length. For example if a lug is " +
                                                                                $"8 inches long and the {Ne} is 8, then the section " +
                                                                                $"properties will be calculated every 1 in from the hole " +
                                                                                $"to the base. A larger number is more accurate, but " +
                                                                                $"typically this doesn't need to be greater than 8. If " +
                                                                                $"the lug has parallel sides (not tapered) then this field " +
                                                                                $"is not used.",
                                                                                Nothing, "NumElements")


    Public Sub New()

        'Output 
        DetailedOutput.Value = False

        'Options 
        NumElements.All.Value = 8

        'Other 
        DisableValidation = False

    End Sub

    ''' <summary> Items that will be contained in the WPF User Input UserControl </summary>
    Public ReadOnly Property UserInput As IEnumerable(Of IEntry) Implements IUserInput.UserInput
        Get

            ' A new array is built on each call, and its order sets the order of entries in the
            ' form and in the help built from it.
            Return New IEntry() {DetailedOutput, NumElements}

        End Get
    End Property

    ''' <summary> This is a list of images that gets displayed in the "Help" tab of the WPF format </summary>
    Public ReadOnly Property Help(Optional TOCLevel As Integer = 0,
                                                    Optional HeaderTextHorizontalAlignment As HorizontalAlignment = HorizontalAlignment.Center) As ClsOutput_Collection Implements IUserInput.Help
        Get
            ' Help is derived from UserInput, so adding an entry to that array also adds it to the
            ' help tab.
            Return HelpBuilder.Standard(UserInput, "Settings", "Settings", "", "Analysis Settings",
                                        TOCLevel:=TOCLevel, HeaderTextHorizontalAlignment:=HeaderTextHorizontalAlignment)
        End Get
    End Property

    Public Function Description() As String

        ' Yields "Detailed Output" or "Summary Output" depending on the checkbox state.
        Return $"{If(DetailedOutput, "Detailed", "Summary")} Output"

    End Function

    ''' <summary> Serialize this information to File in the supplied IO stream </summary>
    Public Overrides Sub FileIO(prefix As String)

        ' Each value is stored under the prefix plus a fixed key; the second argument repeats the
        ' constructor's defaults of 8 and False.
        NumElements.All.LineIO(prefix & "NumElements", 8)
        DetailedOutput.All.LineIO(prefix & "DetailedOutput", False)

    End Sub

    ''' <summary> Call to all properties of the class. Idea is that if we never set units, then that property is also getting validated. </summary>
    Public Overrides Sub Validate()

        If DisableValidation = False Then

            ' The flag is raised while the checks run, so any nested Validate call finds it True
            ' and returns without checking again; it is lowered again once both checks finish.
            DisableValidation = True

            ' Together the two checks bound the count: 8 passes this check and 9 fails it, while 1
            ' fails the next check and 2 passes it. The two calls also differ in their fourth
            ' argument.
            NumElements.All.ValueMeets("<=", 8, "Typically this is ≤ 8", True, True, 0.01)
            NumElements.All.ValueMeets(">", 1, "Typically this is ≥ 1", False, True, 0.01)

            DisableValidation = False

        End If
    End Sub

End Class
