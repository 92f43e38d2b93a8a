' Declares what any lift system must supply so that the dashboard, file IO, output and the 3D view
' can treat implementations alike. Besides its own members, it inherits IGridImageSelectionItem
' and System.ComponentModel.INotifyDataErrorInfo, so an implementation reports input errors
' through the standard .NET error-notification interface.
Imports devDept.Eyeshot
Imports ZalsaDex
Imports ZalsaDex.Units
Imports ZalsaDex.Output

''' <summary>
''' Lift system contract: dimensions, weight, four lug slots, ValretroStack link, file IO, output and
''' model dimensions.
''' </summary>
Public Interface ILift
	Inherits ZalsaDex.IGridImageSelectionItem, System.ComponentModel.INotifyDataErrorInfo 'LiftSysSpec

	'Dashboard Inputs

	Property Wa As Length
	Property Wb As Length
	Property H As Length
	Property Hb As Length
	Property La As Length
	Property Lb As Length
	Property L As Length

	Property Wcog As Length
	Property Lcog As Length

	Property Ltail As Length
	'Properties
	Property Llift As Length
	Property SoloPostID As Integer

	' Dashboard Outputs
	Property Lug1Selected As ClsLug
	Property Lug2Selected As ClsLug
	Property Lug3Selected As ClsLug
	Property Lug4Selected As ClsLug
	''' <summary>
	''' LugSelections is read-only and declared apart from the four settable slots, so nothing here
	''' ties its contents to Lug1Selected through Lug4Selected.
	''' </summary>
	ReadOnly Property LugSelections As IEnumerable(Of ClsLug)

	Property Wt As Weight

	ReadOnly Property KeyDiagram As System.Windows.Media.ImageSource

	ReadOnly Property LiftImage As String

	''' <summary>
	''' Two Boolean types appear here: IsValretroStackLink uses ZalsaDex.Units.Boolean, while
	''' ValretroStackFileSupported uses the language Boolean.
	''' </summary>
	Property IsValretroStackLink As ZalsaDex.Units.Boolean
	Property ValretroStackFile As String

	Sub FileIO(prefix As String)
	Sub FileIOValretroStack(IOType As String)
	Property ValretroStackLift As ZalsaDex.ClsLift

	Function Generate_Output() As ClsOutput_Collection

	Sub Create_LiftSys()

	ReadOnly Property Help(Optional TOCLevel As Integer = 0, Optional HeaderTextHorizontalAlignment As Windows.HorizontalAlignment = Windows.HorizontalAlignment.Center) As ClsOutput_Collection

	Property ValretroStackFileSupported As Boolean

	''' <summary>
	''' The text size is a Double here, as TextSize is in ILugBase.Entities.
	''' </summary>
	Function Entities_Dimensions(TextSz As Double) As EntityList
End Interface
