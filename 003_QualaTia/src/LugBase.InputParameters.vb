' Declares the user-editable inputs of a lug design as unit-aware entries and UI controls: lug
' plate, trunnion and keeper plate dimensions, attachment and reinforcement buttons, weld, bolt
' pattern, pair layout and local stress settings. Each public Units or UI entry is built with Me
' as its owner, plus a symbol, label, prompt, sign rule and name. Its With block attaches lambdas
' that the entry calls later, to decide visibility or to route reads and writes through members of
' this class. Visibility depends on AttachmentType through HasBeam, HasCylinder and HasPlate, on
' HasCheekPlates, HasStiffeners and IsPairVisible, and on the AllowLocalStressOverride check box,
' which subclasses or the user can change. The constructor body runs after all of these
' initializers and then assigns default values, mostly in inches.
Imports System.CodeDom
Imports System.ComponentModel
Imports System.Linq
Imports System.Windows.Media
Imports System.Xml.Serialization
Imports ZalsaDex
Imports ZalsaDex.Units
Imports PropChangedEventArgs = ZalsaDex.WPFNotificationsBase.PropChangedEventArgs
Imports MathNet.Numerics
Imports PropChanEvArgs = ZalsaDex.WPFNotificationsBase.PropChangedEventArgs
Partial Public MustInherit Class LugBase : Inherits WPFNotificationsBase : Implements IUserInput, ILugBase, IShackle

    '******************************************************************************************
    '*** Lug Dimensions
    '******************************************************************************************

#Region "Lug Dimensions"

    '************************************************************************
#Region "L1 - Straight Length"

    ''' <summary>
    ''' ValretroFunctions.MultiLine joins the three lines once. L1 reads this property as its prompt
    ''' while it initializes, so it must stay declared above L1 in this file, where instance
    ''' initializers run in textual order.
    ''' </summary>
    Public Overridable ReadOnly Property TT_L1 As String = ValretroFunctions.MultiLine(
        "Enter the straight length of the lug, where it is constant width at its base.",
        "Refer to the key diagram for a graphical representation.  This length is also",
        "used to define the stiffener height (When there are stiffeners).")

    ''' <summary>
    ''' Sign.None here, while T, Lt, Dt, Tt and the bolt spacings use Sign.Positive. BaseOverrideSet
    ''' casts the object it is handed to LugBase and calls the overridable SetL1, so a subclass can
    ''' react to a new L1 value without replacing this entry.
    ''' </summary>
    Public Overridable Property L1 As Units.Length = New Units.Length(Me, Html.Subscript("L", "1"),
                                    $"Straight Length", TT_L1, ZalsaDex.PublicConst.Sign.None, $"L1") With
                                    {
                                        .SetVisibility = Function() True,
                                        .BaseOverrideSet = Sub(obj, val)
                                                               DirectCast(obj, LugBase).SetL1(val)
                                                           End Sub
                                    } Implements ILugBase.L1

#End Region


    '************************************************************************
#Region "L2 - Straight Section To Hole"

    ''' <summary>
    ''' The prompt interpolates L1 when this initializer runs, so the text holds whatever L1
    ''' converts to at construction and does not follow later edits of L1. Writes reach SetL2 the
    ''' same way L1 reaches SetL1.
    ''' </summary>
    Public Overridable Property L2 As Units.Length = New Units.Length(Me, Html.Subscript("L", "2"),
                                    $"Straight Section To Hole",
                                    $"Enter the vertical distance from the top of {L1} to the center of the hole.  " &
                                    $"This could be a sloped portion of the lug.  Please refer to the key diagram for a graphical representation of the dimension.",
                                    ZalsaDex.PublicConst.Sign.None, $"L2") With
                                    {
                                        .SetVisibility = Function() True,
                                        .BaseOverrideSet = Sub(obj, val)
                                                               DirectCast(obj, LugBase).SetL2(val)
                                                           End Sub
                                    } Implements ILugBase.L2

#End Region
    '************************************************************************


#Region "R - Radius of Lug"

    Public Overridable ReadOnly Property TT_R As String = ValretroFunctions.MultiLine(
        "Enter the Radius of the Lug, measured from the enter Of the hole To the edge Of the plate.",
        "Please refer To the key diagram For a graphical representation Of the dimension.")

    ''' <summary>
    ''' Unlike L1, L2, Dh and T, this entry sets no base override, so it keeps no link to another
    ''' member of this class. It implements both ILugBase.Radius and IShackle.Radius, so lug code
    ''' and shackle code see the same entry object.
    ''' </summary>
    Public Overridable Property Radius As Units.Length = New Units.Length(Me, "R",
                                    "Radius Of Lug", TT_R, ZalsaDex.PublicConst.Sign.None, $"Radius") With
                                    {
                                        .SetVisibility = Function() True
                                    } Implements ILugBase.Radius, IShackle.Radius

#End Region


    '************************************************************************
#Region "Dh - Diameter of Hole"

    Public Overridable ReadOnly Property TT_Dh As String = ValretroFunctions.MultiLine(
        "Enter the Diameter Of the Hole where the shackle Is connected.",
        "Please refer To the key diagram For a graphical representation Of the dimension.")

    ''' <summary>
    ''' BaseOverride names DhValue through NameOf, so renaming that member is caught at compile time
    ''' instead of leaving a stale string behind.
    ''' </summary>
    Public Overridable Property Dh As Units.Length = New Units.Length(Me, Html.Subscript("D", "h"),
                                    $"Diameter Of Hole", TT_Dh, ZalsaDex.PublicConst.Sign.None, $"Dh") With
                                    {
                                        .BaseOverride = NameOf(DhValue),
                                        .SetVisibility = Function() True
                                    } Implements ILugBase.Dh

