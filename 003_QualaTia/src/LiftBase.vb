' Holds the shared inputs of a crane lift model: sling and crane distances, weight, centre of
' gravity, the lug and rotation at each lift point, the analysis angle increment, and an optional
' link to a ValretroStack file. Several setters here call Validate. Validate checks values against
' the selected wizard, reconciles linked ValretroStack values through the comparison collection,
' refreshes bound UI properties, rebuilds the lift with Create_LiftSys and asks the parent lift
' system to redraw. DisableValidation keeps Validate from re-entering while it runs and while the
' constructor sets defaults. ValretroStack reads and writes go through the shared ValretroFileIO
' state. The dimension helpers turn the same inputs into Eyeshot dimension entities for two- and
' four-point lifts.
Imports System.IO
Imports System.Windows
Imports System.Windows.Media
Imports System.Windows.Media.Imaging
Imports devDept.Eyeshot
Imports devDept.Eyeshot.Entities
Imports devDept.Eyeshot.Labels
Imports devDept.Geometry
Imports ZalsaDex
Imports ZalsaDex.Units

''' <summary>
''' Concrete lifts supply file I/O, help output and Create_LiftSys, while validation and the
''' ValretroStack round trip live here. Subclasses steer the shared checks through WbPointNum, the
''' Allowed*Lugs lists, LTailEnabled and the overridable Entities_Dimensions.
''' </summary>
<Serializable>
Public MustInherit Class LiftBase
    Inherits WPFNotificationsBase
    Implements ILift, IGridImageSelectionItem

    Public MustOverride Overrides Sub FileIO(prefix As String) Implements ILift.FileIO

    Public MustOverride ReadOnly Property Help(Optional TOCLevel As Integer = 0, Optional HeaderTextHorizontalAlignment As HorizontalAlignment = HorizontalAlignment.Center) As ClsOutput_Collection Implements ILift.Help

    ''' <summary>
    ''' Called near the end of each Validate pass whenever a lift system exists, even when that pass
    ''' has just recorded errors, so an override must cope with invalid inputs.
    ''' </summary>
    Public MustOverride Sub Create_LiftSys() Implements ILift.Create_LiftSys

#Region "Selection"
    ''' <summary>
    ''' Validate compares its Key with the selected wizard name and LiftImage rewrites it. LiftImage
    ''' reads Key with no null check, so this must be set before the image is requested.
    ''' </summary>
    Public Property GridSelectItem As GridSelectImageSettings Implements IGridImageSelectionItem.GridSelectItem

    ''' <summary>
    ''' A new BitmapImage is built on every read, so each binding refresh loads the resource again.
    ''' </summary>
    Public ReadOnly Property KeyDiagram As ImageSource Implements ILift.KeyDiagram
        Get
            ' The pack URI points to an image embedded in the QualaTia assembly, named after
            ' LiftImage.
            Return New BitmapImage(New Uri($"pack://application:,,,/QualaTia;component/Resources/Key Lift/{LiftImage}.png"))
        End Get
    End Property

    Public ReadOnly Property LiftImage As String Implements ILift.LiftImage
        Get
            ' Only a leading "Wiz" is swapped for "Key": a key of "Wiz_Lift_Stack" yields
            ' "Key_Lift_Stack", and a key without that prefix passes through unchanged.
            Return System.Text.RegularExpressions.Regex.Replace(GridSelectItem.Key, "^Wiz", "Key")
        End Get
    End Property
#End Region

    ''' <summary>
    ''' The default echoes the inputs through InputEchoBuilder.Standard. Overrides can replace it.
    ''' </summary>
    Public Overridable Function Generate_Output() As ClsOutput_Collection Implements ILift.Generate_Output
        Return InputEchoBuilder.Standard(Me)
    End Function

    ''' <summary>
    ''' Defaults to zero, and this class never reads it.
    ''' </summary>
    Public Overridable Property SoloPostID As Integer = 0 Implements ILift.SoloPostID

