' Holds the three inputs for generating a ladder with rest platforms: top elevation, base
' orientation and maximum platform spacing. Each property setter stores its value and then runs
' Validate on the whole object, so the error list always matches the current inputs. Validate
' checks these values against the global stack height in ElevationHelper. UserInput exposes one
' UIEntry per property, and each entry is tied to its property by name. The constructor builds
' those entries first and only then adjusts the starting values, so any validation those
' adjustments set off runs with the entries already in place.
Imports System.Windows
Imports System.Windows.Media
Imports ZalsaDex.HelpBuilders
Imports ZalsaDex.PublicUnits

<Serializable>
Public Class LadderAndPlatformGenerate
    Inherits WPFNotificationsBaseRiser
    Implements IUserInput


    ''' <summary>
    ''' This initializer reads the global stack height each time an instance is created. For
    ''' example, a stack height of 100 gives a starting elevation of 88. A stack height of zero
    ''' gives -12, which the constructor then raises to 0.
    ''' </summary>
    Private _Elevation As Double = ElevationHelper.StackHtGlobal - 12

    Public Property Elevation As Double
        Get
            Return _Elevation
        End Get
        Set(value As Double)
            _Elevation = value
            ' Every assignment re-runs Validate, including the assignments made inside the
            ' constructor, so errors from an earlier value are replaced rather than left behind.
            Validate()
        End Set
    End Property

    ''' <summary>
    ''' The entry is bound to Elevation through NameOf in the constructor, so renaming the property
    ''' keeps the binding in step.
    ''' </summary>
    Public Property ElevationUI As UIEntry

    Private _Orientation As Double
    Public Property Orientation As Double
        Get
            Return _Orientation
        End Get
        Set(value As Double)
            _Orientation = value
            Validate()
        End Set
    End Property

    Public Property OrientationUI As UIEntry

    Private _Spacing As Double = 30.0

    Public Property Spacing As Double
        Get
            Return _Spacing
        End Get
        Set(value As Double)
            _Spacing = value
            Validate()
        End Set
    End Property

    Public Property SpacingUI As UIEntry

    ''' <summary>
    ''' Validate checks the elevation, caps it against the stack height, keeps the orientation
    ''' within 0 (inclusive) to 360 (exclusive), and limits spacing to the stack height minus 3.5.
    ''' The elevation cap and the spacing limit both apply only when a non-zero stack height has
    ''' been set.
    ''' </summary>
    Public Overrides Sub Validate()

        ' All errors are cleared first, so a problem that has since been corrected does not
        ' linger.
        ClearErrorsAll()

        ' When this flag is set, errors are cleared but no checks run, so the object reports no
        ' errors at all.
        If DisableWPFOnlyValidation Then
            Exit Sub
        End If

        Const GroupName As String = "L&P Auto Generator"

        '********************ELEVATIONS********************
        ValidateElevation("Elevation", Elevation, GroupName)

        '********************ELEVATION AND SPACING********************
        If ElevationHelper.StackHtGlobal.IsNotZero() AndAlso _Elevation > ElevationHelper.StackHtGlobal - 3.5 Then

            ' With a stack height of 100 the limit is 96.5, so an elevation of 97 adds this error
            ' and 96 passes. The limit is formatted into the message in the elevation unit.
            AddError("Elevation",
                     $"The Top Elevation can not be above than the Stack Height minus 3.5 ft / 1.07m ({Unit.Elevation.Flex3.SendStrToForm(ElevationHelper.StackHtGlobal - 3.5, True, True)}).",
                     GroupName)

        End If

        '********************ORIENTATION********************

        ValueMeets("Orientation", Orientation, ">=", 0, Unit.Angular.Degrees.Places2, GroupName, "", True, False, 0.01)
        ' Together with the previous check, this keeps the orientation in the half-open range from
        ' 0 to 360 with a 0.01 tolerance. An input of 360 itself is reported, while 0 is accepted.
        ValueMeets("Orientation", Orientation, "<", 360, Unit.Angular.Degrees.Places2, GroupName, "", False, False, 0.01)

        '********************SPACING********************
        If ElevationHelper.StackHtGlobal.IsNotZero() Then ValueMeets("Spacing", Spacing, "<=", ElevationHelper.StackHtGlobal - 3.5, Unit.Length.Ft_m_3places, GroupName, "", True, False, 0.01)

    End Sub

    Public ReadOnly Property UserInput As IEnumerable(Of IEntry) _
        Implements IUserInput.UserInput
        Get
            ' The entries are returned in a fixed order: elevation, orientation, then spacing.
            Return {ElevationUI, OrientationUI, SpacingUI}
        End Get
    End Property


    Public ReadOnly Property Help(Optional ByVal TOCLevel As Integer = 0,
                                  Optional ByVal HeaderTextHorizontalAlignment As HorizontalAlignment =
                                      HorizontalAlignment.Center) As ClsOutput_Collection _
        Implements IUserInput.Help
        Get

            ' The help content is built from a new ClsPlatform instance, with the same heading
            ' used for both title arguments.
            Return HelpBuilder.Standard(New ClsPlatform, "Ladder and Platform Generator Help",
                                        "Ladder and Platform Generator Help", "", "", Nothing, TOCLevel,
                                        HeaderTextHorizontalAlignment)
        End Get
    End Property


#Region " Ladder and Platform Generate"

    ''' <summary>
    ''' The three UIEntry objects are created before any property is adjusted, and each is bound to
    ''' its property by name with its display unit.
    ''' </summary>
    Public Sub New()

        ElevationUI = New UIEntry(Me, NameOf(Elevation), PublicConst.UITypes.DoubleU, Unit.Elevation.Flex3, "Elevation",
                          "Top Elevation for Ladder",
                          "ElevationUI") With {.HeaderColor = Brushes.Bisque,
                                               .Description = "Top Elevation for Ladder"}

        OrientationUI =
            New UIEntry(Me, NameOf(Orientation), PublicConst.UITypes.DoubleU, Unit.Angular.Degrees.Places2, "Orientation",
                        "This represents the orientation of the Ladder at the Base in the plan view.  The orientation is based upon the centerline of the ladder.",
                        "OrientationUI") With {.HeaderColor = Brushes.Lavender, .Description = "Orientation of Ladder at Base"}

        SpacingUI = New UIEntry(Me, NameOf(Spacing), PublicConst.UITypes.DoubleU,
                                Unit.Length.Ft_m_1place, "Spacing",
                                 "The Maximum Spacing of Rest Platforms.",
                                "SpacingUI") With {.Description = "The Maximum Spacing of Rest Platforms."
                                                   }

        ' This assignment goes through the setter and so runs Validate. It covers the case where
        ' the starting elevation (stack height minus 12) is negative.
        If Elevation < 0 Then
            Elevation = 0
        End If

        ' Metric projects start with a different default spacing. Assigning it through the setter
        ' runs Validate again.
        If UnitsGlobal = "METRIC" Then Spacing = 29.5276

    End Sub

#End Region

End Class
