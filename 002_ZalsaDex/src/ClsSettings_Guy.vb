' Holds the user-editable settings for guy wire hardware checks: pin-to-hole and clevis-jaw
' clearance lengths, an inside clearance, safety factors for ASD and for strength design, extra
' cable length for wire rope clip terminations, and the share of guy weight applied at the lug
' elevation. Length settings live in Units.Length entries, while each numeric setting pairs a
' UIEntry with a backing Double whose setter re-runs Validate. The nine entries are gathered by
' UserInput, which feeds the help text. Validate range-checks values only when an enclosing
' ClsGuySys reports guys, and FileIO moves every value under a prefixed key with a fallback.
Imports System.Windows

<Serializable>
Public Class ClsSettings_Guy
    Inherits WPFNotificationsBaseRiser
    Implements IUserInput

#Region "Properties"
    ''' <summary>
    ''' Each length setting is built with this object as owner, a subscripted symbol, a short label,
    ''' long help text, an unsigned flag and a name matching the property. Code reads and writes it
    ''' through its Inches member.
    ''' </summary>
    Public Property Hole_Min As New Units.Length(Me, HTML.Subscript("D", "min"), "Minimum amount that hole must be larger than pin", "This is the minimum amount of clearance that you would like to have in order to ensure that the pin will fit in the hole.  Recommend a value of approximately 0.125 inch [3 mm]", PublicConst.Sign.UnSigned, "Hole_Min")

    Public Property Hole_Max As New Units.Length(Me, HTML.Subscript("D", "max"), "Maximum amount that hole can be larger than pin", "This is to ensure that the hole is not significantly larger than the pin.  Although it will physically fit, the fit would be loose, and bearing stress on the pin to lug could increase.  Recommend that the hole be no more than about 0.5 inch [12 mm] larger than the pin diameter.", PublicConst.Sign.UnSigned, "Hole_Max")

    Public Property Jaw_Min As New Units.Length(Me, HTML.Subscript("J", "min"), "Minimum amount of clearance between Clevis Jaw and Plate(s)", "This is the minimum amount of clearance that you would like in order to ensure that the clevis jaw will fit over the plate(s).  Recommend that this be at least 0.125 inch [3 mm].", PublicConst.Sign.UnSigned, "Jaw_Min")

    Public Property Jaw_Max As New Units.Length(Me, HTML.Subscript("J", "max"), "Maximum amount of clearance between Clevis Jaw and Plate(s)", "If there is too much clearance then the clevis can slide from side to side and the pin may not bear evenly on the lug plate (s).  This maximum clearance is to minimize the likelihood of that happening.  Recommend 0.5 inch [12 mm].", PublicConst.Sign.UnSigned, "Jaw_Max")

    Public Property Inside_Clearance As New Units.Length(Me, HTML.Subscript("R", "min"), "Minimum clearance between Clevis Crotch and Lug Radius", "This is the minimum inside clearance between the clevis crotch and the lug radius.  Recommend at least 0.25 inch [6 mm] be used.", PublicConst.Sign.UnSigned, "Inside_Clearance")

    ''' <summary>
    ''' The second argument names the Double property this entry is bound to, so "Guy_SF_ASD" ties
    ''' the entry to the property below. The other numeric settings follow the same pattern of a
    ''' UIEntry plus a backing Double.
    ''' </summary>
    Public Property Guy_SF_ASDUI As New UIEntry(Me, "Guy_SF_ASD", PublicConst.UITypes.DoubleU, PublicUnits.Unit.None.Places3, HTML.Subscript("SF", "ASD"), "If an Allowable Stress Design (ASD) is being performed, then this is the safety factor that is going to be used to determine if the guy wires are acceptable.  Please note that any end connection efficiencies that may be applicable are applied, and then the safety factor is checked after those efficiencies have been applied.   Recommend using a value of 3 for ASD design.", "Guy_SF_ASDUI") With {.Description = "Guy Wire Safety Factor fo ASD Design"}

    Public Property Guy_SF_ASD As Double
        Get
            Return _Guy_SF_ASD
        End Get
        Set(ByVal value As Double)
            ' The new factor is stored before any resizing, so anything the auto-sizing reads from
            ' these settings already holds it.
            _Guy_SF_ASD = value
            ' Resizing only happens when the parent is a ClsGuySys. Each guy
            ' set with hardware then has its turnbuckle and stack shackle auto-sized again, since
            ' their selection depends on this safety factor.
            If TypeOf Parent Is ClsGuySys AndAlso Parent?.GuySets IsNot Nothing Then
                For Each mGuy In Parent.GuySets
                    If mGuy.GuyHardware IsNot Nothing Then
                        mGuy.GuyHardware.AutoSizeTurnbuckle()
                        mGuy.GuyHardware.AutoSizeStackShackle()
                    End If
                Next
            End If
            ' Validate runs after the resizing, so the error list reflects the new factor.
            Validate()
        End Set
    End Property
    Private _Guy_SF_ASD As Double

    Public Property Guy_SF_StrengthUI As New UIEntry(Me, "Guy_SF_Strength", PublicConst.UITypes.DoubleU, PublicUnits.Unit.None.Places3, HTML.Subscript("SF", "ult"), "If a Limit States or strength design is being performed, then this is the safety factor that is going to be used to determine if the guy wires are acceptable.  Please note that any end connection efficiencies that may be applicable are applied, and then the safety factor is checked after those efficiencies have been applied.   Recommend using a value of 2 for Strength design.", "Guy_SF_StrengthUI") With {.Description = "Guy Wire Safety Factor fo Strength/Limit States Design"}

    Public Property Guy_SF_Strength As Double
        Get
            Return _Guy_SF_Strength
        End Get
        Set(ByVal value As Double)
            _Guy_SF_Strength = value
            Validate()
        End Set
    End Property
    Private _Guy_SF_Strength As Double

    Public Property Clips_ExtraUI As New UIEntry(Me, "Clips_Extra", PublicConst.UITypes.DoubleU, PublicUnits.Unit.Length.Ft_m_3places, "Extra", "When wire rope clips are used for the end termination of the guy wire then the turn-back is automatically added to the recommended purchase length.  Some designers like to add additional length to the cable in order to ensure that the cable length is adequate.  The length specified is the additional cable that is added to the length to provide additional safety against supplying a cable that may be too short.", "Clips_ExtraUI") With {.Description = "Amount of Extra Cable to be added when Wire Rope Clips Utilized"}

    Public Property Clips_Extra As Double
        Get
            Return _Clips_Extra
        End Get
        Set(ByVal value As Double)
            _Clips_Extra = value
            Validate()
        End Set
    End Property
    Private _Clips_Extra As Double

    Public Property WeightFactorUI As New UIEntry(Me, "WeightFactor", PublicConst.UITypes.DoubleU, PublicUnits.Unit.None.Places2, HTML.Subscript("Wt", "fac"), "The weight factor indicates what portion of the total guy wire and hardware weight is assigned to the guy lug elevation.  If a value of 1 is entered, then 100% of the guy wire/hardware weight is applied at the guy lug elevation for dead load (and lifting analysis) and 0% at the deadman.  If 0.5 is entered, then 50% is applied at the guy lug elevation and 50% at the deadman.  In most situations this factor will be 1, since it is conservative for most analysis to use 100% at the guy lug elevation; however, there are some instances where the dynamic behavior of the stack is important and the weight of the guy wires/hardware leads to unrealistic results because such a large weight is applied at a high elevation on the stack when it may not be an accurate reflection of the true dynamic behavior.", "WeightFactorUI") With {.Description = "Portion of Guy Wire/Hardware Weight applied at Guy Lug Elev"}

    Public Property WeightFactor As Double
        Get
            Return _WeightFactor
        End Get
        Set(ByVal value As Double)
            ' Only the upper end is clamped here, so 1.3 is stored as 1.0. A value below zero is
            ' stored as given and is left for Validate to report.
            If value > 1.0 Then value = 1.0
            _WeightFactor = value
            Validate()
        End Set
    End Property
    Private _WeightFactor As Double

