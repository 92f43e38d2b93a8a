' Holds an attachment plate's length, width and thickness as unit-aware length entries and offers
' them as user input, a help section and a size description. Validate requires the plate to be
' longer than LugLength, wider than LugWidth and thicker than zero; the class never sets the two
' lug sizes itself. FileIO reads or writes the three values under keys prefixed "AttachPlate.".
Imports ZalsaDex.Units
Imports ZalsaDex.PublicConst
Imports ZalsaDex.PublicUnits
Imports ZalsaDex

<System.Serializable()>
Public Class ClsAttachPlate
    Inherits WPFNotificationsBase
    Implements IUserInput

    ''' <summary>
    ''' A lug size of zero or less leaves the matching plate dimension only needing to be above
    ''' zero.
    ''' </summary>
    Public Property LugLength As Double = 0
    Public Property LugWidth As Double = 0
    Public Property Wa As New Units.Length(Me, Html.Subscript("W", "a"), "Width of Attachment Plate", "Width of the attachment plate where the width is in the direction of the stiffeners. This is used for graphical purposes only, no calculations are performed on the attachment plate.", Sign.Positive, "Wa")
    Public Property La As New Units.Length(Me, Html.Subscript("L", "a"), "Length of Attachment Plate", "Length of the attachment plate where the length is in the direction of the lug. This is used for graphical purposes only, no calculations are performed on the attachment plate.", Sign.Positive, "La")
    Public Property Ta As New Units.Length(Me, Html.Subscript("T", "a"), "Thickness of Attachment Plate", "Thickness of the attachment plate. This is used for graphical purposes only, no calculations are performed on the attachment plate.", Sign.Positive, "Ta")

    Public ReadOnly Property Description As String
        Get
            ' Each dimension is formatted from its inch value, in the order length, width,
            ' thickness.
            Return String.Format("{0}  x {1} x {2}",
                                  Unit.Length.In_mm_Flex.SendStrToForm(La.Inches.Value, True, False),
                                  Unit.Length.In_mm_Flex.SendStrToForm(Wa.Inches.Value, True, False),
                                  Unit.Length.In_mm_Flex.SendStrToForm(Ta.Inches.Value, True, False))
        End Get
    End Property

    Public ReadOnly Property UserInput As IEnumerable(Of IEntry) Implements IUserInput.UserInput
        Get
            ' Help is built from this list, so this order also sets the order of the help entries.
            Return {La, Wa, Ta}
        End Get
    End Property

    Public Overridable ReadOnly Property Help(Optional TOCLevel As Integer = 0, Optional HeaderTextHorizontalAlignment As System.Windows.HorizontalAlignment = System.Windows.HorizontalAlignment.Center) As ClsOutput_Collection Implements IUserInput.Help
        Get
            Return HelpBuilders.HelpBuilder.Standard(UserInput, "Plate Attachment", "Plate Attachment", "", "", Nothing, TOCLevel, HeaderTextHorizontalAlignment)
        End Get
    End Property

    Public Overrides Sub Validate()
        ' The flag is raised before the checks, so any validation started while they run returns
        ' at once; it is lowered again only after all three checks.
        If DisableValidation Then Return
        DisableValidation = True

        ClearErrorsAll()

        Header = "Cylinder Attachment"

        ' With LugLength 10 the plate length must exceed 10 inches; with a LugLength of zero or
        ' less the bound is 0.
        La.Inches.ValueMeets(">", If(LugLength > 0, LugLength, 0), "", True, False, 0.01)
        Wa.Inches.ValueMeets(">", If(LugWidth > 0, LugWidth, 0), "", True, False, 0.01)
        Ta.Inches.ValueMeets(">", 0, "", True, False, 0.01)

        DisableValidation = False
    End Sub

    Public Overrides Sub FileIO(prefix As String)
        prefix &= "AttachPlate."
        ' The caller's prefix plus this suffix gives keys such as "AttachPlate.La"; the second
        ' argument equals the starting value the constructor sets.
        La.Inches.LineIO(prefix & NameOf(La), 24)
        Wa.Inches.LineIO(prefix & NameOf(Wa), 24)
        Ta.Inches.LineIO(prefix & NameOf(Ta), 0.5)
    End Sub

    Public Sub New()
        La.Inches.Value = 24
        Wa.Inches.Value = 24
        Ta.Inches.Value = 0.5
    End Sub

End Class