#Region "Basic Lift Inputs"

    Private ReadOnly TT_Wa As String = "Enter the Distance from Lift Pt # 1 to Crane # 1.  If both slings connected to crane # 1 are the same length then Wa and Wb are the same value. The distance is measured between the center of the lifting lug hole and the center of the crane cable."
    ''' <summary>
    ''' The constructor sets 5 ft. Validate requires it above zero for the two- and four-point
    ''' wizards, adds it to Wb to bound Wcog, and uses it for the minimum H.
    ''' </summary>
    Public Property Wa As New Length(Me, Html.Subscript("W", "a"), "Distance from Lift Pt # 1 to Crane # 1", TT_Wa, 1, NameOf(Wa)) With {.SetDefaultFeetMeters = True} Implements ILift.Wa

    ''' <summary>
    ''' Number of lift points the current lift uses. It feeds the Wb description and decides in
    ''' Validate how many of Lug1 to Lug4 must be chosen: the default 4 requires all four, 2
    ''' requires only Lug1 and Lug2, and 0 requires none.
    ''' </summary>
    Protected Property WbPointNum As Integer = 4
    ''' <summary>
    ''' The description is a lambda so it follows WbPointNum; with the default of 4 it reads
    ''' "Distance from Lift Pt # 4 to Crane # 1".
    ''' </summary>
    Public Property Wb As New Length(Me, Html.Subscript("W", "b"), "", "", 1, NameOf(Wb)) With {
        .SetDescription = Function(x As LiftBase) $"Distance from Lift Pt # {x.WbPointNum} to Crane # 1",
        .SetDefaultFeetMeters = True,
        .SetToolTip = Function(x As LiftBase) $"Enter the Distance from Lift Pt # {WbPointNum} to Crane # 1. If both slings connected to crane # 1 are the same length then Wa And Wb are the same value.  The distance is measured between the center of the lifting lug hole And the center of the crane cable."} Implements ILift.Wb

    Private ReadOnly TT_La As String = "The distance from Lifting Pt # 1 And the crane lifting point. The distance Is measured along the X axis, which runs between Lift Pt # 1 and Lift Pt # 2. Ideally the crane point Is located so that it Is directly above the center Of gravity (COG)."
    ''' <summary>
    ''' The four-point dimension drawing uses this as the X position of the crane pick point. The
    ''' constructor sets 10 ft.
    ''' </summary>
    Public Property La As New Length(Me, Html.Subscript("L", "a"), "Distance between Lift Pt # 1 And the Crane Pick Point", TT_La, 1, NameOf(La)) With {.SetDefaultFeetMeters = True} Implements ILift.La

    Private ReadOnly TT_Lb As String = "The distance from Lifting Pt # 4 And the crane lifting point. The distance Is measured along the X axis, which runs between Lift Pt # 1 and Lift Pt # 2.  Ideally the crane point is located so that it Is directly above the center Of gravity (COG)."
    Public Property Lb As New Length(Me, Html.Subscript("L", "b"), "Distance between Lift Pt # 2 And the Crane Pick Point", TT_Lb, 1, NameOf(Lb)) With {.SetDefaultFeetMeters = True} Implements ILift.Lb

    ''' <summary>
    ''' The tooltip comes through a lambda because TT_L is declared after this property, and the
    ''' lambda reads it only when the tooltip is requested.
    ''' </summary>
    Public Property L As New Length(Me, "L", "Distance between Crane # 1 and Crane # 2", "", 1, NameOf(L)) With {.SetDefaultFeetMeters = True,
        .SetToolTip = Function(x As LiftBase) x.TT_L} Implements ILift.L
    ''' <summary>
    ''' The interpolation runs once during field initialisation, after L has been built. The text
    ''' therefore holds L's string form at that moment and does not follow later edits.
    ''' </summary>
    Private ReadOnly TT_L As String = $"The distance between Crane # 1 and Crane # 2.  Normal practice Is To Set up the cranes so that the Center Of Gravity (COG) Is at the mid-point between these two cranes ({L}/2)."

    ''' <summary>
    ''' The description comes from HDescription, so a subclass can reword it by assigning that
    ''' property.
    ''' </summary>
    Public Property H As New Length(Me, "H", "", "", 1, NameOf(H)) With {.SetDefaultFeetMeters = True,
        .SetDescription = Function(x As LiftBase) x.HDescription,
        .SetToolTip = Function(x As LiftBase) x.TT_h} Implements ILift.H
    Public Property HDescription As String = "Vertical Distance from Lifting Lug Hole To Crane(s)"
    ''' <summary>
    ''' Like TT_L, this text is fixed when the object is built, with Wa and Wb inserted in their
    ''' string form at that time.
    ''' </summary>
    Private ReadOnly TT_h As String = $"The vertical distance between the lifting lug hole And the crane lifting point. The crane lifting point Is normally a hook, ring Or some other similar attachment point from the slings To the crane.  Good practice Is To use a 60 Degree angle between the sling And horizontal.  This works out To be the greater Of {Wa}/0.5 Or {Wb}/0.5."

    Private Const TT_hb As String = "The vertical distance between the Lift Pt # 1 and Lift Pt # 2.  This Is the distance in the Y direction that separates the two lifting points.  Entering a positive value results In Lift Pt 2 being higher than Lift Pt 1, And a negative value results In Lift Pt 2 being lower than lift pt 1."

    ''' <summary>
    ''' The constructor sets 5 ft. Validate applies no range check to it, so zero and negative
    ''' values pass.
    ''' </summary>
    Public Property Hb As New Length(Me, Html.Subscript("H", "b"), "Vertical Distance from Lifting Pt # 1 to Lifting Pt # 2", TT_hb, 1, NameOf(Hb)) With {.SetDefaultFeetMeters = True} Implements ILift.Hb

    Private Const TT_Enabled As String = "If the field Is Not enabled, it Is because it has been linked To a ValretroStack file.  Remove this link To enable this field again."

    ''' <summary>
    ''' Editability comes from LcogEnable. The description and tooltip come from public properties
    ''' that a subclass can reassign.
    ''' </summary>
    Public Property Lcog As New Length(Me, Html.Subscript("L", "cog"), "", "", 1, NameOf(Lcog)) With {.SetDefaultFeetMeters = True,
        .SetDescription = Function(x As LiftBase) x.LcogDescription,
        .SetEnable = Function(x As LiftBase) x.LcogEnable,
        .SetToolTip = Function(x As LiftBase) x.LCogTT} Implements ILift.Lcog
    Public Property LcogDescription As String = "Distance from Lift Pt 1 To COG along the length"

    ''' <summary>
    ''' Built once at construction with TT_Enabled appended, so the link note is part of the text
    ''' whether or not the field is enabled.
    ''' </summary>
    Public Property LCogTT As String = $"The distance from Lift Pt 1 And the Center Of Gravity (COG), along the axis between the two cranes.  Typically this would be L/2. {TT_Enabled}"

    Private ReadOnly Property LcogEnable() As Boolean
        Get
            ' The field is disabled only when the stack wizard is active, the link is on, the
            ' linked file exists, and the "Lift.COG" row is not set to use the ValretroStack
            ' value.
            Return Not (MainMenuGlobal.LiftSys?.Wiz_Selected = "Wiz_Lift_Stack" And IsValretroStackLink AndAlso
                File.Exists(ValretroStackFile) AndAlso Not ValretroStackComparison.GetUseValretroStackValue("Lift.COG"))
        End Get
    End Property

    Private ReadOnly TT_WCog As String = $"The distance from Lift Pt 1 To the Center Of Gravity (COG), along the axis perpendicular To the axis between the two cranes.  Typically this would be equal To {Wa}."
    Public Overridable Property Wcog As New Length(Me, Html.Subscript("W", "cog"), "Distance from Lift Pt 1 To COG along the width", TT_WCog, 1, NameOf(Wcog)) With {.SetDefaultFeetMeters = True} Implements ILift.Wcog

    Public ReadOnly Property WtEnabled As Boolean
        Get
            ' A Demo licence locks the weight whatever the wizard, in step with the fixed value
            ' that BaseOverrideGet returns.
            If SecurityLibrary.LicenseLevel = "Demo" Then Return False
            Select Case MainMenuGlobal.LiftSys.Wiz_Selected
                Case "Wiz_Lift_Stack"
                    ' The weight stays editable unless all three hold: the link is on, the file
                    ' exists and the "Lift.Wt" row uses the ValretroStack value. Because of
                    ' OrElse, the file is probed only when linked and the comparison is queried
                    ' only when the file exists.
                    Return Not IsValretroStackLink OrElse Not File.Exists(ValretroStackFile) OrElse Not ValretroStackComparison.GetUseValretroStackValue("Lift.Wt")
                Case Else
                    Return True
            End Select
        End Get
    End Property
    Private Const TT_Wt As String = "Enter the total lifting weight To be considered.  This Is the weight that will be used For the calculations, no other safety factor will be applied To the weight itself.  All safety factors are applied To the stress calculations per ASME BTH-1; therefore, If any additional impact factors Or special considerations are required, please apply those factors To the weight which Is entered here.  Also, the rigging weight (Cables, Slings, spreader beams, etc.) should be included  weight As well.If the field Is Not enabled, it Is because it has been linked To a ValretroStack file.  Remove this link To enable this field again."
    ''' <summary>
    ''' Validate requires more than zero pounds. When linked in stack mode, the weight must also
    ''' equal the ValretroStack weight.
    ''' </summary>
    Public Property Wt As New Weight(Me, "Wt", "Total Lifting Weight", "Enter the total lifting weight To be considered.  This Is the weight that will be used For the calculations, no other safety factor will be applied To the weight itself.  All safety factors are applied To the stress calculations per ASME BTH-1; therefore, If any additional impact factors Or special considerations are required, please apply those factors To the weight which Is entered here.  Also, the rigging weight (Cables, Slings, spreader beams, etc.) should be included  weight As well. " & TT_Enabled, 1, NameOf(Wt)) With {
         .SetEnable = Function(x As LiftBase) x.WtEnabled,
         .BaseOverrideGet = Function(x As LiftBase) As Double
                                ' Under a Demo licence every read of the base value gives 5678 in
                                ' place of the stored value, whatever the user entered.
                                If SecurityLibrary.LicenseLevel = "Demo" Then
                                    Return 5678
                                End If
                                Return x.Wt.NativeValue
                            End Function} Implements ILift.Wt

#End Region

#Region "Lugs"

#Region "Lugs To Use"

    Public ReadOnly Property Lug_List As IEnumerable(Of String)
        Get
            ' The list always starts with "None", followed by the key of each lift-system lug
            ' whose type is in NonCylinderLugs, in the lift system's order. Lug1UI to Lug4UI bind
            ' to it by name.
            Return (New String() {"None"}).Concat(From x In MainMenuGlobal.LiftSys.Lugs Where x.SelectedID.In(NonCylinderLugs) Select x.Key)
        End Get
    End Property

    ''' <summary>
    ''' Each lug is revalidated and raises a change for WhereLugUsed, so that binding re-reads after
    ''' the lug at a point changes.
    ''' </summary>
    Private Sub UpdateLugLiftPoints()
        For Each lifter In MainMenuGlobal.Lugs
            lifter.Validate()
            lifter.RaisePropertyChanged(NameOf(lifter.WhereLugUsed))
        Next
    End Sub

    ''' <summary>
    ''' The argument is ByRef and callers pass a property, so Visual Basic copies the result back
    ''' into that property. Merely reading Lug1 to Lug4 therefore clears a selection whose type has
    ''' left NonCylinderLugs.
    ''' </summary>
    Private Function FixLug(ByRef changeLug As ClsLug) As String
        Dim legalLugs = From x In MainMenuGlobal.LiftSys.Lugs Where x.SelectedID.In(NonCylinderLugs)

        'the lug no longer matches type.
        If changeLug.NotIn(legalLugs) Then changeLug = Nothing
        ' An empty selection gives "None", which matches the first entry of Lug_List, so the
        ' drop-down still shows a listed item.
        Return If(changeLug IsNot Nothing, changeLug.Key, "None")
    End Function

    Public Property Lug1Selected As ClsLug Implements ILift.Lug1Selected

    ''' <summary>
    ''' String form of Lug1Selected used by the drop-down. Reading it may clear the selection
    ''' through FixLug.
    ''' </summary>
    Public Property Lug1 As String
        Get
            Return FixLug(Lug1Selected)
        End Get
        Set(value As String)
            ' A key not found among the lugs, including "None", leaves the selection as Nothing.
            ' Validate then records the missing-lug error, and UpdateLugLiftPoints refreshes every
            ' lug.
            Lug1Selected = MainMenuGlobal.Lugs.FirstOrDefault(Function(lugTemp As ClsLug) lugTemp.Key = value)
            Validate()
            UpdateLugLiftPoints()
        End Set
    End Property
    ''' <summary>
    ''' The value and item list are bound by property name strings, so Lug1 and Lug_List must keep
    ''' those names.
    ''' </summary>
    Public Property Lug1UI As UIDropDown = New UIDropDown(Me, NameOf(Lug1), NameOf(Lug1), "The Lug To be used at lift point # 1", "Lug1UI") With {.Description = "Select Lug For Lift Point # 1", .BindItemSource = "Lug_List"}

    Public Property Lug2Selected As ClsLug Implements ILift.Lug2Selected

    Public Property Lug2 As String
        Get
            Return FixLug(Lug2Selected)
        End Get
        Set(value As String)
            ' With no lift system the null-conditional yields Nothing, so the selection is
            ' cleared.
            Lug2Selected = MainMenuGlobal.LiftSys?.Lugs.FirstOrDefault(Function(lugTemp As ClsLug) lugTemp.Key = value)
            Validate()
            UpdateLugLiftPoints()
        End Set
    End Property
    Public Property Lug2UI As UIDropDown = New UIDropDown(Me, NameOf(Lug2), NameOf(Lug2), "The Lug To be used at lift point # 2", "Lug2UI") With {.Description = "Select Lug For Lift Point # 2", .BindItemSource = "Lug_List"}

    Public Property Lug3Selected As ClsLug Implements ILift.Lug3Selected

    Public Property Lug3 As String
        Get
            Return FixLug(Lug3Selected)
        End Get
        Set(value As String)
            Lug3Selected = MainMenuGlobal.LiftSys?.Lugs.FirstOrDefault(Function(lugTemp As ClsLug) lugTemp.Key = value)
            Validate()
            UpdateLugLiftPoints()
        End Set
    End Property

    Public Property Lug3UI As UIDropDown = New UIDropDown(Me, NameOf(Lug3), NameOf(Lug3), "The Lug To be used at lift point # 3", "Lug3UI") With {.Description = "Select Lug For Lift Point # 3", .BindItemSource = "Lug_List"}

    Public Property Lug4Selected As ClsLug Implements ILift.Lug4Selected

    Public Property Lug4 As String
        Get
            Return FixLug(Lug4Selected)
        End Get
        Set(value As String)
            Lug4Selected = MainMenuGlobal.LiftSys?.Lugs.FirstOrDefault(Function(lugTemp As ClsLug) lugTemp.Key = value)
            Validate()
            UpdateLugLiftPoints()
        End Set
    End Property
    Public Property Lug4UI As UIDropDown = New UIDropDown(Me, NameOf(Lug4), NameOf(Lug4), "The Lug To be used at lift point # 4", "Lug4UI") With {.Description = "Select Lug For Lift Point # 4", .BindItemSource = "Lug_List"}

    Public ReadOnly Property LugSelections As IEnumerable(Of ClsLug) Implements ILift.LugSelections
        Get
            ' Always four entries in point order, and any of them can be Nothing even when
            ' WbPointNum is smaller.
            Return New ClsLug() {Lug1Selected, Lug2Selected, Lug3Selected, Lug4Selected}
        End Get
    End Property

    Private ReadOnly tt_rot As String = ValretroFunctions.MultiLine({"Enter the rotation about the axis specified In degrees (Select lug To edit)."})