#End Region

    '************************************************************************
#Region "W1 - Width Of Base"

    Public Overridable ReadOnly Property TT_W1 As String = ValretroFunctions.MultiLine(
        "Enter the width of the base.  This is measured parallel to the plane of the lug.",
        "Please refer to the key diagram for a graphical representation of the dimension.")

    Public Overridable Property W1 As Units.Length = New Units.Length(Me, Html.Subscript("W", "1"), $"Width Of Base", TT_W1,
                                    ZalsaDex.PublicConst.Sign.None, $"W1") With
                                    {
                                        .SetVisibility = Function() True
                                    } Implements ILugBase.W1

#End Region

    '************************************************************************
#Region "W2 - Lug Base Hole Offset from Center"

    ''' <summary>
    ''' Negative values are expected here: the prompt asks for -W2 for offsets toward -X, and the
    ''' entry uses Sign.None rather than Sign.Positive. The constructor's 0 puts the hole on the
    ''' base centreline.
    ''' </summary>
    Public Overridable ReadOnly Property TT_W2 As String = ValretroFunctions.MultiLine(
        "Enter the offset of the hole from the centerline of the lug base.  If the lug is",
        "is symmetrical about the YZ plane, then the offset is zero.  When there is an ",
        "offset enter a +W2 for offsets in the +X direction, and -W2 for offsets in -X Direction.",
        "Please refer to the key diagram for a graphical representation of the dimension.")

    Public Overridable Property W2 As Units.Length = New Units.Length(Me, Html.Subscript("W", "2"), $"Lug Hole offset in X Dir", TT_W2,
                                ZalsaDex.PublicConst.Sign.None, $"W2") With
                                {
                                        .SetVisibility = Function() True
                                    } Implements ILugBase.W2

#End Region

    '************************************************************************
#Region "T - Lug Thickness"

    Public Overridable ReadOnly Property TT_T As String = "Enter the thickness of the lug. lease refer to the key diagram for a graphical representation of the dimension."

    ''' <summary>
    ''' T is the only lug plate dimension with Sign.Positive and an explicit SetEnable. Its
    ''' BaseOverrideGet casts the object passed in to LugBase and reads the overridable TValue, so a
    ''' subclass can change where the thickness comes from. Dt reaches DtValue instead through a
    ''' parameterless lambda that captures Me.
    ''' </summary>
    Public Overridable Property T As Units.Length = New Units.Length(Me, $"T",
                                    $"Lug Thickness", TT_T, ZalsaDex.PublicConst.Sign.Positive, $"T") With
                                    {
                                        .SetVisibility = Function() True,
                                        .SetEnable = Function() True,
                                        .BaseOverrideGet = Function(obj) DirectCast(obj, LugBase).TValue
                                    } Implements ILugBase.T, IShackle.T

#End Region

    '*****************************************************************************
#End Region
    '*****************************************************************************

    '*****************************************************************************
#Region "Lug Category"
    ''' <summary>
    ''' Bound by name to Category, with the short label Cat. No visibility lambda is set in this
    ''' initializer.
    ''' </summary>
    Public Overridable ReadOnly Property CategoryUI As New UIString(Me, NameOf(Category), "Cat", "",
                                                                    NameOf(CategoryUI)) With {
                                                                    .Description = "Design Category"}
#End Region
    '*****************************************************************************


    '*****************************************************************************
#Region "Cheek Plate Button and Object"

    ''' <summary>
    ''' Created without a Parent, unlike AttachCylinder and Stiffeners, which set Parent = Me in
    ''' their initializers.
    ''' </summary>
    Public Overridable Property CheekPlate As New ClsCheekPlates Implements ILugBase.CheekPlate
    ''' <summary>
    ''' The button text comes from the member named CheekPlateButtonText, and clicks run
    ''' CheekPlateButtonClick. ExcludedInputEcho is set here and on the cylinder and stiffener
    ''' buttons, but not on the beam, plate or bolt material buttons.
    ''' </summary>
    Public Overridable ReadOnly Property CheekPlateButtonUI As New UIButton(Me, NameOf(CheekPlateButtonText), "Cheek",
                    $"Cheek Plates are reinforcement plates that are placed on each side of the lug (like cheeks on a face) that reduce the bearing stress and also reduce the extra space available between the shackle and lug to help keep the shackle stabilized.", NameOf(CheekPlateButtonUI)) With {
                                    .Description = "Cheek Plates",
                                    .Col0Color = Brushes.LightCoral,
                                    .ClickMethod = AddressOf CheekPlateButtonClick,
                                    .SetVisibility = Function() HasCheekPlates,
                                    .ExcludedInputEcho = True}

#End Region
    '*****************************************************************************


    '*****************************************************************************
#Region "Trunnion Dimensions"

    '************************************************************************
