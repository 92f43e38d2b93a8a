Imports System.ComponentModel
Imports System.Data
Imports System.Windows
Imports System.Windows.Media
Imports devDept.Eyeshot
Imports devDept.Eyeshot.Entities
Imports devDept.Eyeshot.Translators
Imports devDept.Geometry
Imports ZalsaDex.HelpBuilders


<Serializable()> Public Class ClsLadder
    Inherits StackAttachRangeDouble

    Implements IUserInput, Eyeshot_Methods.IEntities, ValretroFileIO.IFileIO

#Region "Variables"

    ''' <summary>
    ''' The table is loaded once for the type and shared by every ladder.
    ''' </summary>
    Private Shared Property DtLadderTypeData As DataTable = XMLResources.GetTable(My.Resources.LadderType, "LadderTypes")
#End Region

#Region "Properties"

    Public Overrides  _
           ReadOnly Property StackAttachLoadType As String
        Get
            Return "Uniform"
        End Get
    End Property

    Private _Orientation As Double
    Public Property Orientation As Double
        Get
            Return _Orientation
        End Get
        Set(Value As Double)
            _Orientation = Value
            Validate()
        End Set
    End Property


    Private _OrientationUI As UIEntry
    Public Property OrientationUI As UIEntry
        Get
            Return _OrientationUI
        End Get
        Set(Value As UIEntry)
            _OrientationUI = Value
        End Set
    End Property

    Private _Description As String
    Public Overrides Property Description As String
        Get
            ' A blank type falls back to Defaults, which also resets Header.
            If _Description Is Nothing OrElse ValretroFunctions.IsBlank(_Description) Then Defaults()
            Return _Description
        End Get
        Set(Value As String)
            _Description = Value
            Validate()
        End Set
    End Property

    Public ReadOnly Property TypeList As IEnumerable(Of String)
        Get
            ' Type names come straight from the table in row order. Description must match one of
            ' them for the weight and wind-area lookups to find a row.
            Return DtLadderTypeData.AsEnumerable.Select(Function(x) x.Field(Of String)("LadderType"))

        End Get
    End Property

    Private _TypeUI As UIDropDown
    Public Property TypeUI As UIDropDown
        Get
            Return _TypeUI
        End Get
        Set(Value As UIDropDown)
            _TypeUI = Value
        End Set
    End Property

    Private _Override As Units.Boolean

    Public Property Override As Units.Boolean
        Get
            Return _Override
        End Get
        Set(Value As Units.Boolean)
            _Override = Value
        End Set
    End Property

    Private _WtUniformValue As Double
    Public Overrides  _
           Property WtUniformValue As Double
        Get
            If Not Override Then
                'If we are not overridding the defaults then lookup the correct value.
                Dim drs() As DataRow = DtLadderTypeData.Select("LadderType= '" & Description.Replace("'", "''") & "'")
                If drs.Length > 0 Then
                    ' Val yields 0 for a blank or non-numeric cell.
                    _WtUniformValue = Val(drs(0)("Weight").ToString)
                End If
            End If


            Return _WtUniformValue

        End Get
        Set(Value As Double)
            _WtUniformValue = Value
            Validate()
        End Set
    End Property

    Private _WtUniform As Units.UniformForce
    Public Overrides  _
           Property WtUniform As Units.UniformForce
        Get
            Return _WtUniform
        End Get
        Set(Value As Units.UniformForce)
            _WtUniform = Value
        End Set
    End Property

    Public Overrides  _
           Property WeightValue As Double
        Get
            ' Total weight is uniform weight times ladder height, e.g. 10 lb/ft over 40 ft gives
            ' 400 lb.
            Return _WtUniform.PoundPerFoot * (_ElevTop - _ElevBot)
        End Get
        Set(value As Double)
            _WeightValue = value
            Validate()
        End Set
    End Property

    Private _Weight As Units.Weight
    Public Overrides  _
           Property Weight As Units.Weight
        Get
            Return _Weight
        End Get
        Set(Value As Units.Weight)
            _Weight = Value
        End Set
    End Property


    Private _Override_WindArea As Double
    Public Property Override_WindArea As Double
        Get
            If Override Then
                Return _Override_WindArea
            Else
                Dim drs() As DataRow = DtLadderTypeData.Select("LadderType= '" & Description.Replace("'", "''") & "'")
                If drs.Length > 0 Then
                    Return Val(drs(0)("Wind_Area").ToString)
                End If
                ' A type with no matching row gives zero wind area.
                Return 0


            End If

        End Get
        Set(Value As Double)
            _Override_WindArea = Value
            Validate()
        End Set
    End Property

    Dim _Override_WindAreaUI As UIEntry
    Public Property Override_WindAreaUI As UIEntry
        Get
            Return _Override_WindAreaUI
        End Get
        Set(Value As UIEntry)
            _Override_WindAreaUI = Value
        End Set
    End Property

#End Region

#Region "Validation"

    Public  _
        Overrides Sub Validate()


        ' Setters call Validate, so this flag blocks nested runs while one is in progress. It is
        ' cleared only at the end.
        If DisableValidation Then Exit Sub
        DisableValidation = True


        ' Errors are cleared before the base checks so that the base errors are kept alongside the
        ' ones added below.
        ClearErrorsAll()

        MyBase.Validate()

        ' Orientation must lie in [0, 360) degrees.
        ValueMeets("Orientation", Orientation, ">=", 0, PublicUnits.Unit.Angular.Degrees.Places2, Header, "", True, False, 0.01)
        ValueMeets("Orientation", Orientation, "<", 360, PublicUnits.Unit.Angular.Degrees.Places2, Header, "", False, False, 0.01)

        ' Override values are range-checked only when Override is on. The upper limits of 50 lb/ft
        ' and 2 carry a "higher than normal" message.
        If Override Then
            WtUniform.PoundPerFoot.ValueMeets(">", 0, Header, True, False, -1)
            WtUniform.PoundPerFoot.ValueMeets("<=", 50, Header & " Value appears higher than normal.", False, True, 0.01)
            ValueMeets("Override_WindArea", Override_WindArea, ">", 0, PublicUnits.Unit.WindArea, Header, CStr(False), True, True, 0.01)
            ValueMeets("Override_WindArea", Override_WindArea, "<=", 2, PublicUnits.Unit.WindArea, Header, Header & " Value appears higher than normal.", False, True, 0.01)
        End If

        ' These are raised explicitly so bindings re-read values that depend on Override and on
        ' the selected type.
        Override.RaisePropertyChanged()
        RaisePropertyChanged("Override_WindArea")

        RaisePropertyChangedAll()

        ' The parent is validated last, after this ladder's own errors are in place.
        ValidateParent()
        DisableValidation = False
    End Sub

#End Region

#Region "User Input"

    Public Overrides  _
           ReadOnly Property UIEntries As IEnumerable(Of IEntry)
        Get
            Return {TopElevUI, BotElevUI, OrientationUI, TypeUI, Override, WtUniform, Weight, Override_WindAreaUI}
        End Get
    End Property


    Public Overrides  _
           ReadOnly Property Help(Optional TOCLevel As Integer = 0, Optional HeaderTextHorizontalAlignment As HorizontalAlignment = HorizontalAlignment.Center) As ClsOutput_Collection
        Get
            Dim oOutput As New ZalsaDex.ClsOutput_Collection

            oOutput.AddLineMulti("The ladder(s) are used to provide access to platforms on the stack.  The ladder will add wind area and weight to the stack, which can be an important consideration in the overall structural design.  The weight for the ladder is taken to be acting on the centerline of the stack, the software does not consider any eccentricity due to the ladder being located on the outer diameter of the stack.  The wind area is assumed to always be exposed to the wind, since the wind can occur from any direction and most codes do not give provisions to allow 'shielding' to be considered.  For more detail on how areas and weights are calculated on ladders, refer to this article:", Nothing, HorizontalAlignment.Left, 12, General.HTMLFontStyle.Regular, 105)
            oOutput.AddBlank()
            oOutput.AddURL("", "https://support.example/solutions/articles/ladders-and-platforms", "How does ValretroStack handle Ladders and Platforms", Nothing, HorizontalAlignment.Left, 12, General.HTMLFontStyle.Regular)
            oOutput.AddBlank()

            Return HelpBuilders.HelpBuilder.Standard(UIEntries, "Ladder", "Ladder", "", "", oOutput.With, TOCLevel, HeaderTextHorizontalAlignment)
        End Get
    End Property

#End Region

#Region "Constructors"

    Public Sub New()
        MyBase.New


        OrientationUI = New UIEntry(Me, "Orientation", PublicConst.UITypes.DoubleU, PublicUnits.Unit.Angular.Degrees.Places2, "Orientation", "This represents the orientation of the Ladder in the plan view.  The orientation is based upon the centerline of the ladder.", "OrientationUI") With {.HeaderColor = Brushes.Lavender}
        TypeUI = New UIDropDown(Me, "Description", "Type", "Select the Type of Ladder the dropdown list. Once the Ladder Type is selected, the corresponding Ladder Type Weight and Wind Area will be shown in the appropriate field.", "TypeUI") With {.BindItemSource = "TypeList", .Justify = 0}

        Override = New Units.Boolean(Me, "Override" & Environment.NewLine & "Wt & Wind Area", "", "By checking this option you are indicating that you are going to override the Weight and Wind Area Settings. If you uncheck this box then you are indicating that you want the software to automatically calculate values based upon the design codes that has been selected. This is only recommended if the user is competent and has a sound technical basis for overriding the standard values.  Note: This value is multiplied by the Shape Factor to calculate Wind Area's", "Override") With {.HeaderColor = Brushes.Bisque}

        WtUniform = New Units.UniformForce(Me, "Uniform" & Environment.NewLine & "Weight", "", "The total weight per unit length of Ladder. This field is automatically calculated unless Override is used.", PublicConst.Sign.Signed, "WtUniform") With {.SetEnable = Function(x As ClsLadder) x.Override,
                .HeaderColor = Brushes.Bisque,
                .BaseOverride = "WtUniformValue"}

        Weight = New Units.Weight(Me, "Weight" & Environment.NewLine & "Total", "The total weight of this ladder section.", "Total Weight of Ladder", PublicConst.Sign.UnSigned, "Weight") With {.BaseOverride = "WeightValue",
                      .Description = "Total Weight of Ladder", .SetEnable = Function(x As ClsLadder) False}

        _Override_WindArea = 0
        Override_WindAreaUI = New UIEntry(Me, "Override_WindArea", PublicConst.UITypes.Double, PublicUnits.Unit.WindArea, "Wind" & Environment.NewLine & "Area", "The total Wind Area per unit length of Ladder. This field is automatically calculated unless Override is used.", "Override_WindAreaUI") With {.SetEnable = Function(x As ClsLadder) x.Override,
                .HeaderColor = Brushes.Bisque}

        Defaults()


    End Sub
    Public Sub Defaults()
        Header = "Ladder"
        ' The default type is the third row of the ladder-type table, so the table must hold at
        ' least three rows or this throws.
        _Description = DtLadderTypeData.Rows(2)("LadderType").ToString

        DisableValidation = False
    End Sub

    Public Sub New(_Top As Double, _Bot As Double, _Orientation As Double, _Type As String, _Override_Wt As Double, _Override_WindArea As Double, _Override As Boolean)


        OrientationUI = New UIEntry(Me, "Orientation", PublicConst.UITypes.DoubleU, PublicUnits.Unit.Angular.Degrees.Places2, "Orientation", "This represents the orientation of the Ladder in the plan view.  The orientation is based upon the centerline of the ladder.", "OrientationUI") With {.HeaderColor = Brushes.Lavender}
        TypeUI = New UIDropDown(Me, "Description", "Type", "Select the Type of Ladder the dropdown list. Once the Ladder Type is selected, the corresponding Ladder Type Weight and Wind Area will be shown in the appropriate field.", "TypeUI") With {.BindItemSource = "TypeList", .Justify = 0}

        Override = New Units.Boolean(Me, "Override" & Environment.NewLine & "Wt & Wind Area", "", "By checking this option you are indicating that you are going to override the Weight and Wind Area Settings. If you uncheck this box then you are indicating that you want the software to automatically calculate values based upon the design codes that has been selected. This is only recommended if the user is competent and has a sound technical basis for overriding the standard values.  Note: This value is multiplied by the Shape Factor to calculate Wind Area's", "Override") With {.HeaderColor = Brushes.Bisque}

        WtUniform = New Units.UniformForce(Me, "Uniform" & Environment.NewLine & "Weight", "", "The total weight per unit length of Ladder. This field is automatically calculated unless Override is used.", PublicConst.Sign.Signed, "WtUniform") With {.SetEnable = Function(x As ClsLadder) x.Override,
                .HeaderColor = Brushes.Bisque,
                .BaseOverride = "WtUniformValue"}

        Weight = New Units.Weight(Me, "Weight" & Environment.NewLine & "Total", "The total weight of this ladder section.", "Total Weight of Ladder", PublicConst.Sign.UnSigned, "Weight") With {.BaseOverride = "WeightValue",
                      .Description = "Total Weight of Ladder", .SetEnable = Function(x As ClsLadder) False}

        Me._Override_WindArea = 0
        Override_WindAreaUI = New UIEntry(Me, "Override_WindArea", PublicConst.UITypes.Double, PublicUnits.Unit.WindArea, "Wind" & Environment.NewLine & "Area", "The total Wind Area per unit length of Ladder. This field is automatically calculated unless Override is used.", "Override_WindAreaUI") With {.SetEnable = Function(x As ClsLadder) x.Override,
                .HeaderColor = Brushes.Bisque}


        ' Each setter below runs Validate while the object is still being set up.
        TopElev = _Top
        ElevBot = _Bot

        Orientation = _Orientation
        Description = _Type
        WtUniform.PoundPerFoot.Value = _Override_Wt
        Override_WindArea = _Override_WindArea

        Override.Value = _Override

        Defaults()
        ' Defaults has just overwritten _Description with the table's third row, so the requested
        ' type is written back here. Writing the field skips the setter's Validate call. A null or
        ' empty type keeps the default row.
        If Not String.IsNullOrEmpty(_Type) Then Me._Description = _Type
    End Sub

#End Region

#Region "File IO"
    Public Overrides Sub FileIO(prefix As String)

        ValretroFileIO.LineIO(prefix & "TOP", _ElevTop, 0)
        ValretroFileIO.LineIO(prefix & "BOT", _ElevBot, 0)
        ValretroFileIO.LineIO(prefix & "ORIENTATION", _Orientation, 0)
        ValretroFileIO.LineIO(prefix & "TYPE", _Description, "Caged w/ Plat every 30' (9 m)")
        WtUniform.PoundPerFoot.LineIO(prefix & "OVERRIDE_WT", 0)
        ValretroFileIO.LineIO(prefix & "OVERRIDE_WINDAREA", _Override_WindArea, 0)
        Override.All.LineIO(prefix & "OVERRIDE", False)

        ' Validate runs once after all fields are exchanged, because writing backing fields skips
        ' the setters' checks.
        Validate()
    End Sub

#End Region

#Region "Entities"
    'will draw the entities for Ladder.
    Public Overrides Function Entities(Optional Adjust As ClsEntitiesAdjust = Nothing) As EntityList Implements Eyeshot_Methods.IEntities.Entities
        Dim eq As New EntityList
        Try
            '_____________________________________________________________
            '-Set Dimensions

            'Cage dimensioning

            'Outer Dimension of ladder to outside of cage  
            Dim Dim_nbk0 = 1.3333333333333333 'ft  'Source: Ladder Drawing

            'Inner Dimension of ladder to inside of cage 
            Dim Dim_nbk0a = 2.5 'ft  'Source: Ladder Drawing

            'First cage bar location 
            Dim Dim_nbk1 = 0.2916666666666667 'ft  'Source: Ladder Drawing

            'Second cage bar location 
            Dim Dim_nbk2 = 1.25 'ft  'Source: Ladder Drawing

            'Third cage bar location 
            Dim Dim_nbk2a = 0.0625 'ft  'Source: Ladder Drawing

            'Height of ladder pitch 
            Dim Dim_nbk3 As Double = 1 'ft  'Source: Ladder Drawing

            'Ladder rung width 
            Dim Dim_nbk4 = 0.20833333333333334 'ft  'Source: AutoCAD Drawing

            'Ladder rung height is 1/2 of this number 
            Dim Dim_nbk5 = 0.041666666666666664  'Source: AutoCAD Drawing

            'width of flat bar 
            Dim Dim_nbk6 = 0.16666666666666666  'Source: AutoCAD Drawing

            'Height of flat bar is 1/2 of this number
            Dim Dim_nbk7 = 0.020833333333333332  'Source: AutoCAD Drawing

            'width of main rung legs 
            Dim Dim_nbk8 = 0.08333333333333333  'Source: AutoCAD Drawing

            'half of height of flat bar 
            Dim Dim_nbk9 = 0.020833333333333332  'Source: AutoCAD Drawing

            Dim Dim_ft1 As Double = 1  'the unit component value for FT

            Dim Dim_Height_ToCage1 As Double = 7  'Source: Project Drawing

            Dim Dim_Height_ToCageSupport As Double = 4

            Dim Dim_CageBar_Initial_Gap = 0.5

            Dim Dim_PlatToCageType2_Init_Rot As Double = 10

            Dim Dim_PlatToCageType2_Rotation As Double = 32

            '________________________________________________________________________
            '________________________________________________________________________

            'Define the components that make up the ladder
            '(Two vertical pieces and cross pieces at intervals between them.
            '_____________________________________________________________
            'Extrude Main Ladder pieces

            Dim VertBars As Integer = 6

            ' The arrays hold indices 0 to 20. Index 0 is never used; points start at 1.
            Dim x(20) As Double
            Dim y(20) As Double
            Dim z(20) As Double

            Dim maxOD As Double
            Dim hmax As Double


            ' The offset uses the larger of the bottom and top diameters so the ladder clears the
            ' wider end of a tapered stack. Example: a 6 ft OD puts the ladder 3 + 1 = 4 ft from
            ' the axis.
            Dim EB As Double = FindOD(ElevBot, 0).Feet
            Dim ET As Double = FindOD(TopElev, 0).Feet

            If EB > ET Then
                maxOD = EB
            Else
                maxOD = ET
            End If


            hmax = maxOD / 2
            Dim i As Integer


            For i = 1 To 20
                x(i) = 0
                y(i) = 0
                z(i) = 0
            Next i

            'Need to account for drawing format
            x(1) = -Dim_nbk4 / 2
            y(1) = Dim_nbk0 / 2 + Dim_nbk5

            x(2) = x(1)
            y(2) = y(1) - Dim_nbk5

            x(3) = -x(1)
            y(3) = y(2)

            x(4) = -x(1)
            y(4) = y(1)

            ' Points 1 to 4 outline the leg and rung cross-section, Dim_nbk4 wide and Dim_nbk5
            ' deep.
            Dim CurveList As List(Of ICurve) = Eyeshot_Methods.CreateICurveList(x, y, 1, 4)
            Dim CC As New CompositeCurve(CurveList)
            Dim LadderFace As New Region(CC)


            Dim LadderLeg1 As Solid
            LadderLeg1 = LadderFace.ExtrudeAsSolid(New Vector3D(0, 0, TopElev - ElevBot), 0.01)
            ' Elev_Adj is added to every part's base elevation so all parts share the same datum.
            LadderLeg1.Translate(hmax + Dim_ft1, 0, ElevBot + GlobalVars.RefElevs.Elev_Adj())  'depends on structural grid!!!!!

            'duplicate First face
            Dim LadderLeg2 As Solid
            LadderLeg2 = LadderLeg1.Clone
            ' Leg 2 mirrors leg 1 across the ladder centerline. Leg 1 spans y = Dim_nbk0 / 2 to
            ' Dim_nbk0 / 2 + Dim_nbk5, leg 2 the same range negated, leaving Dim_nbk0 clear
            ' between the inner faces.
            LadderLeg2.Translate(0, -Dim_nbk0 - Dim_nbk5, 0)


            'Creates the main vertical pieces to length in vertical positions
            LadderLeg1.Rotate(devDept.Geometry.Utility.DegToRad(Orientation), Vector3D.AxisZ)
            LadderLeg2.Rotate(devDept.Geometry.Utility.DegToRad(Orientation), Vector3D.AxisZ)  'rotation angle

            ' Rotating -90° about X moves elevation from Z onto the model's Y axis. Every part
            ' gets this as its last rotation, after the orientation turn, or it will not line up
            ' with the others.
            LadderLeg1.Rotate(devDept.Geometry.Utility.DegToRad(-90), Vector3D.AxisX) 'rotate again to the position in space
            LadderLeg2.Rotate(devDept.Geometry.Utility.DegToRad(-90), Vector3D.AxisX) 'rotate again to the position in space

            'Add the ladder legs to Entity List

            eq.Add(LadderLeg1, "Ladder")
            eq.Add(LadderLeg2, "Ladder")


            '___________________________________________
            'Extrude Main Ladder Cross bars (Rungs) 

            Dim LadderRung_Leg As Solid
            ' The rung reuses the leg profile, extruded Dim_nbk0 long to span the gap between the
            ' legs.
            LadderRung_Leg = LadderFace.ExtrudeAsSolid(New Vector3D(0, 0, Dim_nbk0), 0.01)
            LadderRung_Leg.Rotate(-Math.PI / 2, Vector3D.AxisX)
            LadderRung_Leg.Translate(hmax + Dim_ft1, -Dim_nbk0 / 2, ElevBot + GlobalVars.RefElevs.Elev_Adj() + Dim_nbk3)   'Hole locations for sides of Ladder
            LadderRung_Leg.Rotate(devDept.Geometry.Utility.DegToRad(Orientation), Vector3D.AxisZ)    'must use variable for correct rotation   *****************

            'Draw Rungs to Top
            Dim RungsCount As Integer = CInt(Int((TopElev - ElevBot) / Dim_nbk3))

            Dim j As Integer
            For j = 1 To RungsCount

                Dim LadderRung As Solid
                LadderRung = LadderRung_Leg.Clone
                LadderRung.Translate(0, 0, Dim_nbk3 * (j - 1))  'these are the rung heights in z direction of face
                LadderRung.Rotate(devDept.Geometry.Utility.DegToRad(-90), Vector3D.AxisX)   'must be done to position into correct space orientation
                eq.Add(LadderRung, "Ladder")

            Next j

            '_________________________________________________________________________________ 
            'Extrude Cage sections

            'Extrudes the Cage of 6 parts

            If Description.ToLower.Contains("cage") Then

                'Define the 1-third National Standard cage bars 
                '-Outer cage puck closest to main ladder (has a single bar cage puck)

                Dim i_cage1 As Integer

                For i_cage1 = 1 To 20 Step 1 'loop 20 times, just in case 19 isn't enough
                    x(i_cage1) = 0
                    y(i_cage1) = 0
                    z(i_cage1) = 0
                Next i_cage1

                'Center Little Cage
                x(1) = -Dim_nbk4 / 2
                y(1) = Dim_nbk0 / 2 + Dim_nbk5

                'Second cage bar down
                x(2) = -Dim_nbk1 + Dim_nbk7
                y(2) = y(1)

                x(3) = x(2)
                y(3) = Dim_nbk0a / 2 - Dim_nbk7
                'this also needs to activate the arc command

                x(4) = Dim_nbk2
                y(4) = y(3)

                x(5) = x(4)
                y(5) = -y(4)

                x(6) = x(3)
                y(6) = -y(3)
                'this activates the next line

                x(7) = x(2)
                y(7) = -y(2)
                'this activates the next line

                x(8) = x(1)
                y(8) = -y(1)
                'this activates the next line

                x(9) = x(8)
                y(9) = y(8) + Dim_nbk7
                'this activates next line

                '------------- bottom of cage
                x(10) = -Dim_nbk1
                y(10) = y(9)
                'this activates next line

                'fourth cage bar down
                x(11) = x(10)
                y(11) = -Dim_nbk0a / 2
                'this activates next arc

                x(12) = x(5)
                y(12) = y(5) - Dim_nbk7
                'this activates next line

                x(13) = x(4)
                y(13) = -y(12)
                'this activates next line

                x(14) = x(11)
                y(14) = -y(11)
                'this activates next line 

                x(15) = x(10)
                y(15) = -y(10)
                'this activates next line

                x(16) = x(1)
                y(16) = -y(9)
                'this activates next line

                x(17) = Dim_nbk2   'This activates the inner next arc

                y(17) = 0  'center of all arcs in the cage

                'Creates various bar components from the given coordinates
                Dim cagefaces As List(Of ICurve) = New List(Of ICurve)

                'each line segment is initiated

                For ci As Integer = 1 To 3 Step 1
                    cagefaces.Add(New Line(x(ci), y(ci), x(ci + 1), y(ci + 1)))
                Next ci

                ' This is the inner half circle from +90° to -90° about x(17), y(17). Its radius
                ' equals y(3), so it starts at point 4 and ends at point 5. The ends meet only
                ' while y(3) and the radius are both derived from Dim_nbk0a and Dim_nbk7.
                cagefaces.Add(New Arc(x(17), y(17), 0, Dim_nbk0a / 2 - Dim_nbk7, (Math.PI / 2), -Math.PI / 2))

                For ci As Integer = 5 To 11 Step 1
                    cagefaces.Add(New Line(x(ci), y(ci), x(ci + 1), y(ci + 1)))
                Next ci

                ' This is the outer half circle of radius Dim_nbk0a / 2, joining point 12 to point
                ' 13. The profile closes only if the lines and arcs are added in this order.
                cagefaces.Add(New Arc(x(17), y(17), 0, Dim_nbk0a / 2, (Math.PI / 2), -Math.PI / 2))

                For ci As Integer = 13 To 15 Step 1
                    cagefaces.Add(New Line(x(ci), y(ci), x(ci + 1), y(ci + 1)))
                Next ci

                cagefaces.Add(New Line(x(16), y(16), x(1), y(1)))

                Dim cagecomp As New CompositeCurve(cagefaces)
                Dim CageRegion As New Region(cagecomp)

                Dim cagebar As Solid
                cagebar = CageRegion.ExtrudeAsSolid(New Vector3D(0, 0, Dim_nbk6), 0.01)


                ' The hoop template sits 7 ft above the ladder bottom, and its clones step up from
                ' there.
                cagebar.Translate(hmax + Dim_ft1, 0, ElevBot + GlobalVars.RefElevs.Elev_Adj() + Dim_Height_ToCage1)    'set the height according to ref. elev. of last val. ladder
                cagebar.Rotate(devDept.Geometry.Utility.DegToRad(Orientation), Vector3D.AxisZ)

                Dim cageremainingheight As Double
                ' The cage starts 7 ft above the ladder bottom. A ladder of 7 ft or less gets no
                ' hoops or vertical bars.
                cageremainingheight = TopElev - ElevBot - Dim_Height_ToCage1   'determine height remaining to draw the rungs

                If cageremainingheight > 0 Then
                    'draw the cage only if Ladder length extends higher

                    '______________________________________________________
                    'This defines cage locations


                    Dim pN As Double = 0
                    Dim Height As Double = 0

                    ' Hoop count and spacing are taken over the cage height less one hoop
                    ' thickness, so the last hoop sits flush with the ladder top. Example: a 40 ft
                    ' ladder leaves 33 ft; (33 - 0.1667) / 4 = 8.2, which gives 9 hoops spaced
                    ' 32.833 / 8 = 4.10 ft apart. Up to 4 ft of usable height still gets two
                    ' hoops, one at each end.
                    If cageremainingheight - Dim_nbk6 <= Dim_Height_ToCageSupport Then
                        pN = 2
                        Height = (cageremainingheight - Dim_nbk6) / (pN - 1)
                    Else
                        pN = Int((cageremainingheight - Dim_nbk6) / Dim_Height_ToCageSupport) + 1
                        Height = (cageremainingheight - Dim_nbk6) / (pN - 1)
                    End If


                    'Creates the number of components needed per set distance apart (last component flush to the top of the ladder)
                    Dim pieceIndex As Double
                    ' pN is a whole number held in a Double, so the loop runs exactly pN times.
                    For pieceIndex = 1 To pN
                        Dim Cagepiece As Solid
                        Cagepiece = cagebar.Clone
                        Cagepiece.Translate(0, 0, Height * (pieceIndex - 1))
                        Cagepiece.Rotate(devDept.Geometry.Utility.DegToRad(-90), Vector3D.AxisX)
                        eq.Add(Cagepiece, "Ladder")

                    Next pieceIndex

                End If 'Cage should only go from 7 ft and up.


                '_________________________________________________________________
                'Define Each of the cage supports into points so we can create each of the components.

                '_____________________________________________________________
                'Sections here need to be drawn from the lowest elevation at the beginning of the ladder

                '--------------------------------------------------------------
                x(1) = Dim_nbk8 / 2
                y(1) = -Dim_nbk9 / 2

                x(2) = -x(1)
                y(2) = y(1)

                x(3) = x(2)
                y(3) = -y(2)

                x(4) = x(1)
                y(4) = -y(1)

                'x(5) isn't needed to create this shape but can be useful if you want to create a close shape.

                Dim CurveList2 As List(Of ICurve) = Eyeshot_Methods.CreateICurveList(x, y, 1, 4)

                Dim CompCurve2 As New CompositeCurve(CurveList2)
                Dim Region2 As New Region(CompCurve2)

                Dim Cage_Body As Solid
                Cage_Body = Region2.ExtrudeAsSolid(New Vector3D(0, 0, cageremainingheight), 0.01)      'this will be the height of the exposed vertical ladder */

                Dim Body_2 As Solid = Nothing

                If Cage_Body IsNot Nothing Then

                    Cage_Body.Translate(Dim_nbk2 - Dim_CageBar_Initial_Gap, -Dim_nbk0a / 2 + Dim_nbk7, Dim_Height_ToCage1)  'relocation of new low point on cage leg over where it should be

                    Body_2 = Cage_Body.Clone()

                    'we shouldn't need to update it because when cloning the solid it retains the translation the previous object has   *************************
                    'Move to the top of the Solid for the name
                    Body_2.Translate(0, Dim_nbk0a - Dim_nbk7 - Dim_nbk9, 0)

                End If

                If cageremainingheight > 0 Then
                    'draw the cage only if Ladder length extends higher

                    Dim cID As Integer
                    For cID = 1 To VertBars
                        Dim Cage_Rung44 As Solid
                        Cage_Rung44 = Body_2.Clone
                        Cage_Rung44.Translate(Dim_CageBar_Initial_Gap, 0, 0)
                        ' Body_2 sits at +90° on the hoop, centered at (Dim_nbk2, 0). Rotating by
                        ' -10° - 32° * (cID - 1) places the six bars at 80°, 48°, 16°, -16°, -48°
                        ' and -80°.
                        Cage_Rung44.Rotate(devDept.Geometry.Utility.DegToRad(-Dim_PlatToCageType2_Init_Rot - Dim_PlatToCageType2_Rotation * (cID - 1)), Vector3D.AxisZ, New Point3D(Dim_nbk2, 0, 0))  'Define locations

                        Cage_Rung44.Translate(hmax + Dim_ft1, 0, ElevBot + GlobalVars.RefElevs.Elev_Adj())
                        Cage_Rung44.Rotate(ValretroFunctions.DegToRad(Orientation), Vector3D.AxisZ)
                        Cage_Rung44.Rotate(ValretroFunctions.DegToRad(-90), Vector3D.AxisX)
                        'draw the cage only if Ladder length extends higher
                        eq.Add(Cage_Rung44, "Ladder")  'add layer here, defining to Ladder

                    Next cID

                    Cage_Body.Translate(hmax + Dim_ft1, 0, ElevBot + GlobalVars.RefElevs.Elev_Adj())
                    Cage_Body.Rotate(devDept.Geometry.Utility.DegToRad(Orientation), Vector3D.AxisZ)
                    Cage_Body.Rotate(devDept.Geometry.Utility.DegToRad(-90), Vector3D.AxisX)
                    eq.Add(Cage_Body, "Ladder")


                    'Add "2nd" body for the remaining cage supports
                    Body_2.Translate(hmax + Dim_ft1, 0, ElevBot + GlobalVars.RefElevs.Elev_Adj())
                    Body_2.Rotate(devDept.Geometry.Utility.DegToRad(Orientation), Vector3D.AxisZ)
                    Body_2.Rotate(devDept.Geometry.Utility.DegToRad(-90), Vector3D.AxisX)
                    eq.Add(Body_2, "Ladder")

                End If 'Cage should only go from 7 ft and up.
            End If

            ' The origin adjustment applies to the whole list after every part has been added.
            If Adjust Is Nothing = False Then

                Adjust.TranslateOrigin(eq)

            End If

        Catch ex As Exception
            ' Any failure while building returns an empty list, so the stack is drawn without the
            ' ladder rather than with part of it.
            Return New EntityList
        End Try

        Return eq
    End Function

#End Region
End Class