#Region "Lift Point 1"
    Public ReadOnly Property Rotation1 As String
        Get
            ' Index 0 is read with no count check, so a non-empty point list is assumed. A missing
            ' lift system or point list yields Nothing through the null-conditional chain.
            Return MainMenuGlobal.LiftSys?.LiftPts?(0).RotationDescription
        End Get
    End Property

    ''' <summary>
    ''' Enabled only while point 1 has a lug. The button text binds to Rotation1.
    ''' </summary>
    Public Property Rotation1UI As New UIButton(Me, NameOf(Rotation1), NameOf(Rotation1), "Enter the rotation In degrees For the lug used at lift point 1", "Rotation1UI") With {.Description = "Rotation Of Lug 1", .ClickMethod = AddressOf Rotation1Click,
            .SetEnable = Function(x As LiftBase) x.Lug1Selected IsNot Nothing}
    Private Sub Rotation1Click()
        Dim LPtCollection = MainMenuGlobal.LiftSys.LiftPts
        ' The editor is handed the first lift point object itself. Validate then runs so that any
        ' rotation change reaches Create_LiftSys and the redraw.
        WPFUserInput.Edit(LPtCollection(0), "Lifting Lug Rotation", "Parameters", "Description", "Value", "Units", True, True, True, True, 10, True, FileMgmt.LiftForm)
        Validate()
    End Sub
#End Region

#Region "Lift Point 2"
    Public ReadOnly Property Rotation2 As String
        Get
            Return MainMenuGlobal.LiftSys?.LiftPts?(1).RotationDescription
        End Get
    End Property


    ''' <summary>
    ''' Same pattern as point 1, enabled only while point 2 has a lug.
    ''' </summary>
    Public Property Rotation2UI As New UIButton(Me, NameOf(Rotation2), NameOf(Rotation2), "Enter the rotation In degrees For the lug used at lift point 2", "Rotation2UI") With {.Description = "Rotation Of Lug 2", .ClickMethod = AddressOf Rotation2Click,
            .SetEnable = Function(x As LiftBase) x.Lug2Selected IsNot Nothing}
    Private Sub Rotation2Click()
        Dim LPtCollection = MainMenuGlobal.LiftSys.LiftPts
        WPFUserInput.Edit(LPtCollection(1), "Lifting Lug Rotation", "Parameters", "Description", "Value", "Units", True, True, True, True, 10, True, FileMgmt.LiftForm)
        Validate()
    End Sub
#End Region

#Region "Lift Point 3"
    Public ReadOnly Property Rotation3 As String
        Get
            ' Guards on Count > 2, so a two-point list shows no text for point 3 and the If
            ' returns Nothing.
            Return If(MainMenuGlobal.LiftSys?.LiftPts?.Count > 2, MainMenuGlobal.LiftSys?.LiftPts?(2).RotationDescription, Nothing)
        End Get
    End Property

    Public Property Rotation3UI As New UIButton(Me, NameOf(Rotation3), NameOf(Rotation3), "Enter the rotation In degrees For the lug used at lift point 3", "Rotation3UI") With {.Description = "Rotation Of Lug 3", .ClickMethod = AddressOf Rotation3Click,
            .SetEnable = Function(x As LiftBase) x.Lug3Selected IsNot Nothing}
    Private Sub Rotation3Click()
        Dim LPtCollection = MainMenuGlobal.LiftSys.LiftPts
        ' No count check here; the button that calls this is enabled only while Lug3Selected is
        ' set.
        WPFUserInput.Edit(LPtCollection(2), "Lifting Lug Rotation", "Parameters", "Description", "Value", "Units", True, True, True, True, 10, True, FileMgmt.LiftForm)
        Validate()
    End Sub
#End Region

#Region "Lift Point 4"
    Public ReadOnly Property Rotation4 As String
        Get
            ' Needs Count > 3 before index 3 is touched; a three-point list gives Nothing.
            Return If(MainMenuGlobal.LiftSys?.LiftPts?.Count > 3, MainMenuGlobal.LiftSys?.LiftPts?(3).RotationDescription, Nothing)
        End Get
    End Property


    Public Property Rotation4UI As New UIButton(Me, NameOf(Rotation4), NameOf(Rotation4), "Enter the rotation In degrees For the lug used at lift point 4", "Rotation4UI") With {.Description = "Rotation Of Lug 4", .ClickMethod = AddressOf Rotation4Click,
            .SetEnable = Function(x As LiftBase) x.Lug4Selected IsNot Nothing}
    Private Sub Rotation4Click()
        Dim LPtCollection = MainMenuGlobal.LiftSys.LiftPts
        ' Like the other rotation handlers, this edits the lift point in place and then
        ' revalidates.
        WPFUserInput.Edit(LPtCollection(3), "Lifting Lug Rotation", "Parameters", "Description", "Value", "Units", True, True, True, True, 10, True, FileMgmt.LiftForm)
        Validate()
    End Sub
#End Region