#End Region 'Properties

#Region "Interfaces"

    Public ReadOnly Property UserInput() As IEnumerable(Of IEntry) Implements IUserInput.UserInput
        Get
            ' A new array is built on each read. Help passes this same set to the help builder, so
            ' an entry left out here is also missing from the help.
            Return {Hole_Min, Hole_Max, Jaw_Min, Jaw_Max, Inside_Clearance, Guy_SF_ASDUI, Guy_SF_StrengthUI, Clips_ExtraUI, WeightFactorUI}
        End Get
    End Property

    Public ReadOnly Property Help(Optional TOCLevel As Integer = 0, Optional HeaderTextHorizontalAlignment As HorizontalAlignment = HorizontalAlignment.Center) As ClsOutput_Collection Implements IUserInput.Help
        Get
            Dim oHelp As New ClsOutput_Collection
            ' The help starts with explanatory text and a clearance drawing, added ahead of the
            ' standard help for the entries.
            oHelp.AddLineMulti("When designing the guy wires there are several dimensional checks that need to be performed to ensure that the hardware connects properly to the guy lug.  These maximum and minimum clearance values are specified on this input screen.  Please refer to the drawing below for a visual representation of some of the clearances:", Nothing, HorizontalAlignment.Left, 12, , 105)
            oHelp.AddBlank()
            oHelp.AddImage("Key_Shackle_Clearances", 350)
            oHelp.AddBlank()
            oHelp.AddLineMulti("In addition to dimensional checks, this is also where you may specify the safety factor to be used for the guy wires, as well as the 'Extra' length to be added to cables with Wire Rope Clips.", Nothing, HorizontalAlignment.Left, 12, , 105)
            oHelp.AddBlank()
            ' The custom lines are passed into the standard builder together with UserInput and
            ' the caller's table-of-contents level and header alignment.
            Return HelpBuilders.HelpBuilder.Standard(UserInput, "Guy Wire Settings", "Guy Wire Settings", , , oHelp.With, TOCLevel, HeaderTextHorizontalAlignment)
        End Get
    End Property

