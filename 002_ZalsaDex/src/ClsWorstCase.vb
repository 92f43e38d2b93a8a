''' <summary>
''' Holds one worst-case load result: a required and an actual value, the load case that produced
''' it, and a WorstType string that decides how Ratio compares the two values. Each UI wrapper field
''' is built with Me and the name of the property it shows, and UserInput hands six of them to the
''' grid as columns. The unity column never stores a value; it calls Ratio each time it is read.
''' Result turns that same ratio into PASS or FAIL, using a band chosen by UnitType's name. SetAll
''' fills the raw values, but UnitType must be assigned separately before Result is called, because
''' Result reads UnitType.Name directly.
''' </summary>
<Serializable()> Public Class ClsWorstCase
	Inherits WPFNotificationsBase
	Implements IUserInput

	'This is for temporary reports/calcs that use the Maximum or Minimum from a list of loads. I.e.:
	' The Minimum Height Resultant Forces of the Shell.
	' The Maximum Stress and Value_Reqd

	Sub New()

	End Sub

#Region "Properties"

	'Unity
	Private _UnityRatioUI As New Units.Unity(Me, "Unity Ratio", "", "", PublicConst.Sign.Signed, "UnityRatioUI") With {.BaseOverrideGet = Function(x As ClsWorstCase) x.Ratio(), .TextAlignment = Windows.TextAlignment.Center}
	''' <summary>
	''' BaseOverrideGet computes this column from Ratio on every read, so any change to WorstType,
	''' Value_Act or Value_Reqd shows up here without the value being stored.
	''' </summary>
	Public Property UnityRatioUI() As Units.Unity
		Get
			Return _UnityRatioUI
		End Get
		Set(ByVal value As Units.Unity)
			_UnityRatioUI = value
		End Set
	End Property

	Private _Description As String
	Public Property Description() As String
		Get
			Return _Description
		End Get
		Set(ByVal value As String)
			_Description = value
		End Set
	End Property

	''' <summary>
	''' The UI wrappers find their data through the property-name string given here ("Description"),
	''' so renaming the property means updating this string as well.
	''' </summary>
	Private _DescriptionUI As UIString = New UIString(Me, "Description", "Description", "", "DescriptionUI")
	Public Property DescriptionUI As UIString
		Get
			Return _DescriptionUI
		End Get
		Set(value As UIString)
			_DescriptionUI = value
		End Set
	End Property


	Private _LoadNum As Integer
	Public Property LoadNum As Integer
		Get
			Return _LoadNum
		End Get
		Set(ByVal value As Integer)
			_LoadNum = value
		End Set
	End Property

	Private _LoadNumUI As New UIEntry(Me, "LoadNum", PublicConst.UITypes.Integer, Unit.Integer, "LoadNum", "", "LoadNumUI") With {.TextAlignment = Windows.TextAlignment.Center}
	Public Property LoadNumUI As UIEntry
		Get
			Return _LoadNumUI
		End Get
		Set(value As UIEntry)
			_LoadNumUI = value
		End Set
	End Property

	Private _LoadDesc As String
	Public Property LoadDesc As String
		Get
			Return _LoadDesc
		End Get
		Set(ByVal value As String)
			_LoadDesc = value
		End Set
	End Property

	''' <summary>
	''' Direction, Hot and Corroded are filled by SetAll but are not among the UserInput columns.
	''' </summary>
	Private _Direction As Integer
	Public Property Direction As Integer
		Get
			Return _Direction
		End Get
		Set(ByVal value As Integer)
			_Direction = value
		End Set
	End Property

	Private _Hot As Boolean
	Public Property Hot As Boolean
		Get
			Return _Hot
		End Get
		Set(ByVal value As Boolean)
			_Hot = value
		End Set
	End Property
	Private _Corroded As Boolean
	Public Property Corroded As Boolean
		Get
			Return _Corroded
		End Get
		Set(ByVal value As Boolean)
			_Corroded = value
		End Set
	End Property

	Private _WorstType As String
	Public Property WorstType As String
		Get
			Return _WorstType
		End Get
		Set(ByVal value As String)
			_WorstType = value
		End Set
	End Property

	''' <summary>
	''' Environment.NewLine splits the column header across two lines.
	''' </summary>
	Private _WorstTypeUI As New UIString(Me, "WorstType", $"Worst Case{Environment.NewLine}Type", "", "WorstTypeUI")
	Public Property WorstTypeUI As UIString
		Get
			Return _WorstTypeUI
		End Get
		Set(value As UIString)
			_WorstTypeUI = value
		End Set
	End Property

	''' <summary>
	''' Joins the items with a newline between them but none after the last one, so {"A","B"} gives
	''' "A" + newline + "B". An empty or Nothing sequence gives "".
	''' </summary>
	Private Function ToolTipHelper(ByVal ToolTipItems As IEnumerable(Of String)) As String
		Dim ToolTipBuilder = ""
		If ToolTipItems Is Nothing Then
			Return ToolTipBuilder
		End If
		Dim i = 0
		For Each item In ToolTipItems
			i += 1
			If i = ToolTipItems.Count Then
				ToolTipBuilder += item
			Else
				ToolTipBuilder += $"{item}{Environment.NewLine}"
			End If
		Next
		Return ToolTipBuilder
	End Function

	''' <summary>
	''' Returning "" for Nothing means no parameter list is shown. An empty sequence still gets the
	''' header line, with nothing after it.
	''' </summary>
	Private Function ToolTipBuilder(ByVal ToolTipItems As IEnumerable(Of String)) As String
		If ToolTipItems Is Nothing Then
			Return ""
		End If
		Return $"These are the list of parameters that can be changed to impact this value:{Environment.NewLine}{ToolTipHelper(ToolTipItems)}"
	End Function

	Private _ActualToolTipItems As IEnumerable(Of String)
	Public Property ActualToolTipItems As IEnumerable(Of String)
		Get
			Return _ActualToolTipItems
		End Get
		Set(value As IEnumerable(Of String))
			_ActualToolTipItems = value
		End Set
	End Property

	Private _RequiredToolTipItems As IEnumerable(Of String)
	Public Property RequiredToolTipItems As IEnumerable(Of String)
		Get
			Return _RequiredToolTipItems
		End Get
		Set(value As IEnumerable(Of String))
			_RequiredToolTipItems = value
		End Set
	End Property


	Private _Value_Reqd As Double
	Public Property Value_Reqd As Double
		Get
			Return _Value_Reqd
		End Get
		Set(ByVal value As Double)
			_Value_Reqd = value
		End Set
	End Property
	''' <summary>
	''' Formats Value_Reqd through UnitType and gives Nothing while UnitType is unset. The setter
	''' ignores its input, so the bound column can only display the value.
	''' </summary>
	Public Property ValueReqString As String
		Get
			Return UnitType?.SendStrToForm(Value_Reqd)
		End Get
		Set(value As String)

		End Set
	End Property

	''' <summary>
	''' Bound to the formatted ValueReqString, not the raw Double. The tooltip is rebuilt from
	''' RequiredToolTipItems whenever SetToolTip is evaluated.
	''' </summary>
	Private _Value_ReqdUI As UIString = New UIString(Me, "ValueReqString", "Required Value", "", "Value_ReqdUI") With {.SetToolTip = Function(x As ClsWorstCase) ToolTipBuilder(x.RequiredToolTipItems), .TextAlignment = Windows.TextAlignment.Center}
	Public Property Value_ReqdUI As UIString
		Get
			Return _Value_ReqdUI
		End Get
		Set(value As UIString)
			_Value_ReqdUI = value
		End Set
	End Property

	Private _Value_Act As Double
	Public Property Value_Act As Double
		Get
			Return _Value_Act
		End Get
		Set(ByVal value As Double)
			_Value_Act = value
		End Set
	End Property
	Public Property ValueActString As String
		Get
			Return UnitType?.SendStrToForm(Value_Act)
		End Get
		Set(value As String)

		End Set
	End Property

	''' <summary>
	''' Same pattern as the required column: it shows ValueActString and builds its tooltip from
	''' ActualToolTipItems.
	''' </summary>
	Private _Value_ActUI As UIString = New UIString(Me, "ValueActString", "Actual Value", "", "Value_ActUI") With {.SetToolTip = Function(x As ClsWorstCase) ToolTipBuilder(x.ActualToolTipItems), .TextAlignment = Windows.TextAlignment.Center}
	Public Property Value_ActUI As UIString
		Get
			Return _Value_ActUI
		End Get
		Set(value As UIString)
			_Value_ActUI = value
		End Set
	End Property

	Private _UnitType As ClsUnit
	Public Property UnitType As ClsUnit
		Get
			Return _UnitType
		End Get
		Set(ByVal value As ClsUnit)
			_UnitType = value
		End Set
	End Property

	Private _Value_Act_Secondary As Double
	Public Property Value_Act_Secondary As Double
		Get
			Return _Value_Act_Secondary
		End Get
		Set(ByVal value As Double)
			_Value_Act_Secondary = value
		End Set
	End Property

	Private _Override_Pass As Boolean = False
	Public Property Override_Pass As Boolean
		Get
			Return _Override_Pass
		End Get
		Set(ByVal value As Boolean)
			_Override_Pass = value
		End Set
	End Property

	''' <summary>
	''' Stores a flag inside Value_Act. Convert.ToBoolean returns True for any non-zero Double, so
	''' 0.5 reads as True. Setting this overwrites Value_Act.
	''' </summary>
	Public Property Value_Boolean As Boolean
		Get
			Return Convert.ToBoolean(Value_Act)
		End Get
		Set(ByVal value As Boolean)
			Value_Act = value.ConvertToDouble
		End Set
	End Property

	Private _LoadCaseDependent As Boolean = True
	Public Property LoadCaseDependent As Boolean
		Get
			Return _LoadCaseDependent
		End Get
		Set(ByVal value As Boolean)
			_LoadCaseDependent = value
		End Set
	End Property

	''' <summary>
	''' A new array is built on each call, and its order sets the column order in the grid.
	''' </summary>
	Public ReadOnly Property UserInput As IEnumerable(Of IEntry) Implements IUserInput.UserInput
		Get
			Return New IEntry() {DescriptionUI, WorstTypeUI, LoadNumUI, Value_ActUI, Value_ReqdUI, UnityRatioUI}
		End Get
	End Property

	Public ReadOnly Property Help(Optional TOCLevel As Integer = 0, Optional HeaderTextHorizontalAlignment As System.Windows.HorizontalAlignment = System.Windows.HorizontalAlignment.Center) As ClsOutput_Collection Implements IUserInput.Help
		Get
			Return New ClsOutput_Collection
		End Get
	End Property

	Public Overrides Sub Validate()
		' The unity ratio must not exceed 1 for the entry to validate.
		UnityRatioUI.Places3.ValueMeets("<=", 1, "The Unity ratio exceeded the passing ratio and values need to be adjusted for it to pass.", True, False, 0)
		' Raises change notifications on every entry after the check, so the bound controls
		' refresh.
		IEntryHelper.RaisePropertyChangedAll(Me)
	End Sub