#End Region

    Private ReadOnly TT_tail As String = $"Distance from the bottom Of the Structure To the center Of the lug hole used For tailing.  The distance Is measured along the X axis.{TT_Enabled}"
    ''' <summary>
    ''' Editability comes from LTailEnabled, which subclasses may override.
    ''' </summary>
    Public Property Ltail As New Length(Me, Html.Subscript("L", "tail"), "Distance from bottom Of Structure To tailing point", TT_tail, 1, NameOf(Ltail)) With {.SetDefaultFeetMeters = True,
        .SetEnable = Function(x As LiftBase) x.LTailEnabled} Implements ILift.Ltail
    Private _LTailEnabled As Boolean = True
    ''' <summary>
    ''' This class never writes the backing field, so it returns True unless an override changes
    ''' that.
    ''' </summary>
    Public Overridable ReadOnly Property LTailEnabled As Boolean
        Get
            Return _LTailEnabled
        End Get
    End Property

    Private ReadOnly TT_Llift As String = "The distance from the bottom Of the Structure To the center Of the pipe stub trunnions.  The distance Is measured along the X axis.If the field Is Not enabled, it Is because it has been linked To a ValretroStack file.  Remove this link To enable this field again."

    Public Property Llift As New Length(Me, Html.Subscript("L", "lift"), "Distance from bottom Of Structure To lifting point", TT_Llift, 1, NameOf(Llift)) With {.SetDefaultFeetMeters = True,
        .SetEnable = Function(x As LiftBase) x.LLiftEnabled} Implements ILift.Llift

    Public ReadOnly Property LLiftEnabled As Boolean
        Get
            Select Case MainMenuGlobal.LiftSys.Wiz_Selected
                Case "Wiz_Lift_Stack"
                    ' In the stack wizard the field locks only when linked, the file exists and
                    ' the "Lift.LiftUpr" row uses the ValretroStack value. The first And evaluates
                    ' both sides, so File.Exists runs even when unlinked.
                    Return Not (IsValretroStackLink And File.Exists(ValretroStackFile) AndAlso ValretroStackComparison.GetUseValretroStackValue("Lift.LiftUpr"))
                Case Else
                    Return True
            End Select
        End Get
    End Property

    ''' <summary>
    ''' This class never assigns these lists. It reads AllowedLiftLugs and AllowedTailLugs in
    ''' LiftLug, TailLug and their item lists.
    ''' </summary>
    Protected Property AllowedLiftLugs As IEnumerable(Of String)
    Protected Property AllowedTailLugs As IEnumerable(Of String)
    Protected Property AllowedLugs As IEnumerable(Of String)

    ''' <summary>
    ''' These are the only lug types that Lug_List offers and FixLug keeps.
    ''' "Lug_Cylinder_Longitudinal", which Validate checks in stack mode, is not among them.
    ''' </summary>
    Public Property NonCylinderLugs As IEnumerable(Of String) = {"Lug_IBeam_Parallel", "Lug_IBeam_Lapped", "Lug_IBeam_Transverse", "Lug_IBeam_End", "Lug_Channel_Web", "Lug_Channel_End",
        "Lug_Plate_Parallel", "Lug_Plate_Perpendicular"}

    Public Property LiftLug As String
        Get
            ' Lug1 is read as the lifting lug here. A lug whose type has left AllowedLiftLugs is
            ' cleared from Lug1Selected directly.
            Dim legalLugs = From x In MainMenuGlobal.LiftSys.Lugs Where x.SelectedID.In(AllowedLiftLugs) Select x
            'the lug no longer matches type.
            If Lug1Selected.NotIn(legalLugs) Then Lug1Selected = Nothing
            Return If(Lug1Selected?.Key, "None")
        End Get
        Set(value As String)
            ' A null value becomes "None", which the Lug1 setter turns into no selection before
            ' validating.
            Lug1 = If(value, "None")
        End Set
    End Property

    Public ReadOnly Property LiftLugList As IEnumerable(Of String)
        Get
            ' Same shape as Lug_List: "None" first, then the key of each lug whose type is in
            ' AllowedLiftLugs.
            Return (New String() {"None"}).Concat(From x In MainMenuGlobal.Lugs Where x.SelectedID.In(AllowedLiftLugs) Select x.Key)
        End Get
    End Property

    Private _TT_Lug As String = ValretroFunctions.MultiLine({"Select the lug that Is To be used For this Lifting Point"})
    Public ReadOnly Property TT_Lug As String
        Get
            Return _TT_Lug
        End Get
    End Property

    ''' <summary>
    ''' The green first-column colour is shared with LiftSpreader, pairing the lifting-crane rows.
    ''' </summary>
    Public Property LiftLugUI As New UIDropDown(Me, NameOf(LiftLug), NameOf(LiftLug), TT_Lug, "LiftLugUI") With {.Description = "Lugs To use For the Lifting crane", .BindItemSource = "LiftLugList",
            .Col0Color = Brushes.LightGreen}

    ''' <summary>
    ''' Shown only when the lug at point 1 has more than one load point.
    ''' </summary>
    Public Property LiftSpreader As New Units.Boolean(Me, "LiftSpread", "Use Spreader on Lifting Crane", "Check this box if a spreader beam is used for the lifting crane.  If no spreader used, the the lift cables go up to a single pick point at the lifting crane.", NameOf(LiftSpreader)) With
            {.SetVisibility = Function(x As LiftBase) x.Lug1Selected?.SelectedLug?.LoadPoints?.Count() > 1, .Col0Color = Brushes.LightGreen}

    Public Property TailLug As String
        Get
            ' Lug2 is read as the tailing lug, and Lug2Selected is cleared the same way LiftLug
            ' clears Lug1Selected.
            Dim legalLugs = From x In MainMenuGlobal.LiftSys.Lugs Where x.SelectedID.In(AllowedTailLugs) Select x
            'the lug no longer matches type.
            If Lug2Selected.NotIn(legalLugs) Then Lug2Selected = Nothing
            Return If(Lug2Selected?.Key, "None")
        End Get
        Set(value As String)
            Lug2 = value
        End Set
    End Property


    Public ReadOnly Property TailLugList As IEnumerable(Of String)
        Get
            ' "None" first, then the key of each lug whose type is in AllowedTailLugs.
            Return (New String() {"None"}).Concat(From x In MainMenuGlobal.Lugs Where x.SelectedID.In(AllowedTailLugs) Select x.Key)
        End Get
    End Property

    Public Property TailLugUI As New UIDropDown(Me, NameOf(TailLug), NameOf(TailLug), TT_Lug, "TailLugUI") With {.Description = "Lug To use For the Tailing crane", .BindItemSource = "TailLugList", .Col0Color = Brushes.LightCoral}
    ''' <summary>
    ''' Visible only when the point 2 lug has more than one load point. Coral marks the
    ''' tailing-crane rows, as in TailLugUI.
    ''' </summary>
    Public Property TailSpreader As New Units.Boolean(Me, "TailSpread", "Use Spreader on Tailing Crane", "Check this box if a spreader beam is used for the tailing crane.  If no spreader used, the the lift cables go up to a single pick point at the tailing crane.", NameOf(TailSpreader)) With
      {.SetVisibility = Function(x As LiftBase) x.Lug2Selected?.SelectedLug?.LoadPoints?.Count() > 1, .Col0Color = Brushes.LightCoral}

#End Region

#Region "Angles to use in lift"

    ''' <summary>
    ''' The choices that IncUI offers. Zero is the only value that lets a
    ''' "Lug_Cylinder_Longitudinal" lifting lug pass Validate.
    ''' </summary>
    Public ReadOnly Property List_ang As IEnumerable(Of Double) = {0, 5, 10, 22.5, 45, 90}
    Private Const TT_ang As String = "The Structure will be rotated from 0 deg To 90 degree In the increments that are selected In this entry.  For example If a value Of 22.5 Deg Is selected, Then the Structure Is evaluated at 0, 22.5, 45, 67.5 And 90 Deg.  The angles are measured relative To the horizontal, so 0 degree Is the Structure lying On the ground And 90 degrees Is the Structure completely upright And vertical. Recommended value Is 22.5 Deg increments, which usually captures the worst cases Of Loadings acting On the lifting lugs. If you do not wish to rotate the structure to the vertical and only want to analyze it in the horizontal position (such as a horizontal pressure vessel), then specify 0 and the structure will not be rotated."
    ''' <summary>
    ''' Defaults to 5 degrees, one of the List_ang entries.
    ''' </summary>
    Private _Increment As Double = 5
    Public Property Increment As Double
        Get
            Return _Increment
        End Get
        Set(value As Double)
            ' Setting it revalidates at once, because the cylinder-lug check in Validate depends
            ' on it.
            _Increment = value
            Validate()
        End Set
    End Property
    Public Property IncUI As UIDropDown = New UIDropDown(Me, NameOf(Increment), "Inc", TT_ang, "IncUI") With {.Description = "Angle Increment For Lifting Analysis", .BindItemSource = "List_ang"}

#End Region