#Region "Lt - Trunnion Length"

    ''' <summary>
    ''' The trunnion length, outside diameter and thickness all use Sign.Positive. Their visibility
    ''' lambdas return True, so they show whatever the AttachmentType.
    ''' </summary>
    Public Overridable Property Lt As Units.Length = New Units.Length(Me, Html.Subscript("L", "t"),
                                    $"Trunnion Length", "Enter the length of the trunnion from the outside of the cylinder to the outside of the Lug.  Refer to Key diagram.",
                                    ZalsaDex.PublicConst.Sign.Positive, "Lt") With
                                    {
                                        .SetVisibility = Function() True
                                    } Implements ILugBase.Lt

#End Region
    '************************************************************************


    '************************************************************************
#Region "Dt - Trunnion Outside Diameter"

    ''' <summary>
    ''' The getter lambda takes no parameters and reads Me.DtValue, so it always reads the lug that
    ''' built the entry. T's getter instead casts the object it is handed.
    ''' </summary>
    Public Overridable Property Dt As Units.Length = New Units.Length(Me, Html.Subscript($"D", $"t"),
                                    $"Trunnion Pipe OD",
                                    "Enter the outer diameter of the trunnion cylinder.  If this is a pipe, then enter the actual outer diameter of the pipe, not the nominal diameter." &
                                    " Please refer to the key diagram for a graphical representation of the dimension.",
                                    ZalsaDex.PublicConst.Sign.Positive, $"Dt") With
                                    {
                                        .SetVisibility = Function() True,
                                        .BaseOverrideGet = Function() Me.DtValue,
                                        .SetEnable = Function() True
                                    } Implements ILugBase.Dt

#End Region
    '************************************************************************


    '************************************************************************
#Region "Tt - Trunnion Thickness"

    Public Overridable Property Tt As Units.Length = New Units.Length(Me, Html.Subscript("T", "t"),
                                    $"Trunnion Pipe Thickness.",
                                    $"Enter the actual thickness of the trunnion cylinder. " &
                                    $"Please refer to the key diagram for a graphical representation of the dimension.",
                                    ZalsaDex.PublicConst.Sign.Positive, $"Tt") With
                                    {
                                        .SetVisibility = Function() True
                                    } Implements ILugBase.Tt

#End Region
    '************************************************************************

#End Region
    '*****************************************************************************


    '*****************************************************************************
#Region "Lug Attachment Type"

    ''' <summary>
    ''' The base lug reports "Plate". Attachment types are strings, so subclasses set this to name
    ''' their own.
    ''' </summary>
    Public Overridable Property AttachmentType As String = "Plate"

#End Region

#Region "Beam Attachment Data"
    ''' <summary>
    ''' Shown only when AttachmentType is "Beam". The text is bound by name to AttachBeamDesc, and
    ''' clicks run AttachBeamClick.
    ''' </summary>
    Public Overridable ReadOnly Property AttachBeamUI As New UIButton(Me, NameOf(AttachBeamDesc), "Beam",
                    "Click To Select the Structural Shape To which the lug Is attached.", NameOf(AttachBeamUI)) With {
                                    .Description = "Structural Shape", .ClickMethod = AddressOf AttachBeamClick, .Col0Color = Brushes.LightCoral,
                                    .SetVisibility = Function() HasBeam}

#End Region

#Region "Cylinder Attachment Data"
    ''' <summary>
    ''' Parent = Me gives the new ClsAttachCylinder a reference back to this lug. Its button shows
    ''' only when AttachmentType is "Cylinder".
    ''' </summary>
    Public Overridable Property AttachCylinder As New ClsAttachCylinder With {.Parent = Me} Implements ILugBase.AttachCylinder
    Public Overridable ReadOnly Property AttachCylinderUI As New UIButton(Me, NameOf(AttachCylinderDesc), "Cylinder",
                    "Click To Select the Cylinder To which the lug Is attached.", NameOf(AttachCylinderUI)) With {
                                    .Description = "Cylinder Attachment", .ClickMethod = AddressOf AttachCylinderClick, .Col0Color = Brushes.LightCoral,
                                    .SetVisibility = Function() HasCylinder, .ExcludedInputEcho = True}
#End Region

#Region "Plate Attachment Data"
    ''' <summary>
    ''' Created with no Parent, unlike AttachCylinder; its button shows only when AttachmentType is
    ''' "Plate".
    ''' </summary>
    Public Overridable Property AttachPlate As New ClsAttachPlate
    Public Overridable ReadOnly Property AttachPlateUI As New UIButton(Me, NameOf(AttachPlateDesc), "Plate",
                    "Click To define the Plate To which the lug Is attached.", NameOf(AttachPlateUI)) With {
                                    .Description = "Plate Attachment", .ClickMethod = AddressOf AttachPlateClick, .Col0Color = Brushes.LightCoral,
                                    .SetVisibility = Function() HasPlate}

#End Region

#Region "Stiffeners Data"
    ''' <summary>
    ''' Parent = Me is set as for AttachCylinder. The button below shows while HasStiffeners is True
    ''' and runs StiffenersClick.
    ''' </summary>
    Public Overridable Property Stiffeners As New LugStiffeners.ClsLugStiffeners With {.Parent = Me} Implements ILugBase.Stiffeners
    Public Overridable ReadOnly Property StiffenersUI As New UIButton(Me, NameOf(StiffenersDesc), "Stiff",
                    "Click To specify the stiffeners To be used For the lug.", NameOf(StiffenersUI)) With {
                                    .Description = "Lug Stiffeners", .ClickMethod = AddressOf StiffenersClick, .Col0Color = Brushes.LightCoral,
                                    .SetVisibility = Function() HasStiffeners, .ExcludedInputEcho = True}

