' Declares what a lug configuration supplies: unit-bearing dashboard inputs, 3D entities, a key
' diagram, validation, file IO, stress checks and output, plus geometry for its attachment,
' cylinder, stiffeners, cheek plates and bolting. The channel configurations in this document
' override members of the same shape, such as Entities, Validate, FileIO, KeyDiagram and
' StressChecks. Their checks and solids are driven by Hl, L1, L2, W1, Twa and the attached beam.
Imports System.Windows.Media
Imports devDept.Eyeshot
Imports devDept.Eyeshot.Entities
Imports devDept.Geometry
Imports ZalsaDex
Imports QualaTia.LugStiffeners
Imports MathNet.Numerics

''' <summary>
''' In the channel configurations, Entities returns an empty list when there is no load and
''' IsLiftSys is false. If any step throws, it returns the list built so far.
''' </summary>
Public Interface ILugBase
	Inherits IGridImageSelectionItem

	'Dashboard Properties
	'Entities.
	''' <summary>
	''' Returns the entities with the lug/group/piece in the global XYZ coordinates of the LiftSys center line reference (_CenterLine)
	''' </summary>
	''' <returns></returns>
	Function Entities(X As Double, Y As Double, Z As Double, rX As Double, rY As Double, rZ As Double,
				 Rotation_Angle As Double,
				 Rotation_Vector As Vector3D,
				 Rotation_Pt As Point3D,
				 LugShiftRotate As ClsEntityTransformation, Chg_vpLug As ClsEntityChange_Collection, TextSize As Double,
			 IsLiftSys As Boolean, Optional ShowDimensions As Boolean = True) As EntityList
	''' <summary>
	''' The channel configurations build a new BitmapImage from a pack URI on every read, naming the
	''' file by KeyImage, which switches to the bolted image when IsBolted is true.
	''' </summary>
	ReadOnly Property KeyDiagram As ImageSource
	Property Id As String
	Property SoloPostID As Integer
	Sub SetDisableValidation(ByVal value As Boolean)
	ReadOnly Property UIEntries As IEnumerable(Of IEntry)
	ReadOnly Property Help(Optional TOCLevel As Integer = 0, Optional HeaderTextHorizontalAlignment As Windows.HorizontalAlignment = Windows.HorizontalAlignment.Center) As ClsOutput_Collection
	''' <summary>
	''' The channel configurations append Id and a dot to prefix before passing it to their IO
	''' helpers, so each configuration's values sit under its own key.
	''' </summary>
	Sub FileIO(prefix As String)
	Sub RaisePropertyIsLoad()
	''' <summary>
	''' In the channel configurations, Validate returns at once while DisableValidation is true and
	''' holds it true until the end, so a call back into Validate during the run does nothing. At
	''' the end it asks the parent ClsLug to refresh its key diagram.
	''' </summary>
	Sub Validate()
	Property Prefix As String
	Property CheckOut As ClsCheckOutput_Collection
	Property WorstCases As ClsWorstCase_Collection
	ReadOnly Property InputEcho(TOCLevel As Integer, LugDesc As String, CheckOut As ClsCheckOutput_Collection) As ClsOutput_Collection

	ReadOnly Property Nd As Units.Dimensionless

	Property Loads As ClsPtLoad_Collection
	' Weld Load
	ReadOnly Property Fexx As Units.Stress
	Property Material As ClsMaterial

	ReadOnly Property NumElements As Units.Integer
	ReadOnly Property StressChecks As List(Of ClsStressCheckCollection)
	Property AnalysisType As LugAnalysisTypes
	ReadOnly Property DetailedOutput As Boolean
	Sub StressChecksReset()
	Function WeldLoad(Load As ClsPtLoad) As ZalsaDex.ClsPtLoad
	Property T As Units.Length
	Property Tc As Units.Length
	Property Dh As Units.Length
	Function Dpin() As Units.Length
	Property Radius As Units.Length
	Function LugWidthAtHole() As Units.Length
	Function Be() As Units.Length
	Property Nw As String
	''' <summary>
	''' For the channel web configuration, the overlap L1+L2-Hl may not exceed the beam depth. With
	''' L1=5, L2=4 and depth 8, Hl=2 gives 7 and passes, while Hl=0.5 gives 8.5 and fails the checks
	''' on L1, L2 and Hl alike.
	''' </summary>
	Property Hl As Units.Length
	Property Twa As Units.Length
	Property L1 As Units.Length
	Property L2 As Units.Length
	''' <summary>
	''' For the channel end configuration, W1 plus twice Twa must fit the beam depth, or the depth
	''' less both flange thicknesses when Loc is "Inside". A depth of 8 and flanges of 0.5 give 7
	''' inside, so Twa=0.25 allows W1 up to 6.5.
	''' </summary>
	Property W1 As Units.Length
	Property W2 As Units.Length
	''' <summary> Returns true central portion of lug is sloped to avoid attachment/channel top corner.
	''' </summary>
	Function IsLugSloped() As Boolean
	Function CantileverLength() As Double
	'Geometry
	ReadOnly Property DistHoleToBase As Double
	Function DistFromBase(_DistFromHole As Units.Length) As Double
	Function WidthLeft(DistFromHole As Units.Length) As Units.Length
	Function WidthRight(DistFromHole As Units.Length) As Units.Length

	Property IsLapTypeLug As Boolean

	'Lift System Info
	ReadOnly Property VectorOriginToCylinderCenterline As Vector3D
	ReadOnly Property StackRotation As Vector3D

	Property TailOffset As Double

	ReadOnly Property Lunbraced As Units.Length

	Property IsPair As Units.Boolean
	Property PairSpacing As Units.Length

	'Geometry of Structural Attachment
	Property PairAngle As Units.Angular

	'=====================================================================================================================================================
	'Stress
	ReadOnly Property LoadPoints As IEnumerable(Of Point3D)

	ReadOnly Property CalculateStressInStiffener As Boolean

	ReadOnly Property AxisAxial As Vector3D

	ReadOnly Property AxisWeak As Vector3D

	ReadOnly Property AxisStrong As Vector3D

	ReadOnly Property InPlane As Plane

	ReadOnly Property OutPlaneFactor As Units.Dimensionless

	Property CheekPlate As ClsCheekPlates

	Property IsCheek As Boolean
	'Attachment/Cylinder
	Function DescAttach() As String
	ReadOnly Property Tattach As Units.Length

	ReadOnly Property AttachCirc As Units.Length

	ReadOnly Property AttachLong As Units.Length

	Property AttachCylinder As ClsAttachCylinder

	Property Dcyl As Units.Length
	Property Tcyl As Units.Length

	'Lug
	Property IsRepad As Boolean
	Property Rt As Units.Length
	Property Rw As Units.Length
	Property Rl As Units.Length

	Property Dt As Units.Length
	Property Tt As Units.Length

	'Stress
	Property Twk As Units.Length
	Property Lt As Units.Length
	Property Tko As Units.Length
	Property Tki As Units.Length
	Property Dk As Units.Length
	Property CoefOfFriction As Units.Dimensionless
	'Dashboard Inputs
	Property HasShackle As Boolean

	ReadOnly Property LineModulusRepad As ClsLineModulus
	ReadOnly Property LineModulusAttach As ClsLineModulus
	ReadOnly Property CylinderAxisBednar As Axes
	ReadOnly Property AttachAxisBednar As Axes
	ReadOnly Property CylinderAxisWRC As Axes
	ReadOnly Property AttachAxisWRC As Axes

	Property Stiffeners As ClsLugStiffeners
	ReadOnly Property IsStiff As Boolean
	''' <summary>
	''' Distance between lug and stiffeners.  Can be zero if welded to stiffener.
	''' </summary>
	''' <returns></returns>
	Property Ws As Units.Length

	' Bolting
	ReadOnly Property IsBolted As Boolean
	ReadOnly Property Bolt As ClsBolt
	Property Erow As Units.Length
	Property Ecol As Units.Length
	Property Nrow As Units.Integer
	Property Ncol As Units.Integer

	Property Srow As Units.Length
	Property Scol As Units.Length
	'Reactive
	Property BoltMaterialSpec As String
	ReadOnly Property BoltUltimateStress As Units.Stress
	ReadOnly Property BoltYieldStress As Units.Stress
	Property Db As Units.Length
	Property Dbh As Units.Length
	Property IsSlip As Units.Boolean
	'Report
	ReadOnly Property SlipCriticalRequirements As String

	ReadOnly Property BoltEdgeDistCol As Units.Length
	ReadOnly Property BoltEdgeDistRow As Units.Length

	Property AllowLocalStressOverride As Units.Boolean

	Property AllowLocalStressUser As Units.Stress
End Interface
