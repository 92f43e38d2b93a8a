' Models a general stack attachment at a single elevation that adds a concentrated weight and a
' total wind area, plus a collection that reports these attachments in a wind-area table. The user
' enters elevation, total area, weight and load type. The per-length factored Area is not stored:
' it is derived as AreaTotal divided by the attachment Length, and UpdateWindArea adds that
' derived value to each riser element's attachment wind area. Validate flags empty or questionable
' entries, and FileIO saves the entered values under prefixed keys.
Imports System.Windows

<Serializable>
Public Class ClsGenAttachConc
    Inherits StackAttachDiscrete
    Implements IUserInput

#Region "User Entry Variables (State of Data Entry)"
    ''' <summary>
    ''' Returns the backing field that the constructor sets to "Point", which marks this as a
    ''' concentrated attachment rather than a uniform one.
    ''' </summary>
    Public Overrides ReadOnly Property StackAttachLoadType As String
        Get
            Return _StackAttachLoadType
        End Get
    End Property
    ''' <summary>
    ''' Weight counts toward live load only when LoadType is "Live". Any other load type gives 0
    ''' here, so dead-load attachments add nothing to live totals.
    ''' </summary>
    Public Overrides ReadOnly Property WeightLive As Double
        Get
            Return If(LoadType = "Live", Weight.Lb.Value, 0)
        End Get
    End Property
    Private _Weight As Units.Weight
    Public Overrides Property Weight As Units.Weight
        Get
            Return _Weight
        End Get
        Set(value As Units.Weight)
            _Weight = value
        End Set
    End Property

    ''' <summary>
    ''' Factored wind area per unit length. The getter and setter configured in the constructor read
    ''' and write AreaTotal through Length.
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
    ''' Total wind area as the user enters it; Area is derived from this value.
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
    ''' Adds to each riser element's attachment wind area rather than replacing it, so contributions
    ''' from several attachments on the same element are summed.
    ''' </summary>
    Public Overrides Sub UpdateWindArea()

        'Just assign wind area
        RiserElems.ForEach(Sub(x) x.WindAreas.Attach += Area.WindAreaFeet)
    End Sub
    Public Overrides Sub Validate()
        ' DisableValidation also acts as a re-entry guard. It stays raised for the whole run and
        ' is lowered only at the end, so a Validate call made in the meantime, for example through
        ' the change notifications below, returns at once.
        If DisableValidation Then Exit Sub
        DisableValidation = True

        'Clear Errors
        ClearErrorsAll()

        Header = "General Attachment Concentrated"

        ValidationDescription("Description", Description, Header)

        'Validate Elevation
        ValidateElevation("Elevation", Elevation, Header)
        ' On top of the general elevation check, the elevation must be strictly above 0, with a
        ' 0.01 tolerance.
        ValueMeets("Elevation", Elevation, ">", 0, PublicUnits.Unit.Elevation.Flex3, Header, "", False, False, 0.01)

        'Validate Load Entry
        If AreaTotal.IsZero And Weight.IsZero Then
            ' When total area and weight are both zero the attachment has no effect. Both fields
            ' are then checked against > 0 with no message, so each one is flagged.
            AreaTotal.SquareFeet.ValueMeets(">", 0, "", True, False, 0.01)
            Weight.Lb.ValueMeets(">", 0, "", True, False, 0.01)
        Else
            ' Otherwise each field is checked on its own. A negative value is compared with >= 0
            ' and gets the note that it reduces wind. A zero or positive value is compared with >
            ' 0, so zero gets an explanatory note and positive values pass.
            If AreaTotal.SquareFeet < 0 Then
                AreaTotal.SquareFeet.ValueMeets(">=", 0, Description & ": A negative value has been entered, which will reduce the wind on the structure.  Although this is permitted, there are only rare situations where this is warranted.", True, True, 0.01)
            Else
                AreaTotal.SquareFeet.ValueMeets(">", 0, Description & ": Only enter zero if the attachment is inside and exposed to no wind load.", True, True, 0.01)
            End If
            ' Weight follows the same pattern, and its zero case notes that weight may be left out
            ' for wind-only attachments.
            If Weight.Lb < 0 Then
                Weight.Lb.ValueMeets(">=", 0, Description & ": A negative value has been entered, which will reduce the wind on the structure.  Although this is permitted, there are only rare situations where this is warranted.", True, True, 0.01)
            Else
                Weight.Lb.ValueMeets(">", 0, Description & ": Only enter zero if the attachment is wind area only and no weight need be considered", True, True, 0.01)
            End If
        End If

        ' Notifications are raised after all checks so the UI sees the final error state, and only
        ' then is the parent asked to validate.
        IEntryHelper.RaisePropertyChangedAll(Me)
        ValidateParent()
        DisableValidation = False
    End Sub
    ''' <summary>
    ''' Only AreaTotal is offered for entry here; the derived Area is not listed.
    ''' </summary>
    Public Overrides ReadOnly Property UIEntries As IEnumerable(Of IEntry)
        Get
            Return {DescriptionUI, ElevUI, AreaTotal, Weight, LoadTypeUI}
        End Get
    End Property