#End Region

#Region "Weld Fillet Data"
    ''' <summary>
    ''' The property is ReadOnly, but that only fixes which Boolean entry it holds; the entry's
    ''' Value can still be changed. It shares the LightYellow colour with Twa to group the weld
    ''' inputs.
    ''' </summary>
    Public Overridable ReadOnly Property IsFP As New Units.[Boolean](Me, NameOf(IsFP), "Is Full Penetration Weld",
                    "Check if the weld between the lug and part to which it's attached is full penetration. If a full penetration weld is utilized then no welding analysis is performed since it is assumed that the weld strength equals or exceeds that of the material which it is joining.", NameOf(IsFP)) With
                                        {.SetVisibility = Function() True, .Col0Color = Brushes.LightYellow}

    Public Overridable ReadOnly Property TT_Twa As Object = "Enter the size Of the fillet weld attaching the lug To the attachment."

    Public Overridable Property Twa As Units.Length = New Units.Length(Me, Html.Subscript("T", "wa"), "Lug Fillet Weld Leg Size", Me.TT_Twa, ZalsaDex.PublicConst.Sign.None, "Twa") With {.SetVisibility = Function() True, .Col0Color = Brushes.LightYellow} Implements ILugBase.Twa

    ''' <summary>
    ''' The four weld configuration names offered by NwUI. The constructor sets _Nw to the first of
    ''' them, "Vertical Sides", so a new lug starts with that choice.
    ''' </summary>
    Public Overridable ReadOnly Property NwList As String() = {"Vertical Sides", "Horizontal Sides", "Vertical Sides & Bottom", "All Sides"}

    ''' <summary>
    ''' Bound to Nw through NameOf, but the list is named by the literal "NwList" in BindItemSource,
    ''' so renaming NwList also means editing that string.
    ''' </summary>
    Public Overridable ReadOnly Property NwUI As New UIDropDown(Me, NameOf(Nw), Html.Subscript("N", "w"),
                                                      "Options Of 2 Vertical Welds, 2 Horizontal Welds, 1 Bottom Weld And 2 Vertical Welds, Or All Sides Welded", NameOf(NwUI)) With {
                                        .Description = "Lug Welding Configuration",
                                        .BindItemSource = "NwList", .SetVisibility = Function() True}

    Public Overridable Property Hl As Units.Length = New Units.Length(Me, Html.Subscript($"H", $"l"),
                                    $"Attach Top To Hole Center",
                                    $"Enter the distance from the center Of the lifting hole To the top Of the attachment.",
                                    ZalsaDex.PublicConst.Sign.None, $"Hl") With
                                    {
                                        .SetVisibility = Function() True
                                    } Implements ILugBase.Hl

#End Region

#Region "Lug Location On Beam - Inside/Outside"
    ''' <summary>
    ''' Choices for LocUI, which names this list by the literal "LocationList". _Loc starts at the
    ''' first entry, "Outside".
    ''' </summary>
    Public ReadOnly Property LocationList As String() = {"Outside", "Inside"}

    Public Overridable Property _Loc As String = "Outside"

    ''' <summary>
    ''' LocUI's SetDescription lambda returns this value each time it runs, so setting LocDesc
    ''' relabels the dropdown without rebuilding it.
    ''' </summary>
    Public Overridable Property LocDesc As String = "Location Of Lug"

    ''' <summary>
    ''' Bound by name to Loc, and shown only when AttachmentType is "Beam", through HasBeam.
    ''' </summary>
    Public Overridable Property LocUI As New UIDropDown(Me, NameOf(Loc), "Loc", "Locate On the inside Of the Channel web, Or outside Of channel web.", NameOf(LocUI)) With {
                                        .SetDescription = Function() LocDesc, .BindItemSource = "LocationList", .SetVisibility = Function() HasBeam}

    ''' <summary>
    ''' In this class the pair inputs below are hidden, because their visibility lambdas return this
    ''' value. The lambdas read it each time they run, so a subclass that sets it to True shows
    ''' IsPair, IsRadial, PairSpacing and PairAngle.
    ''' </summary>
    Public Overridable Property IsPairVisible As Boolean = False

    ''' <summary>
    ''' IsPair implements ILugBase.IsPair. IsRadial, below, implements no interface member and is
    ''' ReadOnly. All four pair inputs share the LightGreen colour.
    ''' </summary>
    Public Overridable Property IsPair As New Units.[Boolean](Me, NameOf(IsPair), "Is this a pair of lugs?",
                    "Check this option if this is a pair of of two (2) identical lugs at some spacing that will be used to lift the load. " &
                    "The user will then be permitted to indicate how far apart the two lugs are to be located.", NameOf(IsPair)) With
                    {
                        .SetVisibility = Function() IsPairVisible, .Col0Color = Brushes.LightGreen
                    } Implements ILugBase.IsPair

    Public Overridable ReadOnly Property IsRadial As New Units.[Boolean](Me, "IsRad", "Is pair oriented Radially?",
                    "Check this option if this is a pair of of two (2) identical lugs are oriented so that their mid-plane is on a radial axis from the center of the cylinder. " &
                    "If unchecked the lugs are parallel to each other, as you would typically use for a tailing lug.", NameOf(IsRadial)) With
                    {
                        .SetVisibility = Function() IsPairVisible, .Col0Color = Brushes.LightGreen
                    }

    ''' <summary>
    ''' The getter reads PairSpacingValue on Me, and the setter writes PairSpacingValue on the
    ''' object the entry passes in. The spacing is therefore kept in the plain auto-property
    ''' PairSpacingValue declared further down.
    ''' </summary>
    Public Overridable Property PairSpacing As New Units.Length(Me, Html.Subscript("S", "p"), "Lug Pair Center Spacing",
        "Enter the horizontal spacing of the two lugs to the mid-plane of each lug.", ZalsaDex.PublicConst.Sign.Positive, "PairSpacing") With
                    {.SetVisibility = Function() IsPairVisible, .Col0Color = Brushes.LightGreen,
                    .BaseOverrideGet = Function() DirectCast(Me, LugBase).PairSpacingValue,
                    .BaseOverrideSet = Sub(obj, val) DirectCast(obj, LugBase).PairSpacingValue = val} Implements ILugBase.PairSpacing

    ''' <summary>
    ''' BaseOverride names PairAngleValue through NameOf, the same way Dh names DhValue.
    ''' </summary>
    Public Overridable Property PairAngle As New Units.Angular(Me, Html.Subscript("θ", "p"), "Lug Pair Angle",
                    "Enter the angle between the two lugs where the mid-plane of the lug intersects with the Outer Diameter of the cylinder.",
                    ZalsaDex.PublicConst.Sign.Positive, "PairAngle") With
                    {.BaseOverride = NameOf(PairAngleValue), .SetVisibility = Function() IsPairVisible, .Col0Color = Brushes.LightGreen} Implements ILugBase.PairAngle

#End Region

#Region "Bolt connection details"
    ''' <summary>
    ''' The bolt entries below each have a visibility lambda that returns True, so none of them is
    ''' hidden when IsBolt is unchecked. Like IsFP, this is a ReadOnly property whose Value the
    ''' constructor still sets.
    ''' </summary>
    Public Overridable ReadOnly Property IsBolt As New Units.[Boolean](Me, NameOf(IsBolt), "Is Lug Bolted",
                    "Check if Lug is bolted rather than welded", NameOf(IsBolt)) With
                                        {.SetVisibility = Function() True, .Col0Color = Brushes.LightBlue}