#End Region

#Region "Methods/Functions"

    ''' <summary>
    ''' Walks up the parent chain to the nearest ClsGuySys. The result can be Nothing, and Validate
    ''' allows for that.
    ''' </summary>
    Public Function GuySys() As ClsGuySys
        Return Parents.FindParent(Of ClsGuySys)(Me)
    End Function

    Public Overrides Sub Validate()
        ' Earlier messages are cleared first. Every setter calls Validate, so each change
        ' re-checks all the values from scratch.
        ClearErrorsAll()

        Me.Header = "Guy Settings"

        ' If no ClsGuySys is found, the null-conditional makes the comparison Nothing, which If
        ' treats as False. The range checks are then skipped and only the errors are cleared and
        ' the header set.
        If GuySys()?.NumGuys > 0 Then
            ' Two ranges are passed, an outer 0.0 to 1.0 and an inner 0.5 to 1.0, each with its
            ' own comparison operators. The default of 1.0 lies inside both.
            AcceptableRange("WeightFactor", WeightFactor, 0.0, 1.0, 0.5, 1.0, PublicUnits.Unit.None.Places2, Header, ">=", "<=", ">=", "<=")

            ' These limits are in inches whatever the display unit. For example, the default
            ' Hole_Min of 0.125 falls within both 0.02 to 1.0 and 0.0625 to 0.25.
            Hole_Min.Inches.AcceptableRange(0.02, 1.0, 0.0625, 0.25, ">=", "<=", ">=", "<=", True)
            Hole_Max.Inches.AcceptableRange(1 / 16, 2.0, 0.125, 0.5, ">=", "<=", ">=", "<=", True)
            Jaw_Min.Inches.AcceptableRange(0.01, 1.0, 0.0625, 0.25, ">=", "<=", ">=", "<=", True)
            Jaw_Max.Inches.AcceptableRange(1 / 16, 2.0, 0.125, 0.5, ">=", "<=", ">=", "<=", True)
            Inside_Clearance.Inches.AcceptableRange(0.02, 10.0, 0.25, 2.0, ">=", "<=", ">=", "<=", True)

            ' The defaults sit on the lower edge of the inner ranges: 3.0 for ASD and 2.0 for
            ' strength, both checked with ">=".
            AcceptableRange("Guy_SF_ASD", Guy_SF_ASD, 1.0, 100.0, 3.0, 99.0, PublicUnits.Unit.None.Places3, Header, ">=", "<=", ">=", "<=")
            AcceptableRange("Guy_SF_Strength", Guy_SF_Strength, 1.0, 100.0, 2.0, 99.0, PublicUnits.Unit.None.Places3, Header, ">=", "<=", ">=", "<=")

            ' Clips_Extra is a length handled with the feet/metres unit at three places. The
            ' default of 10.0 is the lower edge of its inner range of 10 to 99.
            AcceptableRange("Clips_Extra", Clips_Extra, 0.0, 100.0, 10.0, 99.0, PublicUnits.Unit.Length.Ft_m_3places, Header, ">=", "<=", ">=", "<=")
        End If
    End Sub

    Public ReadOnly Property InputEcho As ClsOutput_Collection
        Get
            ' Header     
            Dim myOutput As New ClsOutput_Collection
            ' The echo is the standard rendering of this object's entries under a "Guy Settings"
            ' heading, followed by a blank line.
            myOutput.Add(InputEchoBuilder.Standard(Me, , "Guy Settings", "Guy Wire & Hardware Settings"))
            myOutput.AddBlank()

            Return myOutput.With
        End Get
    End Property

