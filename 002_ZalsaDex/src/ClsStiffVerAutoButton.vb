''' <summary>
''' Holds the stiffener orientations entered by hand and shows a single button that opens an
''' auto-generator dialog. When the dialog is accepted, the orientation list is rebuilt as Qty
''' evenly spaced angles that start at the first orientation, and Saved is set.
''' Orientations_Manual_List reads and replaces the same collection as plain Doubles.
''' </summary>
<Serializable>
Public Class ClsStiffVerAutoButton
    Inherits WPFNotificationsBase
    Implements IUserInput

    Public Property Orientations_Manual As New ClsVerStiffManualOrientation_Collection
    Public Property Saved As Boolean = False

    Public ReadOnly Property AutoButton As String
        Get
            Return "Auto Generate"
        End Get
    End Property
    Property AutoButtonUI As UIButton = New UIButton(Me, NameOf(AutoButton), "Auto", "Click Button to launch a form which automatically generates a set of orientations based upon stiffeners being evenly distributed around circumference.  This could be used to quickly generate a set of orientations, and then manually adjust those orientations as needed.  This option does not have to be used, the user can instead enter the orientations completely manually.", NameOf(AutoButtonUI)) With {.Description = "Click to Automatically Generate Orientations", .ClickMethod = AddressOf AutoGenerateForm}

    'Methods
    Sub AutoGenerateForm()
        ' The dialog is seeded from the current list: the first entry's angle and the entry count,
        ' or 0 and 4 when the list is empty.
        Dim Form As New ClsStiffVerAutoGenerator With {.OrienFirst = If(Orientations_Manual.Count > 0, Orientations_Manual(0).Orientation, 0.0), .Qty = If(Orientations_Manual.Count > 0, Orientations_Manual.Count, 4)}

        If WPFUserInput.Edit(Form, "Auto Generate Vertical Stiffener") = True Then
            Saved = True
            Orientations_Manual.Clear()

            ' Example: OrienFirst 10 and Qty 4 give an increment of 90, producing 10, 100, 190 and
            ' 280. With Qty 0 the Double division gives infinity without an error, the loop runs
            ' zero times, and the list is left empty.
            Dim increment As Double = 360.0 / Form.Qty
            For i As Integer = 0 To Form.Qty - 1
                Orientations_Manual.Add(New ClsVerStiffManualOrientation With {.Orientation = Form.OrienFirst + i * increment})
            Next
        End If
    End Sub

    Public ReadOnly Property UserInput As IEnumerable(Of IEntry) Implements IUserInput.UserInput
        Get
            Return {AutoButtonUI}
        End Get
    End Property

    Public ReadOnly Property Help(Optional TOCLevel As Integer = 0, Optional HeaderTextHorizontalAlignment As System.Windows.HorizontalAlignment = System.Windows.HorizontalAlignment.Center) As ClsOutput_Collection Implements IUserInput.Help
        Get
            ' Help is built from a new default instance, not from this object's current entries.
            Return HelpBuilders.HelpBuilder.Standard(New ClsStiffVerAutoButton(), "Auto Generate Vertical Stiffeners", "Auto Generate Vertical Stiffeners", "", "Auto Generate Vertical Stiffeners", Nothing, TOCLevel, HeaderTextHorizontalAlignment)
        End Get
    End Property

    Property Orientations_Manual_List As List(Of Double)
        Get
            ' ToList returns a new list, so changing it does not change the collection. The result
            ' must be assigned back through the setter.
            Return Orientations_Manual.Select(Function(stiffManualOrientation) stiffManualOrientation.Orientation).ToList
        End Get
        Set(value As List(Of Double))
            ' The setter replaces every entry. Each value becomes a new orientation item, which
            ' validates itself when its Orientation is assigned.
            Orientations_Manual.Clear()

            For Each orientation In value
                Orientations_Manual.Add(New ClsVerStiffManualOrientation With {.Orientation = orientation})
            Next
        End Set
    End Property
End Class