#Region "Bolt Pattern"
    ''' <summary>
    ''' Integer counts with Sign.None. With the constructor's 2 rows and 2 columns, the pattern
    ''' holds 2 × 2 = 4 bolts.
    ''' </summary>
    Public Overridable Property Nrow As New Units.[Integer](Me, Html.Subscript("N", "row"), "Number of Bolt Rows",
        "Number of bolt rows, where each row is in the X direction",
        ZalsaDex.PublicConst.Sign.None, "Nrow") With
                    {.SetVisibility = Function() True, .Col0Color = Brushes.LightBlue} Implements ILugBase.Nrow

    Public Overridable Property Ncol As New Units.[Integer](Me, Html.Subscript("N", "col"), "Number of Bolt Columns",
        "Number of bolt columns, where each column is in the Y direction",
        ZalsaDex.PublicConst.Sign.None, "Ncol") With
                    {.SetVisibility = Function() True, .Col0Color = Brushes.LightBlue} Implements ILugBase.Ncol

    Public Overridable Property Srow As New Units.Length(Me, Html.Subscript("S", "row"), "Bolt Row Spacing",
        "Spacing between bolt rows",
        ZalsaDex.PublicConst.Sign.Positive, "Srow") With
                    {.SetVisibility = Function() True, .Col0Color = Brushes.LightBlue} Implements ILugBase.Srow

    Public Overridable Property Scol As New Units.Length(Me, Html.Subscript("S", "col"), "Bolt Column Spacing",
        "Spacing between bolt columns",
        ZalsaDex.PublicConst.Sign.Positive, "Scol") With
                    {.SetVisibility = Function() True, .Col0Color = Brushes.LightBlue} Implements ILugBase.Scol

    ''' <summary>
    ''' Erow and Ecol use Sign.None, which fits prompts that describe shifting the pattern along its
    ''' axis from the attachment centroid, in either direction.
    ''' </summary>
    Public Overridable Property Erow As New Units.Length(Me, Html.Subscript("e", "row"), "Centroid Offset Along Row Axis",
        "The default is to enter 0 so that the centroid of the bolt pattern will be coincident with the centroid of the lug attachment region. Entering a value here will shift the bolt pattern along the bolt pattern row axis.",
        ZalsaDex.PublicConst.Sign.None, "Erow") With
                    {.SetVisibility = Function() True, .Col0Color = Brushes.LightBlue} Implements ILugBase.Erow

    Public Overridable Property Ecol As New Units.Length(Me, Html.Subscript("e", "col"), "Centroid Offset Along Column Axis",
        "The default is that the centroid of the bolt pattern will be coincident with the centroid of the lug attachment region. Entering a value here will shift the bolt pattern along the bolt pattern column axis.",
        ZalsaDex.PublicConst.Sign.None, "Ecol") With
                    {.SetVisibility = Function() True, .Col0Color = Brushes.LightBlue} Implements ILugBase.Ecol

    ''' <summary>
    ''' BaseOverrideSet stores a written value in DbhValue on the object passed in. No getter
    ''' override is set, unlike PairSpacing.
    ''' </summary>
    Public Overridable Property Dbh As New Units.Length(Me, Html.Subscript($"D", $"bh"), "Bolt Hole Diameter",
        "Diameter of bolt hole", ZalsaDex.PublicConst.Sign.Positive, "Dbh") With
                    {.SetVisibility = Function() True, .BaseOverrideSet = Sub(obj, val) DirectCast(obj, LugBase).DbhValue = val, .Col0Color = Brushes.LightBlue} Implements ILugBase.Dbh