#End Region

#Region "SetAll"
	''' <summary>
	''' The parameters share the backing-field names, so inside this method those names mean the
	''' arguments, and the fields are set only through the properties. UnitType, LoadDesc and the
	''' tooltip lists are not set here.
	''' </summary>
	Public Sub SetAll(_Description As String, _LoadNum As Integer, _Direction As Integer, _Hot As Boolean, _Corroded As Boolean, _WorstType As String, _Value_Reqd As Double, _Value_Act As Double)

		Description = _Description
		LoadNum = _LoadNum
		Direction = _Direction
		Hot = _Hot
		Corroded = _Corroded
		WorstType = _WorstType
		Value_Reqd = _Value_Reqd
		Value_Act = _Value_Act

	End Sub
#End Region

#Region "Methods"

	''' <summary>
	''' A result above 1 is worse than required. Maximum Stress with an actual of 30 and a required
	''' of 40 gives 0.75. Minimum Dimension inverts the division so that a larger actual value is
	''' better: required 6 and actual 8 gives 0.75. Any WorstType not listed returns 0, which Result
	''' treats as passing in its plain and default branches.
	''' </summary>
	Public Function Ratio() As Double
		Select Case WorstType
			Case "Maximum Stress"
				Return Value_Act / Value_Reqd
			Case "Maximum Dimension"
				Return Value_Act / Value_Reqd
			Case "Minimum Dimension"
				Return Value_Reqd / Value_Act
			Case "Minimum Capacity"
				Return Value_Act / Value_Reqd
			Case "Ratio"
				Return Value_Act / Value_Reqd
			Case Else
				Return 0
		End Select
	End Function

#End Region

	''' <summary>
	''' The three plain unity units and any unmatched unit pass when the ratio is at most 1.
	''' PlusOrMinus05 passes only in (0.95, 1.05], so 1.03 passes and exactly 0.95 fails.
	''' PlusOrMinus10 passes only in (0.9, 1.1].
	''' </summary>
	Public Function Result() As String
		Dim rat = Ratio()
		If UnitType.Name.In({Unit.Unity.Places3.Name, Unit.Unity.Places0.Name, Unit.Unity.Scientific.Name}) Then
			'ratio should be <= 1
			If Ratio() <= 1 Then
				Return "PASS"
			End If
			Return "FAIL"
		ElseIf UnitType.Name = Unit.Unity.PlusOrMinus05.Name Then
			If rat <= 1.05 And rat > 0.95 Then
				Return "PASS"
			End If
			Return "FAIL"
		ElseIf UnitType.Name = Unit.Unity.PlusOrMinus10.Name Then
			If rat <= 1.1 And rat > 0.9 Then
				Return "PASS"
			End If
			Return "FAIL"
		Else
			If rat <= 1 Then
				Return "PASS"
			End If
			Return "FAIL"
		End If
	End Function

End Class
