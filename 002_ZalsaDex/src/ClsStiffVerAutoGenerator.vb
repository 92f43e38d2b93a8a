' Holds the inputs of the auto-generate dialog: the angle of the first stiffener and how many
' stiffeners to spread evenly around the circumference. Each property re-runs Validate whenever it
' is set, and each one is shown through its own UI entry. After the user accepts the dialog,
' ClsStiffVerAutoButton reads OrienFirst and Qty to build the orientation list.
Imports System.ComponentModel
Imports ZalsaDex.HelpBuilders
<Serializable>
Public Class ClsStiffVerAutoGenerator
    Inherits WPFNotificationsBase
    Implements IUserInput

    Private _OrienFirst As Double = 0.0
    Public Property OrienFirst As Double
        Get
            Return _OrienFirst
        End Get
        Set(ByVal value As Double)
            _OrienFirst = value
            ' Validation runs on every assignment, so object-initializer values are checked as
            ' soon as they are set.
            Validate()
        End Set
    End Property
    Property Generator_OrienFirstUI As UIEntry = New UIEntry(Me, NameOf(OrienFirst), PublicConst.UITypes.DoubleU, PublicUnits.Unit.Angular.Degrees.Places2, NameOf(OrienFirst), "Enter the orientation in degrees of the first stiffener.  The orientation is usually zero, but if you are trying to miss an obstruction (Nozzle,  breach,  etc..) then you may use a value that is non-zero to shift the stiffener arrangements around the circumference.", NameOf(Generator_OrienFirstUI)) With {.Description = "Orientation of First Stiffener"}

    ''' <summary>
    ''' The value is stored as a Double, but the setter only accepts an Integer, so the stored value
    ''' is always whole and CInt in the getter returns it unchanged.
    ''' </summary>
    Private _Qty As Double = 4
    Public Property Qty As Integer
        Get
            Return CInt(_Qty)
        End Get
        Set(ByVal value As Integer)
            _Qty = value
            Validate()
        End Set
    End Property
    Property Generator_QtyUI As UIEntry = New UIEntry(Me, NameOf(Qty), PublicConst.UITypes.IntegerU, PublicUnits.Unit.Integer, "Quantity", "Enter the quantity of stiffening rings that will be placed around the circumference.  The stiffeners will be assumed to be evenly spaced.", NameOf(Generator_QtyUI)) With {.Description = "Quantity of Stiffeners"}

    Public ReadOnly Property UserInput As IEnumerable(Of IEntry) Implements IUserInput.UserInput
        Get
            Return {Generator_OrienFirstUI, Generator_QtyUI}
        End Get
    End Property

    Public ReadOnly Property Help(Optional TOCLevel As Integer = 0, Optional HeaderTextHorizontalAlignment As System.Windows.HorizontalAlignment = System.Windows.HorizontalAlignment.Center) As ClsOutput_Collection Implements IUserInput.Help
        Get
            ' Unlike the button's help, this help is built from this instance's own entries.
            Return HelpBuilders.HelpBuilder.Standard(UserInput, "Vertical Stiffener Auto Generator", "Vertical Stiffener Auto Generator", "", "This is a small tool to automatically generate the orientations assuming uniformly spaced vertical stiffeners around the circumference.  If you desire something different, then we recommend generating the evenly spaced stiffeners on this screen, and the manually make adjustments on the previous screen.", Nothing, TOCLevel, HeaderTextHorizontalAlignment)
        End Get
    End Property

    Public Overrides Sub Validate()
        Dim Location As String = "Auto-Generate Vertical Stiffener"

        ' OrienFirst is checked only against an upper limit of 360 degrees. No lower bound is
        ' applied here.
        ValueMeets(NameOf(OrienFirst), OrienFirst, "<=", 360.0, PublicUnits.Unit.Angular.Degrees.Places2, Location, "", True, False, 0.01)

        ' Qty uses the same 360 upper limit but is checked as a unitless value, and its flag
        ' arguments differ from the OrienFirst check.
        ValueMeets(NameOf(Qty), Qty, "<=", 360.0, PublicUnits.Unit.None.Places4, Location, "", True, True, 0.01)
    End Sub

End Class