#End Region

    ''' <summary>
    ''' Same pattern as Dbh: a written value is stored in DbValue through BaseOverrideSet, with no
    ''' getter override.
    ''' </summary>
    Public Overridable Property Db As New Units.Length(Me, Html.Subscript($"D", $"b"), "Bolt Nominal Diameter",
        "The nominal bolt diameter.", ZalsaDex.PublicConst.Sign.Positive, "Db") With
                    {.SetVisibility = Function() True, .BaseOverrideSet = Sub(obj, val) DirectCast(obj, LugBase).DbValue = val, .Col0Color = Brushes.LightBlue} Implements ILugBase.Db

    Public Overridable Property IsSlip As New Units.[Boolean](Me, NameOf(IsSlip), "Slip Critical Connection",
                    "Select if the connection is to be designed as a slip critical connection. " &
                    "A normal connection assumes that the bolts take the shear load; however, a slip-critical connection assumes that the " &
                    "bolts are adequately pre-tensioned and that the shear resistance is taken by the friction between the two parts being " &
                    "clamped together. In general it is more conservative to NOT design as a slip critical connection, because in order to be " &
                    "a slip critical connection the designer must ensure that the minimum pretension exists in the bolts." & SlipCriticalRequirements, NameOf(IsSlip)) With
                                        {.SetVisibility = Function() True, .Col0Color = Brushes.LightBlue} Implements ILugBase.IsSlip

    ''' <summary>
    ''' ReadOnly, so the ClsBoltMatl instance is fixed for the lug. The button's text comes from the
    ''' member named ButtonBoltMaterial, and clicks run BoltMatlClick.
    ''' </summary>
    Public Overridable ReadOnly Property BoltMaterial As New ClsBoltMatl
    Public Overridable ReadOnly Property BoltMaterialUI As New UIButton(Me, NameOf(ButtonBoltMaterial), "Bolt", "Click to Select the Bolt Material",
        NameOf(BoltMaterialUI)) With
                    {.Description = "Bolt Material",
                    .ClickMethod = AddressOf BoltMatlClick, .Col0Color = Brushes.LightBlue, .SetVisibility = Function() True}
#End Region

#Region "Local Stress Analysis Properties"

    ''' <summary>
    ''' Public despite the leading underscore. The label embeds a section reference built from
    ''' Ref.Sec, the prompt is Nothing, no SetVisibility lambda is set, and BaseOverride routes the
    ''' value by name to NdValue.
    ''' </summary>
    Public Overridable ReadOnly Property _Nd As Units.Dimensionless = New Units.Dimensionless(Me, Html.Subscript($"N", $"d"), $"Nominal Design Factor {Html.Subscript($"{Ref.Sec}3-1.3")}",
                                   Nothing, ZalsaDex.PublicConst.Sign.None, $"Nd") With {.BaseOverride = NameOf(NdValue)}

    ''' <summary>
    ''' Plain string that starts at "WRC 537", the first of the three choices in
    ''' _LocalStressBasisList. LocalStressBasisUI edits it through NameOf.
    ''' </summary>
    Public Overridable Property LocalStressBasis As String = "WRC 537"

    Public ReadOnly Property _LocalStressBasisList As String() = {"WRC 537", "Line Loads", $"None"}

    Public Overridable ReadOnly Property LocalStressBasisUI As New UIDropDown(Me, NameOf(LocalStressBasis), "Local",
                    "Select the basis to be utilized for the local stress analysis of the lifting device attached to the cylinder. " &
                    "WRC 537 is generally much more thorough and complete, but there are many situations where the parameters of the analysis " &
                    "fall outside of the limits placed within WRC 537.  The line loads method provides a much more simple check, but it's results " &
                    "should be used with caution.  When in doubt, a Finite Element Analysis (FEA) is recommended to verify that a safe design is being " &
                    "utilized.", NameOf(LocalStressBasisUI)) With
                                        {.Description = "Local Stress Analysis Basis", .BindItemSource = "LocalStressBasisList", .Col0Color = Brushes.LightBlue, .SetVisibility = Function() True}

    ''' <summary>
    ''' Drives AllowLocalStressUser: that entry's visibility lambda returns this Value each time it
    ''' runs. Checking the box shows the user allowable, and unchecking it hides the allowable
    ''' again.
    ''' </summary>
    Public Overridable Property AllowLocalStressOverride As New Units.[Boolean](Me, Html.Subscript("σ", "over"), "Override Allow Local Stress",
                    "Override the value used for the allowable local stress. It is recommended that this option only be used by expert users, since " &
                    "changing it can increase the risk.", NameOf(AllowLocalStressOverride)) With
                                        {.SetVisibility = Function() True, .Col0Color = Brushes.LightBlue} Implements ILugBase.AllowLocalStressOverride


    Public Overridable Property AllowLocalStressUser As New Units.Stress(Me, Html.Subscript("σ", "allow"), "Allowable Local Stress",
                    "Enter the allowable local stress to be used when evaluating local stresses that are calculated",
                    ZalsaDex.PublicConst.Sign.None, "AllowLocalStressUser") With
                    {.Col0Color = Brushes.LightBlue, .SetVisibility = Function() AllowLocalStressOverride.Value} Implements ILugBase.AllowLocalStressUser

    ''' <summary>
    ''' Sign.Positive. The prompt suggests 0.4, but the constructor in this file does not assign a
    ''' default.
    ''' </summary>
    Public Overridable Property CoefOfFriction As New Units.Dimensionless(Me, "μ",
            "Coefficient of Friction",
            "Coefficient of Friction between Lifting cable/sling And steel trunnion pipe. There isn't a lot of good published data on what value should be used here, but a typical steel on steel value is 0.4. If lubrication is present, then it might be closer to 0.1.  We recommend 0.4 as a typical value.",
                                   ZalsaDex.PublicConst.Sign.Positive, "CoefOfFriction") With {.SetVisibility = Function() True} Implements ILugBase.CoefOfFriction

