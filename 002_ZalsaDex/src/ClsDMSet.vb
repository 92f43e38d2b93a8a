' Holds one set of deadmen as an ordered collection and keeps its size in step with GuysPerSet,
' adding copies of the last deadman or trimming from the end. When the count changes,
' UpdateSymmetrical spaces the deadmen evenly around 360 degrees. The Elevations, Radiuses,
' Orientations and SpringsText properties join per-deadman values into comma-separated text for
' the grid columns. Validate clears errors, checks that orientations ascend, raises change notices
' and then validates the parent. FileIO reads or writes the items and the shared springs, then
' revalidates.
Imports PLUSMaterials.PublicEnums
Imports PLUSMaterials
Imports System.Windows.Media

<Serializable()>
Public Class ClsDMSet
    Inherits WPFNotificationsCollectionBaseRiser(Of ClsDeadman)
    Implements IUserInputs
    Implements IUserInput
    Implements ValretroFileIO.IFileIO

#Region "Properties"
    ''' <summary>
    ''' Returns the Label for this set - Ex. Set #n
    ''' </summary>
    Public Property Label As String
        Get
            ' The label comes from the set's position in Parent, so the third set (index 2) shows
            ' "Set 3".
            Return $"Set {Parent.indexof(Me) + 1}"
        End Get
        Set(value As String)
            ' The value passed in is not stored; setting only tells the UI to re-read the computed
            ' label.
            RaisePropertyChanged(NameOf(Label))
        End Set
    End Property
    Public Property LabelUI As New UIString(Me, "Label", "Set #", "Deadman Set Number.", "LabelUI") With {.SetEnable = Function(x As ClsDMSet) False, .HeaderColor = Brushes.Aquamarine}
    Private _guysPerSet As Integer = 0
    Public Property GuysPerSet As Integer
        Get
            ' Zero means unset and is replaced by 3, so assigning 0 and then reading returns 3.
            If _guysPerSet = 0 Then _guysPerSet = 3
            Return _guysPerSet
        End Get
        Set(value As Integer)
            ' The count is taken before the field changes so the setter can tell whether to grow
            ' or shrink. An empty set stays empty; MakeNewSymmetrical is what fills it.
            Dim itemCount = Me.Count
            _guysPerSet = value
            If itemCount = 0 Then
            ElseIf itemCount < _guysPerSet Then
                Dim lastDeadman = Me(itemCount - 1)
                For i = 1 To _guysPerSet - itemCount
                    ' Each added deadman copies the last one's values. UpdateSymmetrical then
                    ' overwrites elevation, radius and orientation from the first item.
                    Dim newDeadman = New ClsDeadman With {.Elevation = lastDeadman.Elevation, .Radius = lastDeadman.Elevation, .Orientation = lastDeadman.Orientation}
                    Add(newDeadman)
                    ' This runs once per added item, and each pass re-spaces using the current
                    ' Count. Only the final pass, at the full count, decides the result.
                    UpdateSymmetrical()
                Next
            ElseIf itemCount > _guysPerSet Then
                For i = 1 To itemCount - _guysPerSet
                    ' Trimming always removes from the end: going from 5 to 3 removes indices 4
                    ' and then 3, keeping the first deadman that UpdateSymmetrical copies from.
                    RemoveAt(Me.Count - 1)
                Next
                UpdateSymmetrical()
            End If
            ' The joined columns depend on the item count, so each one is refreshed along with the
            ' count.
            RaisePropertyChanged(NameOf(GuysPerSet))
            RaisePropertyChanged(NameOf(Elevations))
            RaisePropertyChanged(NameOf(Radiuses))
            RaisePropertyChanged(NameOf(Orientations))
        End Set
    End Property
    Public Property GuysPerSetUI As New UIEntry(Me, "GuysPerSet", PublicConst.UITypes.SingleU, PublicUnits.Unit.Integer, $"Deadmen{System.Environment.NewLine}Per{System.Environment.NewLine}Set", "Guys Per Set", "GuysPerSetUI") With {.SetEnable = Function(x As ClsDMSet) False, .HeaderColor = Brushes.Beige}
    Public Property Symmetrical As New Units.Boolean(Me, "Symmetrical", "Symmetrical", "", "Symmetrical") With {.SetEnable = Function(x As ClsDMSet) False, .HeaderColor = Brushes.Beige}
    Private Const Separator As String = ", "
    Public ReadOnly Property Elevations As String
        Get
            ' The global elevation adjustment is added only for display, because each deadman's
            ' Elevation is stored in its own coordinate system.
            Return String.Join(Separator, Me.Select(Function(x) PublicUnits.Unit.Length.Ft_m_Flex.SendStrToForm(x.Elevation + GlobalVars.RefElevs.Elev_Adj(), False, False)))
        End Get
    End Property
    Public Property ElevationUI As New UIEntry(Me, "Elevations", PublicConst.UITypes.StringCenter, PublicUnits.Unit.String, "Elevations", "List of Deadmen Elevations", "ElevationUI") With {.HeaderColor = Brushes.DarkSalmon}
    Public ReadOnly Property Radiuses As String
        Get
            Return String.Join(Separator, Me.Select(Function(x) PublicUnits.Unit.Length.Ft_m_Flex.SendStrToForm(x.Radius, False, False)))
        End Get
    End Property
    Public Property RadiusUI As New UIEntry(Me, "Radiuses", PublicConst.UITypes.StringCenter, PublicUnits.Unit.String, "Radiuses", "List of Deadmen Radiuses", "RadiusUI") With {.HeaderColor = Brushes.DarkSalmon}
    Public ReadOnly Property Orientations As String
        Get
            ' Orientations are joined with default number formatting and no unit conversion.
            Return String.Join(Separator, Me.Select(Function(x) x.Orientation))
        End Get
    End Property
    Public Property OrientationUI As New UIEntry(Me, "Orientations", PublicConst.UITypes.StringCenter, PublicUnits.Unit.String, "Orientations", "List of Deadmen Orientations", "OrientationUI") With {.HeaderColor = Brushes.DarkSalmon}
    Public Property Springs As New ClsSupportSpring With {
        .Parent = Me,
        .SupportType = "Deadman Spring(s)"
        }
    Public ReadOnly Property SpringsText As String
        Get
            ' When Symmetrical is on, each deadman's Springs returns this set's Springs, so every
            ' entry in the list shows the same text.
            Return String.Join(Separator, Me.Select(Function(x) x.Springs.ButtonTextShort))
        End Get
    End Property
    Public Property SpringsUI As New UIEntry(Me, "SpringsText", PublicConst.UITypes.StringCenter, PublicUnits.Unit.String, "Springs", $"List of Spring Types.{vbCrLf}{vbCrLf}{GlobalValretroStack.ValretroStackUltimateNote}", "SpringsUI") With {.HeaderColor = Brushes.DarkSalmon}
    Public Property DeadMenBtn As String = "Edit"
    Public Sub DeadMenBtnClick()
        ' After the edit dialog closes, the set is revalidated and the columns are refreshed so
        ' they match the edited deadmen.
        WPFDeadMen.Edit(Me)
        Validate()
        RaisePropertyChanged(NameOf(Elevations))
        RaisePropertyChanged(NameOf(Radiuses))
        RaisePropertyChanged(NameOf(Orientations))
        RaisePropertyChanged(NameOf(SpringsText))
    End Sub
    Public Property DeadMenBtnUI As New UIButton(Me, NameOf(DeadMenBtn), "Customize", "Enter the Deadmen settings which are used for the guy wire design and dimensional checks.", "DeadMenBtnUI") With {
        .Description = "Specify Deadmen Settings ",
        .ClickMethod = AddressOf DeadMenBtnClick,
        .HeaderColor = Brushes.DarkSalmon
    }
#End Region 'Properties

#Region "Methods"
    Public Sub New()
        Header = "Deadmen Sets"
    End Sub
    Public Overrides Sub Validate()
        ' Old errors are cleared first so that only the problems found in this pass remain.
        ClearErrorsAll()
        'Make sure that the deadmen orientations are in ascending order
        ElevationHelper.ValidateListNext(Me, "Orientation", AddressOf Validate2Items)

        'Update the symmetrical checkbox and the list columns
        Symmetrical.RaisePropertyChanged()
        RaisePropertyChanged(NameOf(Elevations))
        RaisePropertyChanged(NameOf(Radiuses))
        RaisePropertyChanged(NameOf(Orientations))
        RaisePropertyChanged(NameOf(SpringsText))
        IEntryHelper.RaisePropertyChangedAll(Me)
        RaisePropertyChanged(NameOf(SaveEnabled))
        RaisePropertyChanged(NameOf(SaveToolTips))
        ' The parent is validated last so it sees this set's errors.
        ValidateParent
    End Sub
    Private Sub Validate2Items(Current As ClsDeadman, Other As ClsDeadman, propertyName As String)
        ' The error is attached to Other. For example, Current 120 and Other 90 flags Other, and
        ' equal orientations are flagged too.
        If Current.Orientation >= Other.Orientation Then Other.AddCollectionError(propertyName, "Orientations must be in ascending order.", Severity.Error)
    End Sub

    Public ReadOnly Property UserInput As IEnumerable(Of IEntry) Implements IUserInput.UserInput
        Get
            Return {LabelUI, GuysPerSetUI, Symmetrical, DeadMenBtnUI, ElevationUI, RadiusUI, OrientationUI, SpringsUI}
        End Get
    End Property

    Public ReadOnly Property Help(Optional TOCLevel As Integer = 0, Optional HeaderTextHorizontalAlignment As System.Windows.HorizontalAlignment = System.Windows.HorizontalAlignment.Center) As ClsOutput_Collection Implements IUserInput.Help
        Get
            Return HelpBuilders.HelpBuilder.Standard(UserInput, "Deadmen Set", "Deadmen Set", "", "A Deadmen Set is defined as one complete set of deadman at every orientation to connect to the guy wire set.  For exmaple, if there are 2 sets of guy wires and each connects to a different deadman, then there would be 2 sets of deadmen as well. ", Nothing, TOCLevel, HeaderTextHorizontalAlignment)
        End Get
    End Property
    Public Function IsSpring() As Boolean
        Return Springs.IsAnySpring
    End Function

    ''' <summary>
    ''' Call this to add one deadman for each guy in the set and space them evenly, this will update orientation, elevation and radius
    ''' </summary>
    Public Sub MakeNewSymmetrical()
        ' New deadmen are appended to any existing items, so calling this on a non-empty set
        ' leaves more than GuysPerSet items.
        For i = 1 To GuysPerSet
            Add(New ClsDeadman())
        Next
        UpdateSymmetrical()
    End Sub

    ''' <summary>
    ''' Update all the values such that parameters are symmetrical, done as the spacing between the individual deadmen (orientation) has changed.  Elevation and radius are all set to equal the first value in the collection
    ''' </summary>
    Public Sub UpdateSymmetrical()
        ' An empty set is skipped, which also avoids dividing by a zero Count below.
        If Me.HasItems Then
            Dim Elev = First.Elevation
            ' A radius that is not positive falls back to 75% of RiserHt.
            Dim Rad = If(First.Radius > 0, First.Radius, RiserHt * 0.75)
            ' Example: 3 deadmen with the first at 30 degrees get 30, 150 and 270. Values are not
            ' wrapped, so a first orientation of 300 gives 300, 420 and 540.
            Dim spacing = 360.0 / Count
            Dim orien = First.Orientation
            For Each dm In Me
                dm.Elevation = Elev
                dm.Radius = Rad
                dm.Orientation = orien
                orien += spacing
            Next
        End If
    End Sub

    Public Sub FileIO(prefix As String) Implements ValretroFileIO.IFileIO.FileIO
        ' The prefix is extended so the deadman entries get their own names in the file, and the
        ' same extended prefix is passed on to the springs.
        prefix &= "Deadman_"
        ValretroFileIO.FileIOCollection(Me, prefix, "Count", "_", 0)
        Springs.FileIO(prefix)
        ' Validating after the read or write refreshes the errors and the joined columns from the
        ' loaded values.
        Validate()
    End Sub

#End Region 'Methods

End Class