#Region "ValretroStack Link"

    ''' <summary>
    ''' Read as a Boolean by Validate, the enable rules and UI visibility. When it is on and the
    ''' file is absent, Validate records an error on ValretroStackFileText.
    ''' </summary>
    Public Property IsValretroStackLink As New Units.Boolean(Me, "MS Link", "Manually Link To a ValretroStack File?", "Check this box If you would Like To link this QualaTia analysis To a ValretroStack file.  If it Is checked Then the ValretroStack file must be designated And Then this application will identify inconsistencies between the data In ValretroStack And QualaTia.", NameOf(IsValretroStackLink)) Implements ILift.IsValretroStackLink

    Public Property ValretroStackFileSupported As Boolean = False Implements ILift.ValretroStackFileSupported

    ''' <summary>
    ''' "File Missing" is the sentinel for no linked file. ValretroStackFileText matches it
    ''' regardless of case.
    ''' </summary>
    Private _ValretroStackFile As String = "File Missing"
    Public Property ValretroStackFile As String Implements ILift.ValretroStackFile
        Get
            Return _ValretroStackFile
        End Get
        Set(value As String)
            ' Assigning a path revalidates. In the stack wizard with the link on, that re-reads
            ' the file and refreshes the comparison.
            _ValretroStackFile = value
            Validate()
        End Set
    End Property
    Public ReadOnly Property ValretroStackFileText As String
        Get
            If ValretroStackFile.ToLower = "file missing" Then Return "File Missing"
            ' Any other path is shortened to its file name after a "...\" prefix:
            ' "folder\stack.txt" displays as "...\stack.txt".
            Return $"...\{Path.GetFileName(ValretroStackFile)}"
        End Get
    End Property

    Private ReadOnly TT_MS As String = "If you are a ValretroStack user, Then you can link this file To a ValretroStack file, And keep from entering some duplicate information.  Please note that the values changed In this analysis, will also change the ValretroStack input file also."
    ''' <summary>
    ''' The button label binds to ValretroStackFileText, and the button shows only while the link
    ''' box is ticked.
    ''' </summary>
    Public Property ValretroStackFileUI As New UIButton(Me, NameOf(ValretroStackFileText), "MS File", TT_MS, "ValretroStackFileUI") With {.ClickMethod = AddressOf ValretroStackFileClick,
            .SetVisibility = Function(x As LiftBase) x.IsValretroStackLink, .Description = "ValretroStack File Manually Linked"}

    Public Sub ValretroStackFileClick()
        Dim x As New WPFValretroStackFile
        ' The form receives the current path, and Validate runs afterwards whatever the form did.
        x.LaunchForm(ValretroStackFile)
        Validate()
    End Sub

    ''' <summary>
    ''' The mode is upper-cased, so "read" and "Read" both work. ReadOrWrite is shared state in
    ''' ValretroFileIO, so this call also sets the mode for any later LineIO calls.
    ''' </summary>
    Public Sub FileIOValretroStack(ReadOrWrite1 As String) Implements ILift.FileIOValretroStack
        ValretroFileIO.ReadOrWrite = ReadOrWrite1
        ValretroFileIO.ReadOrWrite = UCase(ValretroFileIO.ReadOrWrite)

        Dim FileNumber As Integer
        Try
            ' Peeks at the first two input fields only to detect an older file. Choosing "No" in
            ' the prompt leaves the method before anything is read, so ValretroStackLift keeps its
            ' previous values.
            If ValretroFileIO.ReadOrWrite = "READ" Then
                ' FreeFile supplies an unused number for the Visual Basic file functions used
                ' below.
                FileNumber = FreeFile()
                FileOpen(FileNumber, ValretroStackFile, OpenMode.Input, OpenAccess.Read)
                Seek(FileNumber, 1) 'sets the file pointer to line #1
                Dim VersionNum As String = ""
                Dim TestStr As String = ""
                ' Input reads delimited fields in order, so the first field is taken as a label
                ' and the second as the version.
                FileSystem.Input(FileNumber, TestStr)
                FileSystem.Input(FileNumber, VersionNum)
                FileClose(FileNumber)
                TestStr = Trim(UCase(TestStr))
                If (TestStr.Contains("VERSION")) And (VersionNum < "1.0.0.0") Then
                    ' Only the No answer leaves; any other result carries on to the read.
                    If ValretroBox.Show($"This file was created In earlier Of the software.  Since the formatting Of the input file has changed somewhat, we recommend changing the name so that the original file will Not be altered.{Environment.NewLine}{Environment.NewLine} Would you Like To proceed With saving the file With the New name?", "", MessageBoxButton.YesNo, MessageBoxImage.Information, MessageBoxResult.None, "Yes", "No", "Cancel") = MessageBoxResult.No Then
                        Exit Sub
                    End If
                End If
            End If
        Catch ex As Exception
            Throw
        Finally
            FileClose(FileNumber)
        End Try

        If ValretroFileIO.ReadOrWrite = "WRITE" Then
            ' A write starts from an empty writer list, so only the lines issued below reach the
            ' file.
            ValretroFileIO.FileIOWriterList.Clear()
        Else
            ' Reading loads the whole stack file into ValretroFileIO. The LineIO and
            ' ValretroStackLift.FileIO calls that follow then pull values from it.
            FileIOUpdater.LugListUpdate()
            ValretroFileIO.ReadFile(ValretroStackFile, True)
        End If
        Try
            Dim FBExtension As String = ""

            'first save the version number of the software used to crearte the file.
            If ValretroFileIO.ReadOrWrite = "WRITE" Then ValretroFileIO.LineIO("VersionNum", Valretro_ApplicationInfo.AppInfo.CurrentVersion.ToString, "")

            'units
            ValretroFileIO.LineIO("Units", GlobalVars.UnitsGlobal, "ENGLISH")

            ' ValretroStackLift exchanges its values in whichever mode was set at the top, using
            ' an empty prefix.
            ValretroStackLift.FileIO(FBExtension)

            'Write the output to the file.
            If ValretroFileIO.ReadOrWrite = "WRITE" Then ValretroFileIO.FileIOWriter(ValretroStackFile)
        Catch ex As Exception
            Throw
        Finally
            FileClose(FileNumber)
        End Try
    End Sub

    ''' <summary>
    ''' Holds the values read from the ValretroStack file. ValretroStackComparisonUpdate compares
    ''' against it, and UpdateValretroStackFile copies accepted inputs into it.
    ''' </summary>
    Public Property ValretroStackLift As New ClsLift(Me) Implements ILift.ValretroStackLift
    'this is the comparsion used when creating the app for the first time.
    Protected ReadOnly Property ValretroStackComparisionBase As ClsMSDiff_Collection
        Get
            ' Each row pairs a label and display unit with a key string of the kind that
            ' UpdateMSDiff, GetQualaTiaValue and UpdateEntry take. A new collection is built on
            ' every read.
            Return New ClsMSDiff_Collection From {
                {"Tailing Dist from Bottom", PublicUnits.Unit.Length.Ft_m_3places, "Lift.LiftLwr", True},
                {"Lifting Dist from Bottom", PublicUnits.Unit.Length.Ft_m_3places, "Lift.LiftUpr", True},
                {"Weight", PublicUnits.Unit.Weight.Lb_Kg.Places0, "Lift.Wt", False},
                {"Center Of Gravity Dist from Bottom", PublicUnits.Unit.Length.Ft_m_3places, "Lift.COG", False},
                {"Tailing Cylinder OD", PublicUnits.Unit.Length.In_mm, "Lift.Tail_Dcyl", False},
                {"Tailing Cylinder Thickness", PublicUnits.Unit.Length.In_mm, "Lift.Tail_Tcyl", False},
                {"Tailing Offset from Center line", PublicUnits.Unit.Length.In_mm, "Lift.LwrRadOffset", True},
                {"Lifting Cylinder OD", PublicUnits.Unit.Length.In_mm, "Lift.Lift_Dcyl", False},
                {"Lifting Cylinder Thickness", PublicUnits.Unit.Length.In_mm, "Lift.Lift_Tcyl", False}}
        End Get
    End Property

    ''' <summary>
    ''' Starts as an empty collection. It is the one object that the dialog, Validate and the enable
    ''' rules all query.
    ''' </summary>
    Public Overridable ReadOnly Property ValretroStackComparison As New ClsMSDiff_Collection

    Public ReadOnly Property ValretroStackComparisonText As String
        Get
            ' Renders the count into a label such as "2 Conflicts" for the comparison button.
            Return $"{ValretroStackComparison.Conflicts} Conflicts"
        End Get
    End Property

    Public ReadOnly Property StackLiftLug() As ILugBase
        Get
            ' In stack mode the lug at point 1 is the lifting lug. With no lug chosen this returns
            ' Nothing, which skips the lug rows in the comparison.
            If Lug1Selected Is Nothing Then Return Nothing
            Return Lug1Selected.SelectedLug
        End Get
    End Property

    Public ReadOnly Property StackTailLug() As ILugBase
        Get
            ' Point 2 holds the tailing lug, and Nothing likewise skips its rows.
            If Lug2Selected Is Nothing Then Return Nothing
            Return Lug2Selected.SelectedLug
        End Get
    End Property

    ''' <summary>
    ''' Re-reads the stack file when it exists, then refreshes each pair of QualaTia and stack
    ''' values. Lengths are in feet, weight in pounds and lug dimensions in inches.
    ''' </summary>
    Protected Sub ValretroStackComparisonUpdate()
        If File.Exists(ValretroStackFile) Then FileIOValretroStack("READ")
        With ValretroStackComparison
            .UpdateMSDiff("Lift.LiftLwr", Ltail.Feet, ValretroStackLift.LiftLwr)
            .UpdateMSDiff("Lift.LiftUpr", Llift.Feet, ValretroStackLift.LiftUpr)
            .UpdateMSDiff("Lift.Wt", Wt.Lb, ValretroStackLift.Wt)
            .UpdateMSDiff("Lift.COG", Lcog.Feet, ValretroStackLift.COG)

            If StackLiftLug IsNot Nothing Then
                .UpdateMSDiff("Lift.Lift_Dcyl", StackLiftLug.Dcyl.Inches.Value, ValretroStackLift.Lift_Dcyl)
                .UpdateMSDiff("Lift.Lift_Tcyl", StackLiftLug.Tcyl.Inches.Value, ValretroStackLift.Lift_Tcyl)
                ' The ValretroStack side stores this offset in feet while the lug holds inches, so
                ' it is scaled by 12: 1.5 ft compares as 18 in.
                .UpdateMSDiff("Lift.UprLongOffset", StackLiftLug.Hl.Inches.Value, ValretroStackLift.UprLongOffset * 12)
            End If
            If StackTailLug IsNot Nothing Then
                .UpdateMSDiff("Lift.Tail_Dcyl", StackTailLug.Dcyl.Inches.Value, ValretroStackLift.Tail_Dcyl)
                .UpdateMSDiff("Lift.Tail_Tcyl", StackTailLug.Tcyl.Inches.Value, ValretroStackLift.Tail_Tcyl)
                ' Same feet-to-inches scaling as the lifting offset.
                .UpdateMSDiff("Lift.LwrRadOffset", StackTailLug.TailOffset, ValretroStackLift.LwrRadOffset * 12)
            End If
        End With
    End Sub

    ''' <summary>
    ''' Copies the value the dialog settled on for each key back into the inputs, in the units
    ''' ValretroStackComparisonUpdate compared them in.
    ''' </summary>
    Protected Sub UpdateQualaTiaAndValretroStack()
        'get the values from the use QualaTia from the dialog.
        Ltail.Feet.Value = ValretroStackComparison.GetQualaTiaValue("Lift.LiftLwr")
        Llift.Feet.Value = ValretroStackComparison.GetQualaTiaValue("Lift.LiftUpr")
        Wt.Lb.Value = ValretroStackComparison.GetQualaTiaValue("Lift.Wt")
        ' An extra change notice is raised for the pound value here, and the others rely on the
        ' Validate that ValretroStackComparisonClick runs next.
        RaisePropertyChanged(NameOf(Wt.Lb))
        Lcog.Feet.Value = ValretroStackComparison.GetQualaTiaValue("Lift.COG")
        If StackLiftLug IsNot Nothing Then
            StackLiftLug.AttachCylinder.Dcyl.Inches.Value = ValretroStackComparison.GetQualaTiaValue("Lift.Lift_Dcyl")
            StackLiftLug.AttachCylinder.Tcyl.Inches.Value = ValretroStackComparison.GetQualaTiaValue("Lift.Lift_Tcyl")
            ' UprLongOffset is held in inches in the comparison, so it goes straight into Hl in
            ' inches.
            StackLiftLug.Hl.Inches.Value = ValretroStackComparison.GetQualaTiaValue("Lift.UprLongOffset")
        End If
        If StackTailLug IsNot Nothing Then
            StackTailLug.AttachCylinder.Dcyl.Inches.Value = ValretroStackComparison.GetQualaTiaValue("Lift.Tail_Dcyl")
            StackTailLug.AttachCylinder.Tcyl.Inches.Value = ValretroStackComparison.GetQualaTiaValue("Lift.Tail_Tcyl")
            StackTailLug.TailOffset = ValretroStackComparison.GetQualaTiaValue("Lift.LwrRadOffset")
        End If
    End Sub

    ''' <summary>
    ''' Loads the stack file into the shared ValretroFileIO and changes only the rows marked Use
    ''' QualaTia. It writes the list back even when UpdateFile is False, in which case no rows are
    ''' changed. It then reloads the current project file, because the shared reader still holds the
    ''' stack file.
    ''' </summary>
    Private Sub UpdateValretroStackFile(UpdateFile As Boolean)
        ValretroFileIO.ReadFile(ValretroStackFile, True)
        UpdateEntry("Lift.LiftUpr", Llift.Feet, UpdateFile)
        ' The in-memory ValretroStack values change only when the user agreed, so they stay in
        ' line with what is written.
        If UpdateFile Then ValretroStackLift.LiftUpr = Llift.Feet

        UpdateEntry("Lift.LiftLwr", Ltail.Feet, UpdateFile)
        If UpdateFile Then ValretroStackLift.LiftLwr = Ltail.Feet

        UpdateEntry("Lift.COG", Lcog.Feet, UpdateFile)
        If UpdateFile Then ValretroStackLift.COG = Lcog.Feet

        UpdateEntry("Lift.Wt", Wt.Lb, UpdateFile)
        If UpdateFile Then ValretroStackLift.Wt = Wt.Lb

        If StackLiftLug IsNot Nothing Then
            ' Hl is in inches while the file stores feet, so 18 in is written as 1.5.
            UpdateEntry("Lift.UprLongOffset", StackLiftLug.Hl.Inches.Value / 12, UpdateFile)
        End If

        If StackTailLug IsNot Nothing Then
            UpdateEntry("Lift.LwrRadOffset", StackTailLug.TailOffset / 12, UpdateFile)
        End If
        ValretroFileIO.FileIOListWriter(ValretroStackFile)

        'recall the original file as this property has become the lug file.
        ValretroFileIO.ReadFile(ZalsaDex.FileMgmt.CurrentFileName, True)
    End Sub

    ''' <summary>
    ''' Acts only on rows where the dialog chose the QualaTia value. The key is upper-cased for the
    ''' file list, so "Lift.Wt" becomes "LIFT.WT". The flag is reset whether or not the file is
    ''' changed, so the choice does not persist.
    ''' </summary>
    Private Sub UpdateEntry(MSDiffType As String, NewValue As Double, UpdateValue As Boolean)
        If ValretroStackComparison.GetUseQualaTiaValue(MSDiffType) Then
            'update ValretroStack file to the new value.
            If UpdateValue Then ValretroFileIO.FileIOListUpdater(MSDiffType.ToUpper, NewValue)
            ValretroStackComparison.FindMSDiff(MSDiffType).UseQualaTia.Value = False
        End If
    End Sub

    ''' <summary>
    ''' Visible only when linked and the file exists. Its label is the conflict count.
    ''' </summary>
    Public ReadOnly Property ValretroStackComparisonUI As UIButton = New UIButton(Me, "ValretroStackComparisonText", "MS Compare", "Click To view a comparison Of values In ValretroStack And QualaTia.", "ValretroStackComparisonUI") With {.Description = "ValretroStack versus QualaTia Comparison",
        .SetVisibility = Function(x As LiftBase) x.IsValretroStackLink And File.Exists(x.ValretroStackFile),
        .ClickMethod = AddressOf ValretroStackComparisonClick}

    ''' <summary>
    ''' Order matters here. The file is re-read, the dialog runs, and accepted values are copied
    ''' into the inputs. Validate then rebuilds the comparison before IsValretroStackChanged is
    ''' tested.
    ''' </summary>
    Public Sub ValretroStackComparisonClick()
        If File.Exists(ValretroStackFile) Then FileIOValretroStack("READ")
        ' Edit returns True on acceptance; cancelling leaves every input and the file untouched.
        If WPFUserInputDG.Edit(ValretroStackComparison, "ValretroStack vs QualaTia Comparison", 500, 450, True, False, Nothing) Then
            UpdateQualaTiaAndValretroStack() 'insure that QualaTia and ValretroStack values are updated internally.
            Validate() 'updates all entries and the errors in the ValretroStackComparison class.
            If ValretroStackComparison.IsValretroStackChanged Then

                'present the user with the options to update the file or leave it alone.
                If ValretroBox.Show("One Or more entries indicate that the QualaTia values are To be used rather than ValretroStack." _
                 & "  Would you Like To update the ValretroStack file To utilize these QualaTia values?  If Yes Is selected, Then the ValretroStack file will be updated." _
                  & "  If No Is selected Then the ValretroStack file will Not be updated, And the 'Use QualaTia' Selections made will be removed.", "Update ValretroStack File?", MessageBoxButton.YesNo, MessageBoxImage.None, MessageBoxResult.Yes, "Yes", "No", "Cancel") = MessageBoxResult.Yes Then
                    'Update the ValretroStack File.
                    UpdateValretroStackFile(True)
                    'Leave file alone and clear use QualaTia.
                Else
                    ' Choosing No still calls the update, so each Use QualaTia flag is cleared.
                    UpdateValretroStackFile(False)
                End If

                ' Runs again because UpdateEntry has cleared the Use QualaTia flags.
                Validate()
            End If
        End If
    End Sub
#End Region

    Public Sub New()
        ' Validation is off while defaults are set, so any validation those assignments would
        ' trigger returns at once.
        DisableValidation = True
        Header = "Lifting System"
        SaveErrorMessage = "Analyzing Lift"
        SaveOKMessage = "Analyze Lift."
        'Setting the default values.
        Wa.Feet.Value = 5
        ' The defaults form a consistent lift: L of 20 ft equals La + Lb, Lcog of 10 ft is L/2,
        ' and H of 10 ft clears the 60-degree check, since 5 × tan 60° ≈ 8.66 ft.
        Wb.Feet.Value = 5
        La.Feet.Value = 10
        Lb.Feet.Value = 10
        L.Feet.Value = 20
        H.Feet.Value = 10
        Hb.Feet.Value = 5
        Lcog.Feet.Value = 10
        Ltail.Feet.Value = 10
        ' Re-enabled without calling Validate, so the first check comes from the next setter that
        ' validates or from an explicit call.
        DisableValidation = False
    End Sub

    ''' <summary>
    ''' Does nothing when this lift has no ClsLiftSys parent.
    ''' </summary>
    Public Sub UpdateEyeshotModel()
        'draw the files on the page.
        Parents.GetParent(Of ClsLiftSys)(Me)?.RaiseModelUpdated()
    End Sub

    Public Overrides Sub Validate()
        ' Returns at once while a pass is running or validation is switched off, which keeps
        ' setters reached during this pass from starting a nested run.
        If DisableValidation Then Exit Sub
        DisableValidation = True
        ClearErrorsAll()

        If MainMenuGlobal.LiftSys IsNot Nothing Then
            'clear current errors in the lift points.
            For Each lug As ClsLug In MainMenuGlobal.Lugs
                ' Lug errors are cleared because this pass re-adds the missing-lug and suitability
                ' errors. The lugs validate themselves later, and only when this lift is the
                ' selected wizard.
                lug.ClearErrorsAll()
            Next
        End If

        'main entries.
        Wt.Lb.ValueMeets(">", 0, "", True, False, 0.01)
        ' Checks depend on the selected wizard. Any other wizard name, or no lift system, gets
        ' only the weight check above.
        Select Case MainMenuGlobal.LiftSys?.Wiz_Selected
            Case "Wiz_Lift2_Crane1Point", "Wiz_Lift2_Crane1Spreader", "Wiz_Lift2_Crane1Point_Assymetric", "Wiz_Lift4_Crane1Point", "Wiz_Lift4_Crane2Point", "Wiz_Lift4_Crane2Spreader"
                'checking 0<Wa
                Wa.Feet.ValueMeets(">", 0, "", True, False, 0.01)
                'checking 0<Wb
                Wb.Feet.ValueMeets(">", 0, "", True, False, 0.01)
                'checking Wcog<=(Wa+Wb)
                Wcog.Feet.ValueMeets("<=", Wa.Feet + Wb.Feet, "", True, False, 0.01)
                'checking h>=tan(60)*Wa
                H.Feet.ValueMeets(">=", Wa.Feet * ValretroFunctions.Tan(60, True), "Typical lifting recommends a minimum of 60 degree angle of the sling relative to the horizontal plane.", True, False, 0.01)
                ' The bound above scales with Wa alone: taking 60 in degrees, as its message
                ' states, Wa of 5 ft needs H of about 8.66 ft or more. This line adds a plain
                ' positive check.
                H.Feet.ValueMeets(">", 0, "", True, False, 0.01)
                'Make sure Lugs are selected.
                If Lug1 = "None" AndAlso WbPointNum > 0 Then AddError(NameOf(Lug1), "1A lug needs to be selected", Header)
                ' Errors are keyed by property name so each message attaches to its drop-down, and
                ' WbPointNum decides how many points must have a lug.
                If Lug2 = "None" AndAlso WbPointNum > 1 Then AddError(NameOf(Lug2), "2A lug needs to be selected", Header)
                If Lug3 = "None" AndAlso WbPointNum > 2 Then AddError(NameOf(Lug3), "3A lug needs to be selected", Header)
                If Lug4 = "None" AndAlso WbPointNum > 3 Then AddError(NameOf(Lug4), "4A lug needs to be selected", Header)
            Case "Wiz_Lift_Stack"
                ' ValretroStack checks run only when linked. Unlinked stack lifts are checked only
                ' for their lug choices.
                If IsValretroStackLink Then
                    If File.Exists(ValretroStackFile) Then
                        'Update all values for ValretroStack Comparison Dialog.
                        ValretroStackComparisonUpdate()

                        'Update all entries for ValretroStack Values or QualaTia Values in ValretroStack Comparison Dialog.
                        Ltail.Feet.ValueMeets("=", ValretroStackLift.LiftLwr, "", True, False, 0.01)
                        ' Each linked input must equal the ValretroStack value read just above. A
                        ' mismatch becomes an error on that input until the dialog resolves it.
                        Llift.Feet.ValueMeets("=", ValretroStackLift.LiftUpr, "", True, False, 0.01)
                        Wt.Lb.ValueMeets("=", ValretroStackLift.Wt, "", True, False, 0.5)
                        'We should not set the Lcog.Feet value based on the ValretroStack value. it should remain it's original value.
                        Lcog.Feet.ValueMeets("=", ValretroStackLift.COG, "", True, False, 0.01)
                    Else
                        AddError(NameOf(ValretroStackFileText), "The ValretroStack file does not exist.", Header)
                    End If

                    'has the ValretroStackComparason changed.
                    GetErrors(ValretroStackComparison, NameOf(ValretroStackComparisonText), Header, True)

                End If

                'Non relavant errors.
                If Lug1Selected?.SelectedID.In("Lug_Cylinder_Longitudinal") <> False Then
                    'find out if the parallel lug is selected and the increment for analysis is not zero.
                    If Increment.IsNotZero() AndAlso Lug1Selected?.SelectedID.In("Lug_Cylinder_Longitudinal") Then AddError(NameOf(LiftLug), "This type of lug is not suitable for lifting unless the angle increment is specified as zero so that the cylindrical structure is not rotated to the vertical position.", Header)
                End If
                'Make sure Lugs are selected.
                If TailLug = "None" Then AddError(NameOf(TailLug), "5A lug needs to be selected", Header)
                ' Both crane lugs are required in stack mode whether or not linked. Reading
                ' TailLug and LiftLug may also clear a lug whose type is no longer allowed.
                If LiftLug = "None" Then AddError(NameOf(LiftLug), "6A lug needs to be selected", Header)
        End Select

        ' The file label and the comparison button refresh on every pass, since a new path or
        ' conflict count changes both.
        RaisePropertyChanged(NameOf(ValretroStackFileText))
        ValretroStackComparisonUI.RaisePropertyChanged()

        If MainMenuGlobal.LiftSys IsNot Nothing Then
            ' Lugs are validated and the lift-wide event fires only when this object is the one
            ' the selected wizard points to, so lift types that are not selected leave the shared
            ' lugs alone.
            If MainMenuGlobal.LiftSys.Wiz_Selected = GridSelectItem?.Key Then
                MainMenuGlobal.LiftSys.Lugs.Validate()
                FileMgmt.RaiseLiftValidation()
            End If
        End If

        'Lugs
        RaisePropertyChanged(NameOf(Lug1Selected))
        RaisePropertyChanged(NameOf(Lug1))
        RaisePropertyChanged(NameOf(LiftLug))
        RaisePropertyChanged(NameOf(LiftSpreader))
        RaisePropertyChanged(NameOf(Lug2Selected))
        RaisePropertyChanged(NameOf(Lug2))
        RaisePropertyChanged(NameOf(TailLug))
        RaisePropertyChanged(NameOf(TailSpreader))
        RaisePropertyChanged(NameOf(Lug3Selected))
        RaisePropertyChanged(NameOf(Lug3))
        RaisePropertyChanged(NameOf(Lug4Selected))
        RaisePropertyChanged(NameOf(Lug4))

        ' After the named lug properties, IEntryHelper raises change notices across the entries of
        ' this object.
        IEntryHelper.RaisePropertyChangedAll(Me)

        'Update the lifting system when validate is called.
        If MainMenuGlobal.LiftSys IsNot Nothing Then Create_LiftSys()
        ' The redraw follows the rebuild, so the model shows the lift just created.
        UpdateEyeshotModel()
        ' Reset only when the pass completes normally; until then nested Validate calls are
        ' ignored.
        DisableValidation = False
    End Sub

    Protected Function UpdateLiftPoints(liftPoints As ClsLiftPtCollection) As ClsLiftPtCollection
        Dim LPtCollection As New ClsLiftPtCollection
        For i As Integer = 0 To 3
            ' Always returns exactly four points and copies only rotations. An input of two points
            ' yields points 3 and 4 with zero rotation, and null entries also read as zero.
            Dim RotX As Double = If(liftPoints.Count > i AndAlso liftPoints(i) IsNot Nothing, liftPoints(i).RotationX.Degrees.Value, 0)
            Dim RotY As Double = If(liftPoints.Count > i AndAlso liftPoints(i) IsNot Nothing, liftPoints(i).RotationY.Degrees.Value, 0)
            Dim RotZ As Double = If(liftPoints.Count > i AndAlso liftPoints(i) IsNot Nothing, liftPoints(i).RotationZ.Degrees.Value, 0)

            'Adds the lift point to the Rotation Entries.
            Dim LPt As New ClsLiftPt(Nothing, 0, 0, 0, 0, RotX, RotY, RotZ)
            ' The other constructor arguments are Nothing and zeros, so nothing but rotation
            ' carries over from the input points.
            LPtCollection.Add(LPt)
        Next
        Return LPtCollection
    End Function