#End Region

#Region "Keeper Plate Data"

    ''' <summary>
    ''' Col0Color for Dk, Tko, Tki and IsFPk, read once as each entry initializes. Twk names
    ''' Brushes.LightSalmon directly, so it matches the keeper colour only while ColorKeeper keeps
    ''' its base value.
    ''' </summary>
    Public Overridable ReadOnly Property ColorKeeper As Brush = Brushes.LightSalmon

    Public Overridable Property Dk As New Units.Length(Me, Html.Subscript("D", "k"),
                    "Keeper Plate Outer Diameter",
                    "Outside Diameter of Keeper Plate on the end of the Trunnion Pipe.",
                    ZalsaDex.PublicConst.Sign.Positive, "Dk") With {
                    .SetVisibility = Function() True, .Col0Color = ColorKeeper} Implements ILugBase.Dk

    Public Overridable Property Tko As New Units.Length(Me, Html.Subscript("T", "ko"),
                    "Outer Keeper Plate Thickness",
                    "Thickness of Outer Keeper Plate on the end of the Trunnion Pipe.",
                     ZalsaDex.PublicConst.Sign.Positive, "Tko") With {
                    .SetVisibility = Function() True, .Col0Color = ColorKeeper} Implements ILugBase.Tko


    Public Overridable Property Tki As New Units.Length(Me, Html.Subscript("T", "ki"),
                    "Inner Keeper Plate Thickness",
                    "Thickness of Inner Keeper Plate on the end of the Trunnion Pipe.",
                     ZalsaDex.PublicConst.Sign.Positive, "Tki") With {
                        .SetVisibility = Function() True, .Col0Color = ColorKeeper} Implements ILugBase.Tki

    Public Overridable Property Twk As New Units.Length(Me, Html.Subscript($"T", $"wk"),
                    "Keeper Plate Weld Size",
                    Me.TT_Twk,
                     ZalsaDex.PublicConst.Sign.Positive, $"Twk") With
                     {
                        .SetVisibility = Function() True, .Col0Color = Brushes.LightSalmon} Implements ILugBase.Twk

    Public Overridable ReadOnly Property IsFPk As New Units.[Boolean](Me, Html.Subscript($"IsFP", $"k"),
            "Is Keeper Weld Full-Pen", "Check this option if the keeper plate(s) are attached with full penetration welds and no weld analysis needs to be performed.",
                                        NameOf(IsFPk)) With {
                                        .SetVisibility = Function() True, .Col0Color = ColorKeeper}

#End Region

#Region "Disable Ring Membrane Check Flag"
    ''' <summary>
    ''' ReadOnly Boolean entry, visible on every lug. Unlike the neighbouring groups, it sets no
    ''' Col0Color.
    ''' </summary>
    Public Overridable ReadOnly Property DisableRingCheck As New Units.[Boolean](Me, $"Ring",
            "Disable Ring Bending Check", "Check this option to disable the check of the ring for bending stress.  This might be used if the cylinder has a head or some other internal structure that would indicate that bending of the shell and stiffening ring is not a concern.",
                                                                   NameOf(DisableRingCheck)) With {
                                        .SetVisibility = Function() True}

#End Region

#Region "Private Backing fields used by methods that have ByRef parameters"
    <CodeDom.Compiler.GeneratedCode("Use to help control the upward propogation of events", "1.0")>
    Private _LineModulusRepad As New ClsLineModulus

    <CodeDom.Compiler.GeneratedCode("Use to help control the upward propogation of events", "1.0")>
    Private _LineModulusAttach As New ClsLineModulus
#End Region

#Region "Properties that control WRC 107 orientation in relation to the Attachment"
    ''' <summary>
    ''' Defaults to True and is exposed as ILugBase.HasShackle.
    ''' </summary>
    Public Overridable Property HasShackle As Boolean = True Implements ILugBase.HasShackle

    <CodeDom.Compiler.GeneratedCode("Use to track the axis of the 107 Analysis for the cylinder component", "1.0")>
    Private _CylinderAxisBednar As Axes = Axes.Y

    <CodeDom.Compiler.GeneratedCode("Use to track the axis of the 107 Analysis for the attachment component", "1.0")>
    Private _AttachAxisBednar As Axes = Axes.X

