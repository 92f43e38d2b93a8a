Imports System.Windows
Imports ZalsaDex.HelpBuilders
Imports ZalsaDex.General

''' <summary>
''' One run of helical strakes (three starts, 120° apart) over an elevation range. Its weight and
''' wind area count only while helical strakes are the selected vortex device.
''' </summary>
<Serializable> Public Class ClsStrake
    Inherits StackAttachRangeDouble
    Implements IUserInput,
               ValretroFileIO.IFileIO

    ''' <summary>
    ''' Number of strake starts around the stack.
    ''' </summary>
    Private Const Starts As Integer = 3

    Public Function IsStrake() As Boolean
        Return GlobalValretroStack.StackSys.DampCriteria.Vortex_Device = "Helical Strakes"
    End Function

    Public Overrides ReadOnly Property StackAttachLoadType As String
        Get
            Return "Uniform"
        End Get
    End Property

    Public Overrides Property TopElevUI As UIEntry

    Public Overrides Property BotElevUI As UIEntry

    Public Overrides Function List_Elev() As IEnumerable(Of Double)
        Return If(IsStrake(), New Double() {TopElev, ElevBot}, New Double() {})
    End Function

    ''' <summary>
    ''' Shape (drag) factor of the cylinder in the straked region; it replaces the cylinder factor
    ''' there when it is the larger.
    ''' </summary>
    Public Property Shape As Units.Dimensionless

    Public Property Thick As Units.Length

    ''' <summary>
    ''' Radial depth of a strake, from the stack surface (plus any stand-off) to its outer edge.
    ''' </summary>
    Public Property Width As Units.Length

    ''' <summary>
    ''' Height of one full helical turn of a strake.
    ''' </summary>
    Public Property Pitch As Units.Length

    Public Property StandOff As Units.Length

    ''' <summary>
    ''' Steel weight per foot of height: three strips of Width•Thick running along a helix whose
    ''' length per unit height is √(1 + (π•Dm/Pitch)²), Dm being the diameter at mid-width of the
    ''' strake. Example: OD 6 ft, width 0.6 ft, thickness 0.25 in, pitch 30 ft, no stand-off gives
    ''' Dm = 6.6 ft, a helix factor of 1.22 and 3•0.6•(0.25/12)•1.22•490 = 22.3 lb/ft.
    ''' </summary>
    Public Overrides Property WtUniformValue As Double
        Get
            If Pitch.Feet.Value.IsZero() Then Return 0.0
            Dim Dm As Double = FindOD(Elevation).Feet + 2 * StandOff.Feet + Width.Feet
            Dim Helix As Double = Math.Sqrt(1 + (Math.PI * Dm / Pitch.Feet) ^ 2)
            Return Starts * Width.Feet * Thick.Feet * Helix * 490
        End Get
        Set(value As Double)
        End Set
    End Property

    Public Overrides ReadOnly Property UIEntries As IEnumerable(Of IEntry)
        Get
            Return New IEntry() {TopElevUI, BotElevUI, Shape, Thick, Width, Pitch, StandOff}
        End Get
    End Property

    Public Overrides ReadOnly Property Help(Optional TOCLevel As Integer = 0, Optional HeaderTextHorizontalAlignment As HorizontalAlignment = HorizontalAlignment.Center) As ClsOutput_Collection
        Get
            Dim HelpText As New ClsOutput_Collection
            HelpText.AddLine("Helical strakes are continuous helical fins welded around the top of the stack, which break up the vortex shedding pattern.  They are normally three starts 120° apart, cover at least the top 1/3 of the stack, with a width of about 0.1•Diameter and a pitch of about 5•Diameter.  In the straked region the strakes raise the shape factor of the stack.", Nothing, HorizontalAlignment.Left, 12, HTMLFontStyle.Regular)
            Return HelpBuilder.Standard(UIEntries, "Helical Strakes", "Helical Strakes", "", "", HelpText.[With](), TOCLevel, HeaderTextHorizontalAlignment)
        End Get
    End Property

    Public Overrides Sub Validate()
        If DisableValidation Then Return
        DisableValidation = True
        ClearErrorsAll()
        If IsStrake() Then
            ValidationElevationRange("ElevTop", TopElev, "ElevBot", ElevBot, Header)
            Width.Inches.ValueMeets(">", 0, "", True, False, 0.01)
            Thick.Inches.ValueMeets(">", 0, "", True, False, 0.01)
            Pitch.Feet.ValueMeets(">", 0, "", True, False, 0.01)
            Shape.Places3.ValueMeets(">", 0, "", True, False, 0.01)
        End If
        DisableValidation = False
    End Sub

    Public Sub New()

        TopElevUI = New UIEntry(Me, "ElevTop", PublicConst.UITypes.DoubleU, Unit.Elevation.Flex3, "Top Elevation", "Enter the top elevation of the strakes, normally the top of the stack.", NameOf(TopElevUI)) With {
            .Description = "Top of Strakes Elevation"
        }

        BotElevUI = New UIEntry(Me, "ElevBot", PublicConst.UITypes.DoubleU, Unit.Elevation.Flex3, "Bottom Elevation", "Enter the bottom elevation of the strakes.  The strakes should cover at least the top 1/3 of the stack.", NameOf(BotElevUI)) With {
            .Description = "Bottom of Strakes Elevation"
        }

        Shape = New Units.Dimensionless(Me, "Shape Factor", "Shape Factor of Straked Cylinder", "Shape factor (force coefficient) of the stack in the region with strakes.  It is used in place of the cylinder shape factor where it is larger.", PublicConst.Sign.UnSigned, NameOf(Shape))
        Thick = New Units.Length(Me, "Thickness", "Strake Plate Thickness", "Thickness of the strake plates.", PublicConst.Sign.UnSigned, NameOf(Thick))
        Width = New Units.Length(Me, "Width", "Radial Width of Strake", "Radial width (depth) of the strakes, generally 0.1•Diameter.", PublicConst.Sign.UnSigned, NameOf(Width)) With {
            .SetDefaultFeetMeters = True
        }
        Pitch = New Units.Length(Me, "Pitch", "Pitch of Helix", "Height of one full turn of a strake, generally 5•Diameter.", PublicConst.Sign.UnSigned, NameOf(Pitch)) With {
            .SetDefaultFeetMeters = True
        }
        StandOff = New Units.Length(Me, "Stand Off", "Stand Off from Shell", "Radial gap between the stack shell and the inner edge of the strakes (0 when welded to the shell).", PublicConst.Sign.UnSigned, NameOf(StandOff))

        Shape.Places3.Value = 1.2
        Thick.Inches.Value = 0.25

        Header = "Helical Strakes"
        ValidationClass.SetAll(Me, False)

    End Sub

    ''' <summary>
    ''' Keys are the prefix plus Bot, Top, Shape, Thick, Width, Pitch and StandOff; lengths are in
    ''' inches except Pitch in feet.
    ''' </summary>
    Public Overrides Sub FileIO(prefix As String)
        LineIO($"{prefix}Bot", ElevBot, 0.0)
        LineIO($"{prefix}Top", TopElev, 0.0)
        Shape.Places3.LineIO($"{prefix}Shape", 1.2)
        Thick.Inches.LineIO($"{prefix}Thick", 0.25)
        Width.Inches.LineIO($"{prefix}Width", 0.0)
        Pitch.Feet.LineIO($"{prefix}Pitch", 0.0)
        StandOff.Inches.LineIO($"{prefix}StandOff", 0.0)
    End Sub

    ''' <summary>
    ''' Under BS 6399 the strakes are wind area in the 'Attachment' category: twice the width times
    ''' the strake shape factor on every element they cover. Other codes carry the strakes through
    ''' the riser shape factor instead.
    ''' </summary>
    Public Overrides Sub UpdateWindArea()
        If IsStrake() AndAlso GlobalValretroStack.StackSys?.Codes.Code_Wind = "Code_Wind_BS6399" Then
            RiserElems.ForEach(Sub(x As ClsRisElem) x.WindAreas.Attach += 2 * Width.Feet * Shape.Places3)
        End If
    End Sub

End Class