#Region "Eyeshot Dimensions"
    Public Overridable Function Entities_Dimensions(TextSz As Double) As EntityList Implements ILift.Entities_Dimensions
        ' The default draws no dimensions. Subclasses can return one of the two- or four-point
        ' sets below.
        Return New EntityList
    End Function

    Protected Function Entities_Dimensions_Lift2(TextSz As Double) As EntityList
        Dim pt1(2) As Point3D
        ' Drawing axes: Z runs across the width (Wa, Wb, Wcog) and Y is height (H), while X stays
        ' zero for two-point lifts. Positions are in inches and labels in feet.
        pt1(0) = New Point3D(0, H.Inches, Wa.Inches)
        pt1(1) = New Point3D(0, 0, Wcog.Inches)
        Dim pt2(2) As Point3D
        pt2(0) = New Point3D(0, 0, 0)
        pt2(1) = New Point3D(0, 0, Wa.Inches + Wb.Inches)

        ' Offsets scale with the larger of Wa and Wb. With Wa = Wb = 60 in, Wa and Wb sit 6 in to
        ' one side, Wcog 6 in to the other and Wa+Wb 12 in out, and H is offset by 1.2 × Wb = 72
        ' in.
        Dim tempEntities As New EntityList() From {
          {DimensionHorizontal.Create(Plane.ZX, pt2(0), New Point3D(pt1(0).X, 0, pt1(0).Z), Wa.Feet, PublicUnits.Unit.Length.Ft_m_Flex, "Wa", Nothing, TextSz, -0.1 * Math.Max(Wa.Inches, Wb.Inches), True, True, True, True), "Dimensions"},
          {DimensionHorizontal.Create(Plane.ZX, pt1(0), pt2(1), Wb.Feet, PublicUnits.Unit.Length.Ft_m_Flex, "Wb", Nothing, TextSz, -0.1 * Math.Max(Wa.Inches, Wb.Inches), True, True, True, True), "Dimensions"},
          {DimensionHorizontal.Create(Plane.ZX, pt2(0), pt1(1), Wcog.Feet, PublicUnits.Unit.Length.Ft_m_Flex, "Wcog", Nothing, TextSz, 0.1 * Math.Max(Wa.Inches, Wb.Inches), True, True, True, True), "Dimensions"},
          {DimensionHorizontal.Create(Plane.ZX, pt2(0), pt2(1), Wa.Feet + Wb.Feet, PublicUnits.Unit.Length.Ft_m_Flex, "Wa+Wb", Nothing, TextSz, -0.2 * Math.Max(Wa.Inches, Wb.Inches), True, True, True, True), "Dimensions"},
          {DimensionVertical.Create(Plane.YZ, pt1(0), pt2(0), H.Feet, PublicUnits.Unit.Length.Ft_m_Flex, "H", Nothing, TextSz, 1.2 * Wb.Inches, True, True), "Dimensions"}}
        Return tempEntities
    End Function


    Protected Function Entities_Dimensions_Lift4(TextSz As Double) As EntityList
        Dim tempEntities As New EntityList

        Dim pt1(4) As Point3D
        ' Here X carries the length: the pick point sits at La along X, and the COG marker sits at
        ' Lcog, Wcog.
        pt1(0) = New Point3D(La.Inches, H.Inches, Wa.Inches)
        pt1(1) = New Point3D(Lcog.Inches, 0, Wcog.Inches)
        Dim pt2(4) As Point3D
        pt2(0) = New Point3D(0, 0, 0)
        ' pt2 holds the corners of the lift-point rectangle: the origin, L along X, and the
        ' far-width corners at Wa + Wb along Z.
        pt2(1) = New Point3D(L.Inches, 0, 0)
        pt2(2) = New Point3D(pt2(1).X, 0, Wa.Inches + Wb.Inches)
        pt2(3) = New Point3D(0, 0, pt2(2).Z)

        tempEntities.Add(DimensionHorizontal.Create(Plane.ZX, pt2(0), New Point3D(pt1(0).X, 0, pt1(0).Z), Wa.Feet, PublicUnits.Unit.Length.Ft_m_Flex, "Wa", Nothing, TextSz, -0.1 * Math.Max(Wa.Inches, Wb.Inches), True, True, True, True), "Dimensions")
        tempEntities.Add(DimensionHorizontal.Create(Plane.ZX, pt2(3), New Point3D(pt1(0).X, 0, pt1(0).Z), Wb.Feet, PublicUnits.Unit.Length.Ft_m_Flex, "Wb", Nothing, TextSz, -0.1 * Math.Max(Wa.Inches, Wb.Inches), True, True, True, True), "Dimensions")
        tempEntities.Add(DimensionHorizontal.Create(Plane.ZX, pt2(0), pt2(3), Wa.Feet + Wb.Feet, PublicUnits.Unit.Length.Ft_m_Flex, "Wa+Wb", Nothing, TextSz, -0.2 * Math.Max(Wa.Inches, Wb.Inches), True, True, True, True), "Dimensions")
        tempEntities.Add(DimensionHorizontal.Create(Plane.ZX, New Point3D(pt1(1).X, 0, pt2(0).Z), pt1(1), Wcog.Feet, PublicUnits.Unit.Length.Ft_m_Flex, "Wcog", Nothing, TextSz, 0.1 * Math.Max(Wa.Inches, Wb.Inches), True, True, True, True), "Dimensions")
        ' Length-wise dimensions use the XZ plane with offsets of 0.1 × L, so with L = 240 in they
        ' sit 24 in off the line.
        tempEntities.Add(DimensionHorizontal.Create(Plane.XZ, New Point3D(0, 0, -pt2(0).Z), New Point3D(pt1(1).X, 0, pt1(1).Z), Lcog.Feet, PublicUnits.Unit.Length.Ft_m_Flex, "Lcog", Nothing, TextSz, 0.1 * L.Inches, False, False, True, True), "Dimensions")
        tempEntities.Add(DimensionVertical.Create(Plane.YZ, pt1(0), New Point3D(pt1(0).X, 0, pt1(0).Z), H.Feet, PublicUnits.Unit.Length.Ft_m_Flex, "H", Nothing, TextSz, 1.2 * Wb.Inches, True, True), "Dimensions")
        ' The overall crane spacing L runs from the origin to pt2(1), on the opposite side from
        ' Lcog.
        tempEntities.Add(DimensionHorizontal.Create(Plane.XZ, pt2(0), pt2(1), L.Feet, PublicUnits.Unit.Length.Ft_m_Flex, "L", Nothing, TextSz, -0.1 * L.Inches, False, False, True, True), "Dimensions")
        Return tempEntities
    End Function
#End Region

End Class