#Region "Properties that provide a cylinder axis from WRC 537 perspective"
    <CodeDom.Compiler.GeneratedCode("Use to track the axis of the 537 Analysis for the cylinder", "1.0")>
    Protected _CylinderAxisWRC As Axes = Axes.X

    <CodeDom.Compiler.GeneratedCode("Use to track the axis of the 537 Analysis for the attachment", "1.0")>
    Protected _AttachAxisWRC As Axes = Axes.Y

#End Region

#Region "Properties that have axial and circumferential values, adjusted after WRC 107 selection"
    <CodeDom.Compiler.GeneratedCode("Use to track the Yukawa chart name, filename and path values", "1.0")>
    Private _AttachLong As New ZalsaDex.Units.Length
    <CodeDom.Compiler.GeneratedCode("Use to track the Yukawa chart name, filename and path values", "1.0")>
    Private _AttachCirc As New ZalsaDex.Units.Length
#End Region

#End Region

    Public Overridable Property Prefix As String = "" Implements ILugBase.Prefix

    '============================================================================================================================
#Region "Check Output Section - In this section, values to be printed to the 'Check:' portion of the user interface are stored"
    ''' <summary>
    ''' A single collection per lug, exposed as ILugBase.CheckOut.
    ''' </summary>
    Public Overridable Property CheckOut As New ClsCheckOutput_Collection Implements ILugBase.CheckOut
#End Region
    '============================================================================================================================

    ''' <summary>
    ''' The attachment buttons show for their own AttachmentType; the cheek plate and stiffener
    ''' buttons show on every lug.
    ''' </summary>
    Protected Overridable ReadOnly Property HasBeam As Boolean
        Get
            ' Each test compares AttachmentType with a single literal, so for any value at most
            ' one of HasBeam, HasCylinder and HasPlate is True. Any other type hides all three
            ' attachment buttons. With the base value "Plate", only AttachPlateUI shows.
            Return AttachmentType = "Beam"
        End Get
    End Property
    Protected Overridable ReadOnly Property HasCylinder As Boolean
        Get
            Return AttachmentType = "Cylinder"
        End Get
    End Property
    Protected Overridable ReadOnly Property HasPlate As Boolean
        Get
            Return AttachmentType = "Plate"
        End Get
    End Property
    ''' <summary>
    ''' Overridable auto-properties fixed at True in the base. The visibility lambdas call these on
    ''' each check, so a subclass that overrides one with False hides the matching button.
    ''' </summary>
    Protected Overridable ReadOnly Property HasCheekPlates As Boolean = True
    Protected Overridable ReadOnly Property HasStiffeners As Boolean = True

    ''' <summary>
    ''' T and Dt read their own stored inches through these.
    ''' </summary>
    Protected Overridable ReadOnly Property TValue As Double
        Get
            Return T.NativeValue
        End Get
    End Property
    Protected Overridable ReadOnly Property DtValue As Double
        Get
            Return Dt.NativeValue
        End Get
    End Property
    ''' <summary>
    ''' Plain storage written by the PairSpacing, Dbh and Db setters. PairSpacing also reads its
    ''' value back from here.
    ''' </summary>
    Public Property PairSpacingValue As Double
    Public Property DbhValue As Double
    Public Property DbValue As Double

    ''' <summary>
    ''' Run on every write of L1 or L2, after which the entry stores the value itself; the base
    ''' does nothing more.
    ''' </summary>
    Protected Overridable Sub SetL1(val As Double)
    End Sub
    Protected Overridable Sub SetL2(val As Double)
    End Sub

    ''' <summary>
    ''' The body runs after every field and property initializer, so each entry already exists when
    ''' its Inches value is set here.
    ''' </summary>
    Public Sub New()
        ' With L2 measured from the top of L1, as its prompt describes, the defaults place the
        ' hole centre 8 + 4 = 12 in up the lug.
        L1.Inches.Value = 8
        L2.Inches.Value = 4
        Hl.Inches.Value = 6
        W1.Inches.Value = 5
        W2.Inches.Value = 0
        ' Assigned to the field directly, matching the first NwList entry.
        _Nw = "Vertical Sides"
        ' T starts at 0.25 in, which satisfies its Sign.Positive rule.
        T.Inches.Value = 0.25
        ' With R = 2 and Dh = 1.6, the hole radius is 0.8, leaving 2 − 0.8 = 1.2 in from the hole
        ' edge to the plate edge.
        Radius.Inches.Value = 2
        Twa.Inches.Value = 0.25
        Dh.Inches.Value = 1.6
        Loads = New ClsPtLoad_Collection
        ' Ws gets a new Length from Units.Length.From.Inches rather than having an existing
        ' entry's Inches set, so the object held in Ws is replaced.
        Ws = Units.Length.From.Inches(6)
        Tcyl.Inches.Value = 0.25
        Dcyl.Inches.Value = 48
        ' The lug starts welded, yet the bolt inputs below still get values: 2 × 2 = 4 bolts at 3
        ' in row and column spacing.
        IsBolt.Value = False
        Nrow.Value = 2
        Ncol.Value = 2
        Srow.Inches.Value = 3
        Scol.Inches.Value = 3
        ' The hole is 1.0625 − 1 = 0.0625 in larger than the nominal bolt diameter set on the next
        ' line.
        Dbh.Inches.Value = 1.0625
        Db.Inches.Value = 1
        ' Assigned last, after every default above has been set.
        DisableValidation = False
    End Sub

End Class