#End Region
#Region "Output"
    ''' <summary>
    ''' Help is built from the same UIEntries, so it follows any change to the entry list.
    ''' </summary>
    Public Overrides ReadOnly Property Help(Optional TOCLevel As Integer = 0, Optional HeaderTextHorizontalAlignment As HorizontalAlignment = HorizontalAlignment.Center) As ClsOutput_Collection
        Get
            Return HelpBuilders.HelpBuilder.Standard(UIEntries, "General Attachment Concentrated", "General Attachment Concentrated", "", "The general attachment screen is a way to account for a lot of unique attachments that may not have been accounted for in any of the other options (Ladders and platforms, piping, etc..).  This screen allows you to specify a general attachment considering either wind area, uniform weight, or both.", Nothing, TOCLevel, HeaderTextHorizontalAlignment)
        End Get
    End Property
#End Region

#Region "Initial"
    Sub New()
        _StackAttachLoadType = "Point"

        ' Weight is signed and binds to WeightValue, so negative weights can be entered and
        ' Validate warns about them.
        Weight = New Units.Weight(Me, "Weight", "Total Weight", "Enter the total weight of the attachment.  If there is no weight and only wind area is being considered, then enter zero.", PublicConst.Sign.Signed, "Weight") With {.BaseOverride = "WeightValue"}

        ' The getter divides total square inches by length in inches. For example, AreaTotal of 20
        ' sq ft (2880 sq in) over a 10 ft (120 in) length gives 24 in, shown as 2 sq ft per ft.
        ' The setter multiplies back, so editing either field keeps both consistent.
        Area = New Units.Length(Me, "Wind Area" & Environment.NewLine & "Factored", "The wind area for the attachment", "Enter the wind area for the attachment.  Since this is a uniform attachment then the units for the wind area can be a little confusing.  The units are area per length.  For example, if an attachment extends from 100 ft to 90 ft, and is a TOTAL of 20 sq ft, then the area is entered as 20 sq ft / 10 ft = 10 sq ft / ft.  If the attachment is inside the stack or is not exposed to wind, then enter 0 for the Wind Area.  Please note that any consideration for shape factor must be entered directly into the area, because effectively a shape factor of 1 is considered by the software.", PublicConst.Sign.Signed, "Area") With {
            .BaseOverrideGet = Function(x As ClsGenAttachConc) x.AreaTotal.SquareInches / x.Length.Inches,
            .BaseOverrideSet = Sub(x As ClsGenAttachConc, Value As Double) x.AreaTotal.SquareInches.Value = Value * x.Length.Inches,
            .SetDefaultImperial = "WindAreaFeet",
            .SetDefaultMetric = "WindAreaMeters"}

        AreaTotal = New Units.Area(Me, "Wind Area" & Environment.NewLine & "Total", "", "Enter the wind area for the attachment.  If the attachment is inside the stack or is not exposed to wind, then enter 0 for the Wind Area.  Please note that any consideration for shape factor must be entered directly into the area, because effectively a shape factor of 1 is considered by the software.   For example, if a flat object were attached to the outside of the stack and it's dimensions were 0.5 m x 1 m then we might consider the shape factor to be 2, and the total area is calculated as (0.5 m * 1 m * 2) = 1 sq m.", PublicConst.Sign.Signed, "AreaTotal") With {.SetDefaultImperial = "Square Feet", .SetDefaultMetric = "Square Meters"}
        Header = "General Attachment Concentrated"

        'Defaults
        Elevation = RiserHt
        ' The default weight depends on the global unit system: 100 lb for English units,
        ' otherwise 50 kg.
        If GlobalVars.UnitsGlobal = "ENGLISH" Then
            Weight.Lb.Value = 100
        Else
            Weight.Kg.Value = 50
        End If
        ' Validation is switched on only after every entry and default has been set.
        DisableValidation = False
    End Sub
#End Region
#Region "DocxIO"
    ''' <summary>
    ''' Each value is read or written under the prefix plus a fixed key, with the last argument as
    ''' its default. AreaTotal and Weight are kept in square feet and pounds whatever the display
    ''' units are, and the derived Area is not saved.
    ''' </summary>
    Public Overrides Sub FileIO(Prefix As String)
        ValretroFileIO.LineIO(Prefix & "DESC", _Description, "")
        ValretroFileIO.LineIO(Prefix & "ELEV", Elevation, 0.0R)
        AreaTotal.SquareFeet.LineIO(Prefix & "AREA", 0.0R)
        Weight.Lb.LineIO(Prefix & "WT", 0.0R)
        ' A missing TYPE line falls back to "Dead".
        ValretroFileIO.LineIO(Prefix & "TYPE", LoadType, "Dead")
    End Sub
#End Region

End Class
<Serializable>
Public Class ClsGenAttachConc_Collection
    Inherits StackAttachDiscreteCollection(Of ClsGenAttachConc)
#Region "Collection Scope"

#End Region
    ''' <summary>
    ''' Builds the wind-area table for every attachment in the collection, showing elevations and
    ''' both area forms, with notes that shape factor is already included in the entered areas.
    ''' </summary>
    Public Overrides Function OutputWindArea(TOCLevel As Integer) As ClsOutput_Collection
        ' The riser type is placed directly in front of the title text, with no separator added.
        Dim Tbl As New Reports.Add.ClsTableData(Me, TOCLevel, $"{Riser.RiserType}Wind Area: General Attachment (Concentrated)")

        'Table Columns
        Tbl.Cols.Add(New IEntry() {Props.TopElevUI, Props.BotElevUI, Props.Area, Props.AreaTotal})

        'Table Notes
        Tbl.AddShieldedNote(Double.MaxValue)
        Tbl.Notes.AddLine("Shape factor is accounted for manually by the user in the wind areas entered.")

        'Return Table with Header, Notes, formatting, etc.
        Return Tbl.Output()
    End Function

    Public Sub New()
        Me.Header = "General Attachment Concentrated" 'The Collection Header Must Match the child object header, or else everything blows up organizationally when going up to the tree like in changes and such.  THIS MUST BE THE HEADER FOR INDIVIDUAL ELEMENTS VERSUS GROUP
        ' This must match the child's "Point" load type. FileIOKey identifies this collection's
        ' entries in saved files.
        StackAttachLoadType = "Point"
        EditWindowWidth = 800
        FileIOKey = "_GenAttachConc_"
    End Sub
End Class
