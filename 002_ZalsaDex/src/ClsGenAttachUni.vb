' Models a general stack attachment spread uniformly between a top and a bottom elevation,
' carrying a weight per unit length and a wind area per unit length, plus a collection that
' reports these attachments in a wind-area table. Here the per-length Area is the stored value,
' and the total area is derived by multiplying it by Length, the reverse of the concentrated
' attachment. UpdateWindArea adds the per-length area to each riser element's attachment wind
' area. Validate flags empty or questionable entries, and FileIO saves the elevations, Area and
' uniform weight under prefixed keys.
Imports System.Windows

<Serializable>
Public Class ClsGenAttachUni
    Inherits StackAttachRangeDouble
    Implements IUserInput

#Region "User Entry Variables (State of Data Entry)"
    ''' <summary>
    ''' Returns the backing field that the constructor sets to "Uniform".
    ''' </summary>
    Public Overrides ReadOnly Property StackAttachLoadType As String
        Get
            Return _StackAttachLoadType
        End Get
    End Property
    ''' <summary>
    ''' Uniform weight in pounds per foot counts as live load only when LoadType is "Live"; any
    ''' other load type gives 0.
    ''' </summary>
    Public Overrides ReadOnly Property WtLiveUniform As Double
        Get
            Return If(LoadType = "Live", WtUniform.PoundPerFoot.Value, 0)
        End Get
    End Property
    Private _WtUniform As Units.UniformForce
    Public Overrides Property WtUniform As Units.UniformForce
        Get
            Return _WtUniform
        End Get
        Set(value As Units.UniformForce)
            _WtUniform = value
        End Set
    End Property
    ''' <summary>
    ''' Wind area per unit length, held in a Length unit. This is the stored value that AreaTotal is
    ''' computed from.
    ''' </summary>
    Private _Area As Units.Length
    Public Property Area As Units.Length
        Get
            Return _Area
        End Get
        Set(value As Units.Length)
            _Area = value
        End Set
    End Property
    ''' <summary>
    ''' Total wind area. It is computed from Area and Length through the overrides set in the
    ''' constructor rather than kept on its own.
    ''' </summary>
    Private _AreaTotal As Units.Area
    Public Property AreaTotal As Units.Area
        Get
            Return _AreaTotal
        End Get
        Set(value As Units.Area)
            _AreaTotal = value
        End Set
    End Property

    ''' <summary>
    ''' Adds the per-length area to each riser element's attachment wind area, so contributions from
    ''' several attachments on the same element are summed.
    ''' </summary>
    Public Overrides Sub UpdateWindArea()

        'Just assign wind area
        RiserElems.ForEach(Sub(x) x.WindAreas.Attach += Area.WindAreaFeet)
    End Sub
    Public Overrides Sub Validate()
        ' Re-entry guard: while the flag is raised, any nested Validate call returns at once. The
        ' flag is lowered only at the end.
        If DisableValidation Then Exit Sub
        DisableValidation = True

        'Clear Errors
        ClearErrorsAll()
        ' Unlike the concentrated attachment, errors recorded at collection level are also cleared
        ' before the checks run again.
        ClearCollectionErrorsAll()

        ValidationDescription("Description", Description, Header)
        ' Top and bottom elevations are validated together as one range.
        ValidationElevationRange("ElevTop", TopElev, "ElevBot", ElevBot, Header)

        'Validate Load Entry
        If Area.IsZero And WtUniform.IsZero Then
            ' When area and uniform weight are both zero the attachment contributes nothing. Both
            ' fields are checked against > 0 with no message, so each one is flagged.
            Area.WindAreaFeet.ValueMeets(">", 0, "", True, False, 0.01)
            WtUniform.PoundPerFoot.ValueMeets(">", 0, "", True, False, 0.01)
        Else
            ' Otherwise each field is checked on its own against > 0. A negative area gets the
            ' note that it reduces wind, and a zero area gets a note on when zero is appropriate.
            If Area.WindAreaFeet < 0 Then
                Area.WindAreaFeet.ValueMeets(">", 0, Description & ": A negative value has been entered, which will reduce the wind on the structure.  Although this is permitted, there are only rare situations where this is warranted.", True, True, 0.01)
            Else
                Area.WindAreaFeet.ValueMeets(">", 0, Description & ": Only enter zero if the attachment is inside and exposed to no wind load.", True, True, 0.01)
            End If
            ' Uniform weight gets the same treatment, and its zero case notes that weight may be
            ' left out for wind-only attachments.
            If WtUniform.PoundPerFoot < 0 Then
                WtUniform.PoundPerFoot.ValueMeets(">", 0, Description & ": A negative value has been entered, which will reduce the wind on the structure.  Although this is permitted, there are only rare situations where this is warranted.", True, True, 0.01)
            Else
                WtUniform.PoundPerFoot.ValueMeets(">", 0, Description & ": Only enter zero if the attachment is wind area only and no weight need be considered", True, True, 0.01)
            End If
        End If

        IEntryHelper.RaisePropertyChangedAll(Me)
        ValidateParent()
        DisableValidation = False
    End Sub
    Public Overrides ReadOnly Property UIEntries As IEnumerable(Of IEntry)
        Get
            ' Weight comes from the base class and AreaTotal is derived from Area; both are listed
            ' after the entries the user sets.
            Return {DescriptionUI, TopElevUI, BotElevUI, LoadTypeUI, Area, WtUniform, AreaTotal, Weight}
        End Get
    End Property
#End Region
#Region "Output"
    Public Overrides ReadOnly Property Help(Optional TOCLevel As Integer = 0, Optional HeaderTextHorizontalAlignment As HorizontalAlignment = HorizontalAlignment.Center) As ClsOutput_Collection
        Get
            Return HelpBuilders.HelpBuilder.Standard(UIEntries, "General Attachment Uniform", "General Attachment Uniform", "", $"The general attachment screen is a way to account for a lot of unique attachments that may not have been accounted for in any of the other options (Ladders and platforms, piping, etc..).  This screen allows you to specify a general attachment considering either wind area, uniform weight, or both.", Nothing, TOCLevel, HeaderTextHorizontalAlignment)
        End Get
    End Property
#End Region

#Region "Initial"
    Sub New()
        _StackAttachLoadType = "Uniform"

        ' Uniform weight is signed and binds to WtUniformValue. By default it is shown in pounds
        ' per foot or newtons per meter.
        WtUniform = New Units.UniformForce(Me, $"Uniform{Environment.NewLine}Weight", "The uniform weight for the attachment", "Enter the uniform weight for the attachment.  If the intent is only to simulate wind area and not weight, then enter zero for the uniform weight.  ", PublicConst.Sign.Signed, "WtUniform") With {.SetDefaultImperial = "PoundPerFoot", .SetDefaultMetric = "NewtonPerMeter", .BaseOverride = "WtUniformValue"}

        ' Area can be edited only while Length is positive. AreaTotal uses the same condition, so
        ' its setter's division by Length only receives edits when the length is nonzero.
        Area = New Units.Length(Me, "Wind Area" & Environment.NewLine & "Factored", "The wind area for the attachment", "Enter the wind area for the attachment.  Since this is a uniform attachment then the units for the wind area can be a little confusing.  The units are area per length.  For example, if an attachment extends from 100 ft to 90 ft, and is a TOTAL of 20 sq ft, then the area is entered as 20 sq ft / 10 ft = 10 sq ft / ft.  If the attachment is inside the stack or is not exposed to wind, then enter 0 for the Wind Area.  Please note that any consideration for shape factor must be entered directly into the area, because effectively a shape factor of 1 is considered by the software.  ", PublicConst.Sign.Signed, "Area") With {
            .SetEnable = Function(x As ClsGenAttachUni) x.Length.Feet > 0,
            .SetDefaultImperial = "WindAreaFeet",
            .SetDefaultMetric = "WindAreaMeters"}

        ' AreaTotal is Area times Length in inch units. For example, 10 sq ft per ft (120 in) over
        ' a 10 ft (120 in) length gives 14400 sq in, which is 100 sq ft. Setting AreaTotal divides
        ' by Length and stores the result in Area.
        AreaTotal = New Units.Area(Me, "Wind Area" & Environment.NewLine & "Total", "The total wind area", "The total wind area is shown for reference, it is automatically calculated.  It is calculated by the formula:  Wind Area * (Top Elevation - Bottom Elevation)", PublicConst.Sign.Signed, "AreaTotal") With {
            .SetEnable = Function(x As ClsGenAttachUni) x.Length.Feet > 0,
            .BaseOverrideGet = Function(x As ClsGenAttachUni) x.Area.Inches * x.Length.Inches,
            .BaseOverrideSet = Sub(x As ClsGenAttachUni, Value As Double) x.Area.Inches.Value = Value / x.Length.Inches,
            .SetDefaultImperial = "Square Feet",
            .SetDefaultMetric = "Square Meters"}


        Header = "General Attachment Uniform"

        'Defaults
        TopElev = RiserHt
        ' The default uniform weight depends on the global unit system: 100 lb per ft for English
        ' units, otherwise 50 kN per m.
        If GlobalVars.UnitsGlobal = "ENGLISH" Then
            WtUniform.PoundPerFoot.Value = 100
        Else
            WtUniform.KiloNewtonPerMeter.Value = 50
        End If
        ' Validation is switched on only after every entry and default has been set.
        DisableValidation = False
    End Sub
#End Region
#Region "DocxIO"
    ''' <summary>
    ''' Elevations are read and written through their backing fields. Area is kept per foot and
    ''' weight in pounds per foot, and AreaTotal is not saved because it is derived from these.
    ''' </summary>
    Public Overrides Sub FileIO(prefix As String)
        ValretroFileIO.LineIO(prefix & "DESC", _Description, "")
        ValretroFileIO.LineIO(prefix & "TOP_ELEV", _ElevTop, 0.0R)
        ValretroFileIO.LineIO(prefix & "BOT_ELEV", _ElevBot, 0.0R)
        Area.WindAreaFeet.LineIO(prefix & "AREA", 0.0R)
        WtUniform.PoundPerFoot.LineIO(prefix & "WTUni", 0.0R)
        ' A missing TYPE line falls back to "Dead".
        ValretroFileIO.LineIO(prefix & "TYPE", LoadType, "Dead")
    End Sub
#End Region

End Class
<Serializable>
Public Class ClsGenAttachUni_Collection
    Inherits StackAttachRangeDoubleCollection(Of ClsGenAttachUni)
#Region "Collection Scope"

#End Region
#Region "View & UI Display"
#Region "Output"
    ''' <summary>
    ''' Builds the wind-area table for every attachment in the collection, listing the elevation
    ''' range with the per-length and total areas.
    ''' </summary>
    Public Overrides Function OutputWindArea(TOCLevel As Integer) As ClsOutput_Collection
        ' The riser type is placed directly in front of the title text, with no separator added.
        Dim Tbl As New Reports.Add.ClsTableData(Me, TOCLevel, $"{Riser.RiserType}Wind Area: General Attachment (Uniform)")

        'Table Columns
        Tbl.Cols.Add(New IEntry() {Props.TopElevUI, Props.BotElevUI, Props.Area, Props.AreaTotal})


        Tbl.Notes.AddLine("Shape factor is accounted for manually by the user in the wind areas entered.")
        Tbl.AddShieldedNote(Double.MaxValue)
        'Return Table with Header, Notes, formatting, etc.
        Return Tbl.Output()
    End Function
#End Region
#End Region

    Public Sub New()
        Me.Header = "General Attachment Uniform" 'The Collection Header Must Match the child object header, or else everything blows up organizationally when going up to the tree like in changes and such.  THIS MUST BE THE HEADER FOR INDIVIDUAL ELEMENTS VERSUS GROUP

        ' This must match the children's "Uniform" load type. FileIOKey below identifies this
        ' collection's entries in saved files.
        StackAttachLoadType = "Uniform"
        ' 'E------------------------------------------------------------------------------
        ' 'E: UserEditWindow Specific 
        ' 'E------------------------------------------------------------------------------

        EditWindowWidth = 1050

        ' 'z------------------------------------------------------------------------------
        ' 'z: File IO
        ' 'z------------------------------------------------------------------------------
        FileIOKey = "_GenAttachUni_"

    End Sub
End Class
