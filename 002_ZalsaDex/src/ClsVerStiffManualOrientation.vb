' Holds one stiffener's angular position, edited through a single UI entry. Each assignment
' validates the angle against a half-open range of 0 to 360 degrees and then calls ValidateParent.
Imports System.ComponentModel

<Serializable>
Public Class ClsVerStiffManualOrientation
    Inherits WPFNotificationsBase
    Implements IUserInput

    Private _Orientation As Double
    Public Property Orientation As Double
        Get
            Return _Orientation
        End Get
        Set(ByVal value As Double)
            _Orientation = value
            Validate()
        End Set
    End Property
    Property OrientationUI As UIEntry = New UIEntry(Me, NameOf(Orientation), PublicConst.UITypes.DoubleU, PublicUnits.Unit.Angular.Degrees.Places2, NameOf(Orientation), "Enter the orientation of each stiffener.  Values should be between 0 and 360 degrees.", NameOf(OrientationUI)) With {.Description = "Orientation of Stiffener"}

    Public ReadOnly Property UserInput As IEnumerable(Of IEntry) Implements IUserInput.UserInput
        Get
            Return {OrientationUI}
        End Get
    End Property

    Public ReadOnly Property Help(Optional TOCLevel As Integer = 0, Optional HeaderTextHorizontalAlignment As System.Windows.HorizontalAlignment = System.Windows.HorizontalAlignment.Center) As ClsOutput_Collection Implements IUserInput.Help
        Get
            ' Every title argument is empty, so the help consists only of the entry itself.
            Return HelpBuilders.HelpBuilder.Standard(UserInput, "", "", "", "", Nothing, TOCLevel, HeaderTextHorizontalAlignment)
        End Get
    End Property

    Public Overrides Sub Validate()
        Dim Location As String = "Vertical Stiffener Orientation"

        ' The two checks together allow 0 but reject 360, because 360 is the same position as 0 on
        ' the circumference.
        ValueMeets(NameOf(Orientation), Orientation, ">=", 0.0, PublicUnits.Unit.Angular.Degrees.Places2, Location, "", True, False, 0.01)
        ValueMeets(NameOf(Orientation), Orientation, "<", 360.0, PublicUnits.Unit.Angular.Degrees.Places2, Location, "", True, False, 0.01)

        ' The parent is validated only after this item's own range checks have run.
        ValidateParent()
    End Sub

End Class