#End Region

#Region "New"
    Public Sub New()
        ' The lengths are set straight on Inches, without going through a setter. The four Doubles
        ' below go through their setters, so each one runs Validate, and the ASD setter also runs
        ' its parent check, during construction.
        Hole_Min.Inches.Value = 0.125
        Hole_Max.Inches.Value = 0.25
        Jaw_Min.Inches.Value = 0.125
        Jaw_Max.Inches.Value = 0.5
        Inside_Clearance.Inches.Value = 0.25

        Guy_SF_ASD = 3.0
        Guy_SF_Strength = 2.0
        Clips_Extra = 10.0
        WeightFactor = 1.0

    End Sub
#End Region

#Region "IO"

    Public Overrides Sub FileIO(prefix As String)
        ' Each key is the caller's prefix plus a fixed tag, so a prefix of "G1_" gives
        ' "G1_HOLE_MIN". The second argument is the fallback value for that key.
        Hole_Min.Inches.LineIO(prefix & "HOLE_MIN", 0.125)
        Hole_Max.Inches.LineIO(prefix & "HOLE_MAX", 0.5)
        Jaw_Min.Inches.LineIO(prefix & "JAW_MIN", 0.125)
        Jaw_Max.Inches.LineIO(prefix & "JAW_MAX", 0.5)
        Inside_Clearance.Inches.LineIO(prefix & "INSIDE_CLEARANCE", 0.25)

        ' The Double settings go through the shared LineIO helper, passing the property itself
        ' along with its key and fallback.
        ValretroFileIO.LineIO(prefix & "GUY_SF_ASD", Guy_SF_ASD, 3.0)
        ValretroFileIO.LineIO(prefix & "GUY_SF_STRENGTH", Guy_SF_Strength, 2.0)
        ValretroFileIO.LineIO(prefix & "CLIPS_EXTRA", Clips_Extra, 2.0)
        ValretroFileIO.LineIO(prefix & "WEIGHTFACTOR", WeightFactor, 1.0)
    End Sub
#End Region

End Class
