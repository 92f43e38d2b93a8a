' Holds one manually entered riser shape factor and the elevation from which it applies, and
' exposes both as UI entries. Every setter reruns Validate, which checks the pair only when the
' grandparent's Override_Riser flag is set, and then asks the parent to revalidate. When the item
' is first in its parent, its elevation is pinned to the global stack height and its elevation
' entry is disabled.
Imports System.ComponentModel
Imports System.Windows

<Serializable>
Public Class ClsShapeFactorManual
    Inherits WPFNotificationsBase
    Implements IUserInput, IElevation

    Private _Elevation As Double
    Private _RiserShapeFactor As Double

    Public ReadOnly Property ElevationEnable As Boolean
        Get
            ' False for the item at index 0 of its parent, whose elevation the getter below
            ' replaces with the stack height.
            Return Not (Parent?.IndexOf(Me) = 0)
        End Get
    End Property

    Public Property Elevation As Double Implements IElevation.Elevation
        Get
            ' The first item always reads as the global stack height, and the read also overwrites
            ' the stored value, so any value set on that item is lost on the next read.
            If Me.IsFirstItem Then _Elevation = ElevationHelper.StackHtGlobal
            Return _Elevation
        End Get
        Set(Value As Double)
            _Elevation = Value
            Validate()
        End Set
    End Property
    Public Property ElevationUI As UIEntry

    Public Property RiserShapeFactor As Double
        Get
            Return _RiserShapeFactor
        End Get
        Set(Value As Double)
            _RiserShapeFactor = Value
            Validate()
        End Set
    End Property
    Public Property RiserShapeFactorUI As UIEntry

    Public ReadOnly Property UserInput As IEnumerable(Of IEntry) Implements IUserInput.UserInput
        Get
            ' Entries are returned in this order: elevation, then factor.
            Return {ElevationUI, RiserShapeFactorUI}
        End Get
    End Property
    Public ReadOnly Property Help(Optional TOCLevel As Integer = Nothing, Optional HeaderTextHorizontalAlignment As HorizontalAlignment = HorizontalAlignment.Center) As ClsOutput_Collection Implements IUserInput.Help
        Get
            ' Help is built from a new default instance, so it does not show this item's values.
            Return HelpBuilders.HelpBuilder.Standard(New ClsShapeFactorManual, "Shape Factor Inputs", "Shape Factor Inputs", "", "", Nothing, TOCLevel, HeaderTextHorizontalAlignment)
        End Get
    End Property
    Public Overrides Sub Validate()
        ' Errors are cleared first, so an item ends with no errors when the override flag is off
        ' or either parent is missing.
        ClearErrorsAll()
        Header = "Shape Factor"

        If Me.Parent?.Parent?.Override_Riser.Value Then
            ValidateElevation("Elevation", Elevation, Header)
            ' The factor must lie between 0 and 9.0E+99, and the second pair, 0.7 to 1.4, matches
            ' the typical round and straked values given in the entry's help text.
            AcceptableRange("RiserShapeFactor", RiserShapeFactor, 0, 9.0E+99, 0.7, 1.4, Unit.None.Places2, Header, ">=", "<=", ">=", "<=")
            RaisePropertyChanged("ElevationEnable")
            ' Revalidating the parent lets the collection recheck elevation order after a single
            ' item changes.
            ValidateParent()
        End If
    End Sub

    Sub New()
        ElevationUI = New UIEntry(Me, "Elevation", UITypes.DoubleU, Unit.Elevation.Flex3, "Elevation", "The shape factor entered will be used from this elevation down to the next elevation that is specified, or to the bottom of the stack if no elevation is specified below this elevation.", "ElevationUI") With {.Description = "", .SetEnable = Function(x As ClsShapeFactorManual) Not (x.Parent?.IndexOf(Me) = 0)}
        RiserShapeFactorUI = New UIEntry(Me, "RiserShapeFactor", UITypes.DoubleU, Unit.None.Places4, "Riser Shape Factor", "Specify the shape factor for the riser.  A typical value would be 0.7 for a round cylinder, but this value varies between codes.  If the cylinder has helical strakes then it would typically be 1.4.", "RiserShapeFactorUI") With {.Description = ""}

        ' Seeds the elevation with the global stack height. The setter runs Validate, which checks
        ' nothing until the item's grandparent has the override flag set.
        Elevation = ElevationHelper.StackHtGlobal
    End Sub
    Sub New(Elev As Double, Fac As Double)
        ElevationUI = New UIEntry(Me, "Elevation", UITypes.DoubleU, Unit.Elevation.Flex3, "Elevation", "The shape factor entered will be used from this elevation down to the next elevation that is specified, or to the bottom of the stack if no elevation is specified below this elevation.", "ElevationUI") With {.Description = "", .SetEnable = Function(x As ClsShapeFactorManual) Not (x.Parent?.IndexOf(Me) = 0)}
        RiserShapeFactorUI = New UIEntry(Me, "RiserShapeFactor", UITypes.DoubleU, Unit.None.Places4, "Riser Shape Factor", "Specify the shape factor for the riser.  A typical value would be 0.7 for a round cylinder, but this value varies between codes.  If the cylinder has helical strakes then it would typically be 1.4.", "RiserShapeFactorUI") With {.Description = ""}

        ' Each assignment goes through its setter, so Validate runs once per value. The
        ' collection's file reader builds items through this constructor.
        Elevation = Elev
        RiserShapeFactor = Fac
    End Sub
End Class
