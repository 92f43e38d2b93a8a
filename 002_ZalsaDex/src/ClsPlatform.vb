' Models a platform fixed to a stack at a given elevation, covering a plan-view arc from a start
' angle to an end angle, with a radial width out from the stack surface. Weight, live load, deck
' area and wind area are worked out from the arc, the width and the stack outer diameter at the
' platform's elevation. When Override is set, the weight and wind area come from stored user
' values instead. Each setter for angles, width and override wind area calls Validate, which
' checks inputs, raises change notices and validates the parent. Entities builds the 3D deck,
' rails and posts, and FileIO exchanges the fields under prefixed keys.
Imports ZalsaDex.General
Imports ZalsaDex.Units
Imports ZalsaDex.Codes
Imports devDept.Eyeshot
Imports devDept.Eyeshot.Entities
Imports devDept.Graphics
Imports devDept.Geometry
Imports ZalsaDex.Extensions
Imports ZalsaDex.Interfaces

<Serializable()> Public Class ClsPlatform
    Inherits StackAttachDiscrete
    Implements IUserInput, ValretroFileIO.IFileIO

    Public Overrides ReadOnly Property StackAttachLoadType As String
        Get
            Return "Point"
        End Get
    End Property
    ''' <summary>
    ''' The top is the elevation plus the fixed platform height, capped by AtMost at the riser
    ''' height, so a platform near the top of the riser never reports a top above Riser.Ht. The
    ''' setter discards its value because the top is always derived.
    ''' </summary>
    Public Overrides Property TopElev As Double
        Get
            Return (Elevation + PublicConst.Plat_Height).AtMost(Riser.Ht)
        End Get
        Set(value As Double)
        End Set
    End Property
    ''' <summary>
    ''' The bottom is simply Elevation, and the setter discards its value for the same reason as
    ''' TopElev.
    ''' </summary>
    Public Overrides Property ElevBot As Double
        Get
            Return Elevation
        End Get
        Set(value As Double)
        End Set
    End Property

    Public Overrides Property ElevUI As UIEntry

    ''' <summary>
    ''' Returns the two derived elevations, top first, then bottom.
    ''' </summary>
    Public Overrides Function List_Elev() As System.Collections.Generic.IEnumerable(Of Double)
        Return {TopElev, ElevBot}
    End Function
    ''' <summary>
    ''' Int truncates the swept angle, so an arc from 300° to 60° shows as "Platform (120°)". The
    ''' setter discards its value because the text is rebuilt on every read.
    ''' </summary>
    Public Overrides Property Description As String
        Get
            Return $"Platform ({Int(Total_Ang())}°) and {Width.ToString_LenBig} Wide at Elev " & PublicUnits.Unit.Elevation.Flex3.SendStrToForm(Elevation, True, False)
        End Get

        Set(value As String)
        End Set
    End Property

    ''' <summary>
    ''' A start of 0 and an end of 360 make a new platform a full circle. Total_Ang also treats
    ''' equal start and end angles as 360.
    ''' </summary>
    Private _Start_Ang As Double = 0
    Public Property Start_Ang As Double
        Get
            Return _Start_Ang
        End Get
        Set(value As Double)
            _Start_Ang = value
            Validate()
        End Set
    End Property
    Public Property Start_AngUI As UIEntry

    Private _End_Ang As Double = 360
    Public Property End_Ang As Double
        Get
            Return _End_Ang
        End Get
        Set(value As Double)
            _End_Ang = value
            Validate()
        End Set
    End Property
    Public Property End_AngUI As UIEntry

    Private _Width As Double = 3.5
    Public Property Width As Double
        Get
            Return _Width
        End Get
        Set(value As Double)
            _Width = value
            Validate()
        End Set
    End Property
    Public Property WidthUI As UIEntry
    Public Property Override As Units.Boolean

    ''' <summary>
    ''' Weight grows linearly with stack OD, in proportion to the swept angle, and with the square
    ''' of the width relative to 3.5. Example: an OD of 6, 360° and a width of 3.5 give (990 + 1150)
    ''' × 1 × 1 = 2140. The same OD at 180° and a width of 7 gives 2140 × 0.5 × 4 = 4280. An
    ''' override OD within 0.0001 of zero falls back to the OD found at the platform elevation.
    ''' </summary>
    Public Function Platform_Wt(Optional StackODOverride_ft As Double = 0) As Double

        Dim m_StackOD As Double = If(IsZero(StackODOverride_ft, 0.0001), StackOD, StackODOverride_ft)
        Platform_Wt = Int((165 * m_StackOD + 1150) * (Total_Ang() / 360) * (Me.Width / 3.5) ^ 2)
    End Function

    ''' <summary>
    ''' The sweep runs from start to end, wrapping past 360. Example: start 30 and end 90 give 60,
    ''' while start 300 and end 60 give 360 − 300 + 60 = 120. Identical angles give a full 360. The
    ''' strict comparisons are tested first, so 10 and 10.005 yield 0.005, not 360.
    ''' </summary>
    Public Function Total_Ang() As Double
        If End_Ang > Start_Ang Then
            Total_Ang = End_Ang - Start_Ang
        ElseIf Start_Ang > End_Ang Then
            Total_Ang = 360 - Start_Ang + (End_Ang - 0)
        ElseIf IsMatch(Start_Ang, End_Ang, 0.01) Then
            Total_Ang = 360
        End If
    End Function

    Private _WeightValue As Double
    ''' <summary>
    ''' With Override on, the stored value is returned. Otherwise the computed Platform_Wt is
    ''' returned. The setter always stores, so a value entered while Override is off is kept for
    ''' when it is switched on.
    ''' </summary>
    Public Overrides Property WeightValue As Double
        Get
            If Me.Override Then Return _WeightValue
            Return Platform_Wt()
        End Get
        Set(value As Double)
            _WeightValue = value
            Validate()
        End Set
    End Property

    Public Overrides Property Weight As Weight

    ''' <summary>
    ''' The live load is the deck area from Surf_Area times the live load per unit area taken from
    ''' the active codes.
    ''' </summary>
    Public Overrides ReadOnly Property WeightLive() As Double
        Get
            Return Surf_Area() * GlobalValretroStack.StackSys.Codes.LiveLoad.Live_Load
        End Get
    End Property
    Public ReadOnly Property StackOD As Double
        Get
            Return FindOD(Elevation).Feet
        End Get
    End Property

    Public Property StackODUI As UIEntry

    ''' <summary>
    ''' The getter returns the stored value only under Override. Otherwise it computes the shaped
    ''' area with the global shape factor and the OD at this elevation. The setter stores
    ''' unconditionally, like WeightValue.
    ''' </summary>
    Private _Override_WindArea As Double = 0
    Public Property Override_WindArea As Double
        Get
            If Override Then
                Return _Override_WindArea
            Else
                Return WindAreaShaped(GlobalValretroStack.StackSys.Codes.Shape_Factors.LandP, FindOD(Elevation).Feet)
            End If
        End Get
        Set(value As Double)
            _Override_WindArea = value
            Validate()
        End Set
    End Property
    Public Property Override_WindAreaUI As UIEntry

    ''' <summary>
    ''' Checks are rerun from scratch on every call, and any change notices or parent validation
    ''' triggered here cannot recurse back into a second run.
    ''' </summary>
    Public Overloads Overrides Sub Validate()

        ' Nested calls return immediately while a run is in progress, because the flag is set
        ' before anything that could call back in.
        If DisableValidation Then Exit Sub
        DisableValidation = True

        ' Earlier errors are cleared first, so only problems found in this run remain attached.
        ClearErrorsAll()
        Header = "Platform"

        ' With global validation on, the flag must still be cleared, or every later Validate call
        ' would exit at the first check.
        If ZalsaDex.Validation.ValidationGlobal Then
            DisableValidation = False
            Exit Sub

        End If

        ' Elevation and width must be positive. The override-only checks below apply just when the
        ' user supplies weight and wind area, since computed values need no check.
        ValidateElevation("Elevation", Me.Elevation, Header)
        ValueMeets("Elevation", Me.Elevation, ">", 0.0, PublicUnits.Unit.Elevation.Flex3, Header, "", False, False, 0.01)
        ValueMeets("Width", Me.Width, ">", 0, PublicUnits.Unit.Length.Ft_m_3places, Header, "", True, False, 0.01)
        If Me.Override Then
            Weight.Lb.ValueMeets(">", 0, "", True, True, 0.01)
            ValueMeets("Override_WindArea", Override_WindArea, ">", 0.0, PublicUnits.Unit.WindArea, Header, "", True, True, 0.01)


        End If


        ' Override and the wind area are announced explicitly because their displayed values and
        ' enabled states depend on Override, not only on the field that changed.
        Override.RaisePropertyChanged()
        RaisePropertyChanged("Override_WindArea")
        IEntryHelper.RaisePropertyChangedAll(Me)

        ' The parent is validated only after this platform's own checks and notices, so it sees
        ' the updated values.
        ValidateParent()

        ' Clearing the flag re-enables validation for the next setter call.
        DisableValidation = False
    End Sub

    ''' <summary>
    ''' This order sets the order of rows in the editor and in Help. StackODUI is not included.
    ''' </summary>
    Public Overrides ReadOnly Property UIEntries As System.Collections.Generic.IEnumerable(Of IEntry)
        Get
            Return {ElevUI, Start_AngUI, End_AngUI, WidthUI, Override, Weight, Override_WindAreaUI}
        End Get
    End Property

    ''' <summary>
    ''' Adds an introduction paragraph and a link to the general help layout, which builds one entry
    ''' per item in UIEntries.
    ''' </summary>
    Public Overrides ReadOnly Property Help(Optional TOCLevel As Integer = 0, Optional HeaderTextHorizontalAlignment As System.Windows.HorizontalAlignment = System.Windows.HorizontalAlignment.Center) As ClsOutput_Collection
        Get
            Dim m_Output As New ClsOutput_Collection
            With m_Output

                .AddLineMulti("Platforms are used to allow personnel to safely reach high elevations on a stack.  The platform can add significant weight and wind area to a stack, and so they must be considered in the structural analysis.  For more details on the basis for calculating wind area and weight, please refer to this article: ")
                .AddBlank()
                .AddURL("", "https://support.example/solutions/articles/ladders-and-platforms", "How does ValretroStack handle Ladders and Platforms")
                .AddBlank()

            End With
            Return HelpBuilders.HelpBuilder.Standard(Me.UIEntries, "Platform", "Platform", , , m_Output, TOCLevel, HeaderTextHorizontalAlignment)
        End Get

    End Property

    ''' <summary>
    ''' Every UI entry is created here, before Defaults runs. Weight and the override wind area are
    ''' enabled only while Override is true.
    ''' </summary>
    Public Sub New()
        ElevUI = New UIEntry(Me, "Elevation", PublicConst.UITypes.DoubleU, PublicUnits.Unit.Elevation.Flex3, "Elevation", "Platform", "ElevUI") With {
           .HeaderColor = Media.Brushes.Bisque
       }

        Start_AngUI = New UIEntry(Me, "Start_Ang", PublicConst.UITypes.DoubleU, PublicUnits.Unit.Angular.Degrees.Places2, "Start Angle", "This represents the Starting Angle of the Platform in the plan view.", "Start_AngUI") With {
   .HeaderColor = Media.Brushes.Lavender
}
        End_AngUI = New UIEntry(Me, "End_Ang", PublicConst.UITypes.DoubleU, PublicUnits.Unit.Angular.Degrees.Places2, "End Angle", "This represents the Ending Angle of the Platform in the plan view.", "End_AngUI") With {
           .HeaderColor = Media.Brushes.Lavender
       }

        WidthUI = New UIEntry(Me, "Width", PublicConst.UITypes.DoubleU, PublicUnits.Unit.Length.Ft_m_3places, "Platform" & Environment.NewLine & "Width", "The radial distance from the OD of the stack to the OD of the Platform.", "WidthUI")

        Dim m_Override As New Units.Boolean(Me, "Override", "", "By checking this option you are indicating that you are going to override the Weight and Wind Area Settings. If you uncheck this box then you are indicating that you want the software to automatically calculate values based upon the design codes that has been selected. This is only recommended if the user is competent and has a sound technical basis for overriding the standard values.", "Override") With {
           .HeaderColor = Media.Brushes.Bisque
       }
        Override = m_Override

        Weight = New Units.Weight(Me, "Weight", "", "The total weight per Platform. This field is automatically calculated unless Override is used.", PublicConst.Sign.Signed, "Weight") With {
           .BaseOverride = NameOf(WeightValue),
           .SetEnable = Function(x As ClsPlatform) x.Override,
           .HeaderColor = Media.Brushes.Bisque
       }

        StackODUI = New UIEntry(Me, "StackOD", PublicConst.UITypes.DoubleU, PublicUnits.Unit.Length.Ft_m_3places, "Stack OD", "Outer Diameter of Stack at Elevation", "StackODUI") With {
           .Description = "Stack Outer Diameter"
       }

        Override_WindAreaUI = New UIEntry(Me, "Override_WindArea", PublicConst.UITypes.Double, PublicUnits.Unit.WindArea, "Wind Area", "The total Wind Area per length of Platform. This field is automatically calculated unless Override is used.  If a platform extends from 103.5 ft to 100 ft and has an area of 10 sq ft/ft, then the total wind area will be (103.5-100)*10 = 35 sq ft.", "Override_WindAreaUI") With {
            .SetEnable = Function(x As ClsPlatform) x.Override,
            .HeaderColor = Media.Brushes.Bisque
         }
        Defaults()
    End Sub

    ''' <summary>
    ''' The UI entries are built before any value is assigned, because the setters call Validate,
    ''' which uses Override and Weight.
    ''' </summary>
    Public Sub New(_Elev As Double, _Start_ang As Double, _End_Ang As Double, _Weight As Double, _Width As Double, Optional _Override_WindArea As Double = 0, Optional _Override As Boolean = False)
        ElevUI = New UIEntry(Me, "Elevation", PublicConst.UITypes.DoubleU, PublicUnits.Unit.Elevation.Flex3, "Elevation", "Platform", "ElevUI") With {
           .HeaderColor = Media.Brushes.Bisque
       }
        Start_AngUI = New UIEntry(Me, "Start_Ang", PublicConst.UITypes.DoubleU, PublicUnits.Unit.Angular.Degrees.Places2, "Start Angle", "This represents the Starting Angle of the Platform in the plan view.", "Start_AngUI") With {
   .HeaderColor = Media.Brushes.Lavender
}
        End_AngUI = New UIEntry(Me, "End_Ang", PublicConst.UITypes.DoubleU, PublicUnits.Unit.Angular.Degrees.Places2, "End Angle", "This represents the Ending Angle of the Platform in the plan view.", "End_AngUI") With {
           .HeaderColor = Media.Brushes.Lavender
       }
        WidthUI = New UIEntry(Me, "Width", PublicConst.UITypes.DoubleU, PublicUnits.Unit.Length.Ft_m_3places, "Platform" & Environment.NewLine & "Width", "The radial distance from the OD of the stack to the OD of the Platform.", "WidthUI")

        Dim m_Override As New Units.Boolean(Me, "Override", "", "By checking this option you are indicating that you are going to override the Weight and Wind Area Settings. If you uncheck this box then you are indicating that you want the software to automatically calculate values based upon the design codes that has been selected. This is only recommended if the user is competent and has a sound technical basis for overriding the standard values.", "Override") With {
           .HeaderColor = Media.Brushes.Bisque
       }
        Override = m_Override

        Weight = New Units.Weight(Me, "Weight", "", "The total weight per Platform. This field is automatically calculated unless Override is used.", PublicConst.Sign.Signed, "Weight") With {
           .BaseOverride = NameOf(WeightValue),
           .SetEnable = Function(x As ClsPlatform) x.Override,
           .HeaderColor = Media.Brushes.Bisque
       }

        StackODUI = New UIEntry(Me, "StackOD", PublicConst.UITypes.DoubleU, PublicUnits.Unit.Length.Ft_m_3places, "Stack OD", "Outer Diameter of Stack at Elevation", "StackODUI") With {
           .Description = "Stack Outer Diameter"
       }

        Override_WindAreaUI = New UIEntry(Me, "Override_WindArea", PublicConst.UITypes.Double, PublicUnits.Unit.WindArea, "Wind Area", "The total Wind Area per length of Platform. This field is automatically calculated unless Override is used.  If a platform extends from 103.5 ft to 100 ft and has an area of 10 sq ft/ft, then the total wind area will be (103.5-100)*10 = 35 sq ft.", "Override_WindAreaUI") With {
            .SetEnable = Function(x As ClsPlatform) x.Override,
            .HeaderColor = Media.Brushes.Bisque
         }

        ' Override is assigned last. The Override_WindArea setter stores its value regardless of
        ' Override, so nothing is lost by that order.
        Elevation = _Elev
        Start_Ang = _Start_ang
        End_Ang = _End_Ang
        Weight.Lb.Value = _Weight
        Width = _Width
        Override_WindArea = _Override_WindArea
        [Override].Value = _Override

        Defaults()
    End Sub

    ''' <summary>
    ''' Runs last in both constructors, so validation is re-enabled only once every entry and value
    ''' exists.
    ''' </summary>
    Private Sub Defaults()
        LayerElevation = "Elevations Platforms"
        DisableValidation = False
    End Sub

    ''' <summary>
    ''' For arcs up to 90°, Width is counted once. For wider arcs it is counted twice, then added to
    ''' the OD and halved. Example: a width of 3.5, an OD of 6 and a 180° arc give (7 + 6) × 0.5 =
    ''' 6.5.
    ''' </summary>
    Public Function WindAreaUnShaped(Cf_LandP As Double, StackOD As Double) As Double

        Dim length As Double = If(Total_Ang() <= 90, Width, 2 * Width)
        Return If(Override, Override_WindArea, (length + StackOD) * 0.5)

    End Function

    ''' <summary>
    ''' Same length rule as the unshaped area, but multiplied by the shape factor. With the numbers
    ''' above and a factor of 1.2, the result is 6.5 × 1.2 = 7.8. Under Override the stored area is
    ''' returned unscaled.
    ''' </summary>
    Public Function WindAreaShaped(Cf_LandP As Double, StackOD As Double) As Double

        Dim LineLength As Double = If(Total_Ang() <= 90, Width, 2 * Width)
        Return If(Override, Override_WindArea, (LineLength + StackOD) * 0.5 * Cf_LandP)

    End Function


    ''' <summary>
    ''' The deck area is the annulus between the stack OD and the OD plus twice the width, scaled by
    ''' the swept fraction. Example: an OD of 6 and a width of 3.5 give an outer diameter of 13, so
    ''' π/4 × (169 − 36) ≈ 104.46 for a full circle, or about 52.23 for 180°. An override of zero or
    ''' less uses the OD at the elevation.
    ''' </summary>
    Public Function Surf_Area(Optional StackODOverride_ft As Double = 0) As Double

        Dim Total_Ang As Double = Me.Total_Ang()
        Dim m_StackOD As Double = If(StackODOverride_ft > 0, StackODOverride_ft, FindOD(Elevation).Feet)

        Dim m_OuterD As Double = m_StackOD + 2 * Width
        Surf_Area = Math.PI / 4 * (m_OuterD ^ 2 - m_StackOD ^ 2) * (Total_Ang / 360)

    End Function

    ''' <summary>
    ''' Each riser element gets the shaped area computed with its own elevation's shape factor and
    ''' its own OD. The += adds to the element's existing Platform total on every call.
    ''' </summary>
    Public Overrides Sub UpdateWindArea()

        If Elevation > 0 Then

            RiserElems.ForEach(Sub(x) x.WindAreas.Platform += WindAreaShaped(Codes.Shape_Fac_LandP(x.Elevation), x.OD))

        End If

    End Sub
    ''' <summary>
    ''' Builds the deck, two circumferential rails, evenly spaced posts and, for partial arcs,
    ''' radial end rails. Any exception yields an empty list instead of propagating.
    ''' </summary>
    Public Overrides Function Entities(Optional Adjust As ClsEntitiesAdjust = Nothing) As EntityList

        Dim m_Entities As New EntityList

        Try

            Dim start_angle As Double = Start_Ang.ToRadians
            Dim end_angle As Double = End_Ang.ToRadians
            ' Equal start and end angles mean a full circle, so the end is pushed one turn ahead
            ' to give a 2π sweep.
            If IsMatch(start_angle, end_angle, 0.01) Then
                end_angle = start_angle + 2 * Math.PI

            End If


            ' Indices 1 to 8 are used. Index 0 is left unused by the path builders' 1-based
            ' ranges.
            Dim X(8) As Double
            Dim Y(8) As Double 'different y coordinates are required for the elevation view
            Dim m_StackOD As CommonUnit = FindOD(Elevation).Feet


            ' X is the radial distance from the stack axis and Y is height. The deck outline
            ' starts 0.25 beyond the stack radius and reaches Width further out.
            Dim RMid As Double = (m_StackOD) / 2

            X(1) = RMid + 0.25 + Width
            Y(1) = 0.25
            X(2) = X(1)
            Y(2) = 0
            X(3) = RMid + 0.25
            Y(3) = 0
            X(4) = X(3)
            Y(4) = 0.25
            X(5) = X(4) + 0.5 / 16
            Y(5) = Y(4)
            X(6) = X(5)
            Y(6) = 0.5 / 6
            X(7) = X(1) - 0.5 / 16
            Y(7) = Y(6)
            X(8) = X(7)
            Y(8) = Y(1)

            Dim m_WorkingEntity As LinearPath = Eyeshot_Methods.CreateLinearPath(X, Y, 1, 8)

            ' When the start is past the end, one turn is added so the sweep is positive. Example:
            ' 300° to 60° becomes 300° to 420°, a sweep of 120°.
            If start_angle > end_angle Then end_angle = end_angle + 2 * Math.PI
            Dim m_CompositeCurve As New CompositeCurve(m_WorkingEntity)
            Dim m_Region As New Region(m_CompositeCurve)
            ' The outline is revolved about Z, giving a Z-up solid. It is lowered by its own small
            ' offset and then raised to the platform elevation.
            Dim m_Solid As Solid = m_Region.RevolveAsSolid(start_angle, end_angle - start_angle, Vector3D.AxisZ, Point3D.Origin, 20, PublicConst.DwgTol)
            m_Solid.Translate(0, 0, -0.5 / 6)
            m_Solid.Translate(0, 0, Me.Elevation)
            ' Turning −90° about X moves model height from Z onto Y. That is the vertical axis the
            ' rest of the drawing uses, as the Y shift by Elev_Adj at the end confirms.
            m_Solid.Rotate(devDept.Geometry.Utility.DegToRad(-90), Vector3D.AxisX)
            m_Entities.Add(m_Solid, "Platform")


            ' This second outline forms the top rail near the deck's outer edge, and it is placed
            ' so its top sits at Elevation + Plat_Height.
            X(1) = RMid + 0.25 + Width - 0.5 / 16
            Y(1) = (1 / 6)
            X(2) = X(1)
            Y(2) = 0
            X(3) = X(1) + 0.5 / 24
            Y(3) = 0
            X(4) = X(3)
            Y(4) = 1.75 / 12
            X(5) = X(1) + (1 / 6)
            Y(5) = Y(4)
            X(6) = X(5)
            Y(6) = 1 / 6

            m_WorkingEntity = Eyeshot_Methods.CreateLinearPath(X, Y, 1, 6)
            m_CompositeCurve = New CompositeCurve(m_WorkingEntity)
            m_Region = New Region(m_CompositeCurve)
            m_Solid = m_Region.RevolveAsSolid(start_angle, end_angle - start_angle, Vector3D.AxisZ, Point3D.Origin, 20, PublicConst.DwgTol)
            m_Solid.Translate(0, 0, Me.Elevation - (1 / 6) + PublicConst.Plat_Height)

            m_Solid.Rotate(-(Math.PI / 2), Vector3D.AxisX)
            m_Entities.Add(m_Solid, "Platform")


            ' The copy is shifted 1.75 down along Y, now vertical, to form a lower rail.
            Dim temp As Object = m_Solid.Clone
            temp.Translate(0, -1.75, 0)
            m_Entities.Add(temp, "Platform")


            ' This outline is a post section at the outer edge. It is extruded upward by the
            ' platform height and then turned to the start angle.
            X(1) = RMid + 0.25 + Width - 0.5 / 16
            Y(1) = 1 / 6
            X(2) = X(1) - 0.5 / 24
            Y(2) = Y(1)
            X(3) = X(2)
            Y(3) = 0.5 / 24
            X(4) = X(1) - 1 / 6
            Y(4) = Y(3)
            X(5) = X(4)
            Y(5) = 0
            X(6) = X(1)
            Y(6) = 0

            Dim m_List As List(Of ICurve) = Eyeshot_Methods.CreateICurveList(X, Y, 1, 6)
            m_CompositeCurve = New CompositeCurve(m_List)
            m_Region = New Region(m_CompositeCurve)
            Dim m_Solid2 As Solid = m_Region.ExtrudeAsSolid(New Vector3D(0, 0, PublicConst.Plat_Height), 0.01)
            m_Solid2.Translate(0, 0, Me.Elevation)
            m_Solid2.Rotate(start_angle, Vector3D.AxisZ)

            ' The arc length at the post radius is reduced by 1/6. Example: an OD of 6 and a width
            ' of 3.5 give a radius of 6.71875, so a half circle gives 21.107 − 0.167 ≈ 20.94.
            Dim m_RunningLength As Double = X(1) * (end_angle - start_angle)
            m_RunningLength -= 1 / 6

            ' Continuing the example: Int(20.94 / 3) + 1 = 7 spaces. The end angle is 20.94 /
            ' 6.71875 ≈ 3.117 radians, so each step is about 0.445 radians.
            Dim m_NumSupports As Double = Int(m_RunningLength / 3) + 1 'The minimim number of Supports (3 feet apart approximately)
            Dim m_EndSupportAngle As Double = m_RunningLength / X(1)
            Dim m_OtherSupportAngle As Double = m_EndSupportAngle / m_NumSupports 'The suport angles between the start and end support must be equal


            ' The loop places spaces + 1 posts, the first at the start angle and the last at the
            ' end support angle. In the example that is 8 posts.
            For i As Double = 1 To m_NumSupports + 1
                Dim m_Temp As Entity = m_Solid2.Clone
                Dim multiplier As Double = (i - 1)
                m_Temp.Rotate(m_OtherSupportAngle * multiplier, Vector3D.AxisZ, Point3D.Origin)
                m_Temp.Rotate(-(Math.PI / 2), Vector3D.AxisX)
                m_Entities.Add(m_Temp, "Platform")
            Next

            ' Only a partial arc has open ends that need radial rails.
            If end_angle - start_angle < 2 * Math.PI Then
                ' A copy of the post is returned to the origin and laid along X. It is then
                ' stretched from the platform height to Width, which makes it a radial member, and
                ' placed at the top of the inner edge at the start angle.
                Dim Solid3 As Solid = m_Solid2.Clone
                Solid3.Rotate(-start_angle, Vector3D.AxisZ)
                Solid3.Translate(-X(1), 0, -Elevation)
                Solid3.Rotate(-(Math.PI / 2), Vector3D.AxisZ)
                Solid3.Rotate((Math.PI / 2), Vector3D.AxisY)
                Solid3.Scale(Width / PublicConst.Plat_Height, 1, 1)
                Solid3.Translate(RMid + 0.25 + 0.5 / 16, 0, Elevation + PublicConst.Plat_Height)
                Solid3.Rotate(start_angle, Vector3D.AxisZ)
                Solid3.Rotate(-(Math.PI / 2), Vector3D.AxisX)
                m_Entities.Add(Solid3, "Platform")

                ' Solid4 is the lower radial rail, 1.75 below. Solid5 and Solid6 are both rails
                ' turned about the now-vertical Y axis to the end support angle.
                Dim Solid4 As Solid = Solid3.Clone
                Solid4.Translate(0, -1.75, 0)

                m_Entities.Add(Solid4, "Platform")

                Dim Solid5 As Solid = Solid3.Clone
                Solid5.Rotate(m_EndSupportAngle, Vector3D.AxisY)
                m_Entities.Add(Solid5, "Platform")

                Dim Solid6 As Solid = Solid4.Clone
                Solid6.Rotate(m_EndSupportAngle, Vector3D.AxisY)
                m_Entities.Add(Solid6, "Platform")
            End If

            ' The whole set is shifted vertically by the reference elevation adjustment, then
            ' moved by the optional origin adjustment when one is given.
            m_Entities.Translate(0, RefElevs.Elev_Adj, 0)
            If Not Adjust Is Nothing Then
                Adjust.TranslateOrigin(m_Entities)
            End If
        Catch ex As Exception
            Return New EntityList
        End Try

        Return m_Entities
    End Function

    ''' <summary>
    ''' Each field is paired with a key built from the prefix. Override_WindArea goes through its
    ''' property, whose getter returns the computed area while Override is off.
    ''' </summary>
    Public Overrides Sub FileIO(prefix As String)

        ValretroFileIO.LineIO($"{prefix}ELEV", Elevation, 0)
        ValretroFileIO.LineIO($"{prefix}START_ANG", Start_Ang, 0)
        ValretroFileIO.LineIO($"{prefix}END_ANG", End_Ang, 0)
        Me.Weight.Lb.LineIO($"{prefix}WEIGHT", 0)
        ValretroFileIO.LineIO($"{prefix}WIDTH", Width, 3.5)
        ValretroFileIO.LineIO($"{prefix}OVERRIDE_WINDAREA", Override_WindArea, 0)
        Me.Override.All.LineIO($"{prefix}OVERRIDE", False)
    End Sub

End Class
