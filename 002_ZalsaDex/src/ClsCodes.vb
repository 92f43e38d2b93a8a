' Holds the design-standard selections for a stack analysis and ties each one to a calculation
' object for stress, wind, vortex shedding, fatigue and seismic. Lookup tables are loaded once
' from resources and shared by every instance. They convert between the display descriptions held
' in the backing fields and the code keys that the Code_ properties return. A comprehensive
' Standard pushes its listed wind, stress, vortex and fatigue keys into those categories, and each
' Current property then picks the entry with that key from its category dictionary. Every
' selection change moves global validation onto the selected entries and raises change
' notifications. Input echo, load combinations, help text and the analysis passes are all handed
' to the Current objects.
Imports System.Windows
Imports System.Windows.Media

<Serializable>
Partial Public Class ClsCodes
    Inherits WPFNotificationsBaseRiser
    Implements IUserInput

  ''' <summary>
  ''' Lookup tables shared by every instance of the class. Each is filled once by the shared
  ''' constructor below, then queried by table name, column and value to turn a display description
  ''' into a code key and back, and to supply the dropdown lists.
  ''' </summary>
  Private Shared Property DtStandard As New XMLReadMultipleFiles
  Private Shared Property DtVortex As New XMLReadMultipleFiles
  Private Shared Property DtWind As New XMLReadMultipleFiles
  Private Shared Property DtStress As New XMLReadMultipleFiles
  Private Shared Property DtFatigue As New XMLReadMultipleFiles
  Private Shared Property DtSeismic As New XMLReadMultipleFiles
  ''' <summary>
  ''' The shared constructor runs before the first instance is built, so the Code_Standard
  ''' assignment in the instance constructor can already find its row. Each call passes the same
  ''' table name that the later GetRow, GetField and DropDown_List calls use, together with the
  ''' "Short_Description" column that the dropdowns read.
  ''' </summary>
  Shared Sub New()
    DtStandard.AddDatatables(My.Resources.Standard, "Standard", "Short_Description")
    DtStress.AddDatatables(My.Resources.Stress, "Stress", "Short_Description")
    DtWind.AddDatatables(My.Resources.Wind, "Wind", "Short_Description")
    DtVortex.AddDatatables(My.Resources.Vortex, "Vortex", "Short_Description")
    DtFatigue.AddDatatables(My.Resources.Fatigue, "Fatigue", "Short_Description")
    DtSeismic.AddDatatables(My.Resources.Seismic, "Seismic", "Short_Description")
  End Sub
  ''' <summary>
  ''' Produces a new instance whose selections match this one. Each Code_ assignment goes through
  ''' the matching display-property setter, so every assignment raises that category's event and
  ''' runs Validate on the copy.
  ''' </summary>
  Public Function Clone() As ClsCodes
    Dim Codes As New ClsCodes
    Codes.Code_Fatigue = Code_Fatigue
    Codes.Code_Seismic = Code_Seismic
    ' For a non-custom standard, assigning Code_Standard rewrites Wind, Stress, Vortex and Fatigue
    ' from the standard's table row. The Stress, Vortex and Wind assignments that follow therefore
    ' replace those table values with this instance's own. Fatigue was assigned before this line,
    ' so it is left with the table's value.
    Codes.Code_Standard = Code_Standard
    Codes.Code_Stress = Code_Stress
    Codes.Code_Vortex = Code_Vortex
    Codes.Code_Wind = Code_Wind
    Codes.Shape_Factors = Shape_Factors
    ' LiveLoad and Deflection are produced through their own Clone methods rather than handed over
    ' as they are.
    Codes.LiveLoad = LiveLoad.Clone
    Codes.Deflection = Deflection.Clone

    ' The new instance already has dictionaries built by its field initialisers with itself as
    ' Parent. Each one is replaced here by the result of CloneDictionaryWithParent on this
    ' instance's dictionary, with the new instance passed in.
    Codes.DictionaryFatigue = DictionaryFatigue.CloneDictionaryWithParent(Codes.With())
    Codes.DictionaryVortex = DictionaryVortex.CloneDictionaryWithParent(Codes.With())
    Codes.DictionaryWind = DictionaryWind.CloneDictionaryWithParent(Codes.With())
    Codes.DictionarySeismic = DictionarySeismic.CloneDictionaryWithParent(Codes.With())
    Codes.DictionaryStress = DictionaryStress.CloneDictionaryWithParent(Codes.With())
    ' Parent is taken from the source, so the copy sits under the same owner as the original.
    Codes.Parent = Me.Parent


    Return Codes.With()
  End Function
  ''' <summary>
  ''' Editing is handed to the WPF design-code window with this instance, and that window's Boolean
  ''' result is returned unchanged.
  ''' </summary>
  Public Overrides Function Edit() As Boolean
    Return WPFDesignCodes.Edit(Me)
  End Function
  ''' <summary>
  ''' Persists the selections under keys built from the given prefix; a prefix of "X." gives the
  ''' standard key "X.CODES.CODE". Each LineIO call pairs a key with a property and a code key used
  ''' as the fallback. The four per-category keys are used only for the custom standard. Any other
  ''' standard rewrites those categories from its table row when Code_Standard is assigned, so they
  ''' need no keys of their own.
  ''' </summary>
  Public Overrides Sub FileIO(ByVal prefix As String)

    prefix = prefix & "CODES."


    ValretroFileIO.LineIO(prefix & "CODE", Code_Standard, "Code_Std_STS16")
    ValretroFileIO.LineIO(prefix & "Seismic", Code_Seismic, "Code_Seismic_None")
    If Code_Standard = "Code_Std_Custom" Then
      ' The risk acknowledgement is stored only alongside custom selections, which are the only
      ' case where its checkbox is shown.
      AcceptRisk.All.LineIO(prefix & "AcceptRisk", True)

      ValretroFileIO.LineIO(prefix & "WIND", Code_Wind, "Code_Wind_ASCE705")
      ValretroFileIO.LineIO(prefix & "VORTEX", Code_Vortex, "Code_Vortex_STS16")
      'Prior to June 2022 there was Code_Vortex_STS11 which is no longer supported and so it is replaced with Code_Vortex_STS16
      If Code_Vortex = "Code_Vortex_STS11" Then Code_Vortex = "Code_Vortex_STS16"
      ValretroFileIO.LineIO(prefix & "STRESS", Code_Stress, "AISC36016")
      ValretroFileIO.LineIO(prefix & "FATIGUE", Code_Fatigue, "Code_Fatigue_AISC36010")
    End If
    ' LiveLoad and Deflection share the "CODES." prefix, so their keys sit under the same branch
    ' as the code selections.
    LiveLoad.FileIO(prefix)
    Deflection.FileIO(prefix)

    ' Each stress entry persists its own inputs under "CODES.STRESS.". An entry is skipped when
    ' another entry earlier in the loop has already reported the same Code_Stress value. If two
    ' entries report one value, only the first one reached writes or reads that branch.
    Dim ListStress As New List(Of String)
    For Each D In DictionaryStress
      If Not ListStress.Contains(D.Value.Code_Stress) Then
        ListStress.Add(D.Value.Code_Stress)
        D.Value.FileIO(prefix & "STRESS.")
      End If
    Next
    ' The wind loop follows the same first-seen rule, keyed by each entry's own Code_Wind value,
    ' under "CODES.WIND.".
    Dim ListWind As New List(Of String)
    For Each D In DictionaryWind
      If Not ListWind.Contains(D.Value.Code_Wind) Then
        ListWind.Add(D.Value.Code_Wind)
        D.Value.FileIO(prefix & "WIND.")
      End If
    Next
    ' The vortex loop follows the same first-seen rule, keyed by each entry's Code_Vortex value,
    ' under "CODES.VORTEX.".
    Dim ListVortex As New List(Of String)
    For Each D In DictionaryVortex
      If Not ListVortex.Contains(D.Value.Code_Vortex) Then
        ListVortex.Add(D.Value.Code_Vortex)
        D.Value.FileIO(prefix & "VORTEX.")
      End If
    Next
    ' The fatigue loop follows the same first-seen rule, keyed by each entry's Code_Fatigue value,
    ' under "CODES.FATIGUE.".
    Dim ListFatigue As New List(Of String)
    For Each D In DictionaryFatigue
      If Not ListFatigue.Contains(D.Value.Code_Fatigue) Then
        ListFatigue.Add(D.Value.Code_Fatigue)
        D.Value.FileIO(prefix & "FATIGUE.")
      End If
    Next
    ' The seismic loop follows the same first-seen rule, keyed by each entry's Code_Seismic value,
    ' under "CODES.SEISMIC.".
    Dim ListSeismic As New List(Of String)
    For Each D In DictionarySeismic
      If Not ListSeismic.Contains(D.Value.Code_Seismic) Then
        ListSeismic.Add(D.Value.Code_Seismic)
        D.Value.FileIO(prefix & "SEISMIC.")
      End If
    Next


    ' Shape factors use the fixed prefix "R0" rather than the CODES prefix that everything above
    ' receives.
    Shape_Factors.FileIO("R0")
    ' Called last so that the selections just processed decide which calculation objects have
    ' global validation enabled.
    UpdateGlobalValidation()
  End Sub

  ''' <summary>
  ''' Backing store for the comprehensive standard. It holds the display description, not the code
  ''' key; Code_Standard is derived from it on every read.
  ''' </summary>
  Private _Standard As String
  ''' <summary>
  ''' The setter stores the description, copies the standard's category codes into the individual
  ''' selections, and then refreshes validation. Seismic is never copied, so it keeps its own
  ''' selection.
  ''' </summary>
  Public Property Standard As String
    Get
      Return _Standard
    End Get
    Set(value As String)
      ' Any text not found in StandardList, including Nothing, is replaced by the first list
      ' entry. The lookup below can then rely on a row existing for the stored description.
      If value.In(StandardList) = False Then value = StandardList.First 'This prevents an error if the value is not contained in the list
      _Standard = value
      ' Code_Standard reads the row for the description just stored, so this lookup goes
      ' description to key and back to the same row.
      Dim Row As DataRow = DtStandard.GetRow("Standard", "StandardCode", Code_Standard)
      If Row IsNot Nothing Then
        If Code_Standard <> "Code_Std_Custom" Then
          ' Blank columns leave that category as it was. A non-blank value is sent through the
          ' Code_ setter, which raises that category's event and runs Validate. If all four
          ' columns are filled, one Standard change runs Validate five times: once per category
          ' and once at the end.
          If IsBlank(Row.Item("Wind_Loads").ToString) = False Then Code_Wind = Row.Item("Wind_Loads").ToString
          If IsBlank(Row.Item("Stress_Criteria").ToString) = False Then Code_Stress = Row.Item("Stress_Criteria").ToString
          If IsBlank(Row.Item("Vortex_Shedding").ToString) = False Then Code_Vortex = Row.Item("Vortex_Shedding").ToString
          If IsBlank(Row.Item("Fatigue_Criteria").ToString) = False Then Code_Fatigue = Row.Item("Fatigue_Criteria").ToString
          'Dont need Seismic
        End If
      End If
      UpdateGlobalValidation()
      Validate()
    End Set
  End Property
  ''' <summary>
  ''' Nothing is stored here. The getter derives the key from Standard on every read, and the setter
  ''' converts a key into a description before storing it through Standard.
  ''' </summary>
  Public Property Code_Standard As String
    Get
      Dim Row As DataRow = DtStandard.GetRow("Standard", "Short_Description", Standard)
      Return Row.Item("StandardCode").ToString
    End Get
    Set(value As String)
      ' Two keys are remapped before the lookup. For example, "Code_Std_STS11" resolves to the row
      ' of "Code_Std_STS16", and "Code_Std_Canadian" resolves to the row of "Code_Std_NBCC10".
      If value = "Code_Std_STS11" Then value = "Code_Std_STS16"
      If value = "Code_Std_Canadian" Then value = "Code_Std_NBCC10"
      ' Any key containing "custom", in any letter case, selects the description "Custom" without
      ' a table lookup. Every other key must match a StandardCode in the table, because the row
      ' found is dereferenced directly.
      If value.ToLower.Contains("custom") Then
        Standard = "Custom"
      Else
        Dim Row As DataRow = DtStandard.GetRow("Standard", "StandardCode", value)
        Standard = Row.Item("Short_Description").ToString
      End If
    End Set
  End Property

  ''' <summary>
  ''' Items come from the Short_Description column. The Standard setter checks incoming values
  ''' against this same list.
  ''' </summary>
  Public ReadOnly Property StandardList As IEnumerable(Of String)
    Get
      Return DtStandard.DropDown_List("Standard", "Short_Description")
    End Get
  End Property
  ''' <summary>
  ''' Dropdown bound to the Standard property, with its items taken from StandardList. No enable
  ''' condition is set here, unlike the four category dropdowns.
  ''' </summary>
  Public Property StandardUI As New UIDropDown(Me, "Standard", "Comprehensive Standards", TTComprehensive, "StandardUI") With {.BindItemSource = "StandardList"}  'Entry

  Private Property StandardCodeLongDesc As String 'Entry



  ''' <summary>
  ''' Shown only while Code_Standard is the custom key. Its value takes part in the enable condition
  ''' of the stress, wind, vortex and fatigue dropdowns, so those stay disabled until it is checked.
  ''' </summary>
  Public Property AcceptRisk As New Units.Boolean(Me, "Accept Risk of Using Customized", "", "User must accept the risk of using customized codes, which pose great risk if the user doesn't understand the implications.  Click the button for additional help explaining these risks.", "AcceptRisk") With {.SetVisibility = Function(x As ClsCodes) x.Code_Standard.In("Code_Std_Custom")}

  Public ReadOnly Property HelpRisk As String = "Help on Risk"  'Action
  ''' <summary>
  ''' Shares the same visibility rule as AcceptRisk. Clicking it runs HelpRiskClick.
  ''' </summary>
  Public Property HelpRiskUI As New UIButton(Me, "HelpRisk", "Risks of Using Customized Codes", "Click this button to display an explanation of the risk associated with using customized codes.  If the user fully understands the risk and believes they can manage these risks, then click the box indicating that the risk is accepted.", "HelpRiskUI") With {.ClickMethod = AddressOf HelpRiskClick, .SetVisibility = Function(x As ClsCodes) x.Code_Standard.In("Code_Std_Custom")}

  ''' <summary>
  ''' Opens a new risk-explanation window on each click; nothing from this instance is passed to it.
  ''' </summary>
  Public Sub HelpRiskClick()
    Dim Form As New WPFCustomDesignCode
    Form.LaunchForm()
  End Sub

  ''' <summary>
  ''' For each category, enables global validation on the entry whose key equals the current code
  ''' key and disables it on all others. Stress keys are short forms such as "STS16", unlike the
  ''' prefixed keys of the other categories. A stress entry is enabled only when the table's Codes
  ''' value has that same short form.
  ''' </summary>
  Private Sub UpdateGlobalValidation()

    For Each D In DictionaryWind
      UpdateGlobal(D.Key, D.Value, Code_Wind)
    Next
    For Each D In DictionaryStress
      UpdateGlobal(D.Key, D.Value, Code_Stress)
    Next
    For Each D In DictionaryVortex
      UpdateGlobal(D.Key, D.Value, Code_Vortex)
    Next
    For Each D In DictionaryFatigue
      UpdateGlobal(D.Key, D.Value, Code_Fatigue)
    Next
    For Each D In DictionarySeismic
      UpdateGlobal(D.Key, D.Value, Code_Seismic)
    Next
  End Sub
  ''' <summary>
  ''' Entries that are Nothing are skipped. The match is a plain string equality between the
  ''' dictionary key and the selected code key.
  ''' </summary>
  Private Sub UpdateGlobal(key As String, value As IValidation, keyValue As String)
    If value Is Nothing Then Exit Sub
    If key = keyValue Then
      value.Validation.EnableGlobal()
    Else
      value.Validation.DisableGlobal()
    End If
  End Sub

#Region "Stress"
  ''' <summary>
  ''' Raised on every assignment to Stress, even when the value does not change.
  ''' </summary>
  Public Event StressChanged As EventHandler
  Public Property Stress As String
    Get
      Return _Stress
    End Get
    Set(value As String)
      ' A description not in StressList falls back to "AISC 360-16". The event is raised first,
      ' then validation flags are moved, then Validate refreshes the bindings.
      _Stress = If(StressList.Contains(value), value, "AISC 360-16")
      RaiseEvent StressChanged(Me, New EventArgs)
      UpdateGlobalValidation()
      Validate()
    End Set
  End Property
  ''' <summary>
  ''' Converts the stored description into its key through the Codes column of the Stress table.
  ''' </summary>
  Public Property Code_Stress As String
    Get
      Dim Row As DataRow = DtStress.GetRow("Stress", "Short_Description", Stress)
      Return Row.Item("Codes").ToString
    End Get
    Set(value As String)
      ' Converts a key into its description through the Stress table, passing "STS16" with the
      ' lookup. The Stress setter still checks the result against StressList.
      Stress = DtStress.GetField("Stress", "Codes", value, "STS16", "Short_Description")
    End Set
  End Property
  ''' <summary>
  ''' Default description before any standard is applied. The instance constructor replaces it when
  ''' it assigns Code_Standard.
  ''' </summary>
  Private _Stress As String = "AISC 360-16"
  Public ReadOnly Property StressList As IEnumerable(Of String)
    Get
      Return DtStress.DropDown_List("Stress", "Short_Description")
    End Get
  End Property
  ''' <summary>
  ''' Editable only when the custom standard is selected and the risk has been accepted.
  ''' </summary>
  Public Property StressUI As New UIDropDown(Me, "Stress", "Stress Criteria", TTStress, "StressUI") With {.BindItemSource = "StressList", .SetEnable = Function(x As ClsCodes) x.Code_Standard.In("Code_Std_Custom") And x.AcceptRisk}
  ''' <summary>
  ''' The typed accessors below convert the dictionary's interface value to one concrete class. The
  ''' entry under that key must therefore still hold an object of that class, even after
  ''' CurrentStress has replaced it.
  ''' </summary>
  Public ReadOnly Property Stress_Euro As ClsStress_Euro
    Get
      Return DictionaryStress("EURO")
    End Get
  End Property
  Private ReadOnly Property Stress_BS4076 As ClsStress_BS4076
    Get
      Return DictionaryStress("BS4076")
    End Get
  End Property
  Private ReadOnly Property Stress_NBCC10 As ClsStress_NBCC10
    Get
      Return DictionaryStress("NBCC10")
    End Get
  End Property
  Private ReadOnly Property Stress_NBCC15 As ClsStress_NBCC15
    Get
      Return DictionaryStress("NBCC15")
    End Get
  End Property
  Private ReadOnly Property Stress_NBCC20 As ClsStress_NBCC20
    Get
      Return DictionaryStress("NBCC20")
    End Get
  End Property
  Public ReadOnly Property Stress_CICIND10 As ClsStress_CICIND10
    Get
      Return DictionaryStress("CICIND10")
    End Get
  End Property
  Public ReadOnly Property Stress_ISO13705 As ClsStress_ISO13705
    Get
      Return DictionaryStress("ISO13705")
    End Get
  End Property
  Private ReadOnly Property Stress_Indian As ClsStress_Indian
    Get
      Return DictionaryStress("INDIAN")
    End Get
  End Property
  Private ReadOnly Property Stress_STS16 As ClsStress_STS16
    Get
      Return DictionaryStress("STS16")
    End Get
  End Property
  Private ReadOnly Property Stress_STS21 As ClsStress_STS21
    Get
      Return DictionaryStress("STS21")
    End Get
  End Property
  Private ReadOnly Property Stress_AISC360_16 As ClsStress_AISC360_16
    Get
      Return DictionaryStress("AISC36016")
    End Get
  End Property

  ''' <summary>
  ''' Field initialisers run before the constructor body, so every entry is created with this
  ''' instance as Parent. Keys here are the short forms compared against Code_Stress.
  ''' </summary>
  Private Property DictionaryStress() As New Dictionary(Of String, IStressStandard) From {{"EURO", New ClsStress_Euro With {.Parent = Me}},
     {"AISC36016", New ClsStress_AISC360_16() With {.Parent = Me}},
     {"BS4076", New ClsStress_BS4076() With {.Parent = Me}},
     {"CICIND10", New ClsStress_CICIND10() With {.Parent = Me}},
     {"INDIAN", New ClsStress_Indian() With {.Parent = Me}},
     {"ISO13705", New ClsStress_ISO13705() With {.Parent = Me}},
     {"NBCC10", New ClsStress_NBCC10() With {.Parent = Me}},
     {"NBCC15", New ClsStress_NBCC15() With {.Parent = Me}},
     {"NBCC20", New ClsStress_NBCC20() With {.Parent = Me}},
     {"STS16", New ClsStress_STS16() With {.Parent = Me}},
     {"STS21", New ClsStress_STS21() With {.Parent = Me}}}
  ''' <summary>
  ''' Resolves the object for the selected stress key on every access. The setter replaces the entry
  ''' under the current key and, through the Dictionary indexer, adds it if the key is absent.
  ''' </summary>
  Public Property CurrentStress As IStressStandard
    Get
      Return DictionaryStress.GetValue(Code_Stress)
    End Get
    Set(value As IStressStandard)
      DictionaryStress(Code_Stress) = value
    End Set
  End Property

#End Region '"Stress"

#Region "WIND"
  ''' <summary>
  ''' Raised on every assignment to Wind, even when the value does not change.
  ''' </summary>
  Public Event WindChanged As EventHandler
  Public Property Wind As String
    Get
      Return _Wind
    End Get
    Set(value As String)
      ' A description not in WindList falls back to "NONE", with the same event, flag and Validate
      ' sequence as Stress.
      _Wind = If(WindList.Contains(value), value, "NONE")
      RaiseEvent WindChanged(Me, New EventArgs)
      UpdateGlobalValidation()
      Validate()
    End Set
  End Property
  ''' <summary>
  ''' Converts the stored description into its key through the Codes column of the Wind table.
  ''' </summary>
  Public Property Code_Wind As String
    Get
      Dim Row As DataRow = DtWind.GetRow("Wind", "Short_Description", Wind)
      Return Row.Item("Codes").ToString
    End Get
    Set(value As String)
      ' Converts a key into its description through the Wind table, passing "Code_Wind_ASCE705"
      ' with the lookup.
      Wind = DtWind.GetField("Wind", "Codes", value, "Code_Wind_ASCE705", "Short_Description")
    End Set
  End Property
  ''' <summary>
  ''' Default wind description before any standard is applied.
  ''' </summary>
  Private _Wind As String = "NONE"
  Public ReadOnly Property WindList As IEnumerable(Of String)
    Get
      Return DtWind.DropDown_List("Wind", "Short_Description")
    End Get
  End Property
  ''' <summary>
  ''' Editable only when the custom standard is selected and the risk has been accepted.
  ''' </summary>
  Public Property WindUI As New UIDropDown(Me, "Wind", "Wind Load Criteria", TTwind, "WindUI") With {.BindItemSource = "WindList", .SetEnable = Function(x As ClsCodes) x.Code_Standard.In("Code_Std_Custom") And x.AcceptRisk}
  ''' <summary>
  ''' Returns the key of the entry that holds the ASCE705 object under the current standard. For
  ''' example, "Code_Std_NBCC15" gives "Code_Wind_NBCC15", while any standard other than NBCC10 or
  ''' NBCC15 gives "Code_Wind_ASCE705".
  ''' </summary>
  Private Function Wind_ASCE705_String() As String
    Select Case Code_Standard
      Case "Code_Std_NBCC10" : Return "Code_Wind_NBCC10"
      Case "Code_Std_NBCC15" : Return "Code_Wind_NBCC15"
    End Select

    Return "Code_Wind_ASCE705"
  End Function
  ''' <summary>
  ''' The branch is chosen by Code_Standard, not Code_Wind. Under the three NBCC standards, the
  ''' object lives inside that standard's wind entry as its ASCE705 member. For example, with
  ''' "Code_Std_NBCC20" both the getter and the setter go through
  ''' DictionaryWind("Code_Wind_NBCC20").ASCE705 and leave the top-level "Code_Wind_ASCE705" entry
  ''' untouched.
  ''' </summary>
  Public Property Wind_ASCE705 As ClsWind_ASCE705
    Get
      Select Case Code_Standard
        Case "Code_Std_NBCC10"
          Dim WindNBCC As ClsWind_NBCC10 = DictionaryWind("Code_Wind_NBCC10")
          Return WindNBCC.ASCE705
        Case "Code_Std_NBCC15"
          Dim WindNBCC As ClsWind_NBCC15 = DictionaryWind("Code_Wind_NBCC15")
          Return WindNBCC.ASCE705
        Case "Code_Std_NBCC20"
          Dim WindNBCC As ClsWind_NBCC20 = DictionaryWind("Code_Wind_NBCC20")
          Return WindNBCC.ASCE705
        Case Else
          Return DictionaryWind("Code_Wind_ASCE705")
      End Select
    End Get
    Set(value As ClsWind_ASCE705)
      Select Case Code_Standard
        Case "Code_Std_NBCC10"
          Dim WindNBCC As ClsWind_NBCC10 = DictionaryWind("Code_Wind_NBCC10")
          WindNBCC.ASCE705 = value
        Case "Code_Std_NBCC15"
          Dim WindNBCC As ClsWind_NBCC15 = DictionaryWind("Code_Wind_NBCC15")
          WindNBCC.ASCE705 = value
        Case "Code_Std_NBCC20"
          Dim WindNBCC As ClsWind_NBCC20 = DictionaryWind("Code_Wind_NBCC20")
          WindNBCC.ASCE705 = value
        Case Else
          DictionaryWind("Code_Wind_ASCE705") = value
      End Select
    End Set
  End Property
  ''' <summary>
  ''' Direct accessors for the newer wind entries. The setter replaces the stored object under its
  ''' fixed key, whichever wind code is currently selected.
  ''' </summary>
  Public Property Wind_ASCE710 As ClsWind_ASCE710
    Get
      Return DictionaryWind("Code_Wind_ASCE710")
    End Get
    Set(value As ClsWind_ASCE710)
      DictionaryWind("Code_Wind_ASCE710") = value
    End Set
  End Property
  Public Property Wind_ASCE716 As ClsWind_ASCE716
    Get
      Return DictionaryWind("Code_Wind_ASCE716")
    End Get
    Set(value As ClsWind_ASCE716)
      DictionaryWind("Code_Wind_ASCE716") = value
    End Set
  End Property
  Public Property Wind_ASCE722 As ClsWind_ASCE722
    Get
      Return DictionaryWind("Code_Wind_ASCE722")
    End Get
    Set(value As ClsWind_ASCE722)
      DictionaryWind("Code_Wind_ASCE722") = value
    End Set
  End Property
  ''' <summary>
  ''' Read-only typed views of fixed wind entries. Each one converts the interface value to its
  ''' concrete class, so it relies on the entry keeping that class.
  ''' </summary>
  Public ReadOnly Property Wind_BS6399 As ClsWind_BS6399
    Get
      Return DictionaryWind("Code_Wind_BS6399")
    End Get
  End Property

  Public ReadOnly Property Wind_BSCP3 As ClsWind_BSCP3
    Get
      Return DictionaryWind("Code_Wind_BSCP3")
    End Get
  End Property
  Public ReadOnly Property Wind_CICIND10 As ClsWind_CICIND10
    Get
      Return DictionaryWind("Code_Wind_CICIND10")
    End Get
  End Property
  Public ReadOnly Property Wind_EURO As Wind_Euro
    Get
      Return DictionaryWind("Code_Wind_EURO")
    End Get
  End Property
  Public ReadOnly Property Wind_Indian As ClsWind_Indian
    Get
      Return DictionaryWind("Code_Wind_Indian")
    End Get
  End Property
  Public ReadOnly Property Wind_Indian16 As ClsWind_Indian16
    Get
      Return DictionaryWind("Code_Wind_Indian16")
    End Get
  End Property

  Public ReadOnly Property Wind_NBCC10 As ClsWind_NBCC10
    Get
      Return DictionaryWind("Code_Wind_NBCC10")
    End Get
  End Property
  Public ReadOnly Property Wind_NBCC15 As ClsWind_NBCC15
    Get
      Return DictionaryWind("Code_Wind_NBCC15")
    End Get
  End Property
  Public ReadOnly Property Wind_NBCC20 As ClsWind_NBCC20
    Get
      Return DictionaryWind("Code_Wind_NBCC20")
    End Get
  End Property
  Public ReadOnly Property Wind_NBR6123 As Wind_NBR6123
    Get
      Return DictionaryWind("Code_Wind_NBR6123")
    End Get
  End Property
  Public ReadOnly Property Wind_CFE2008 As ClsWind_CFE2008
    Get
      Return DictionaryWind("Code_Wind_CFE2008")
    End Get
  End Property
  ''' <summary>
  ''' The property name and the key differ: this one reads the "Code_Wind_Manual" entry.
  ''' </summary>
  Public ReadOnly Property Wind_ManualNew As ClsWind_ManualNew
    Get
      Return DictionaryWind("Code_Wind_Manual")
    End Get
  End Property
  ''' <summary>
  ''' Keys are full code keys, matched against Code_Wind by UpdateGlobal and CurrentWind. Every
  ''' entry gets this instance as Parent when the field initialisers run.
  ''' </summary>
  Private Property DictionaryWind() As New Dictionary(Of String, IStackWindStandard) From {
     {"Code_Wind_ASCE705", New ClsWind_ASCE705 With {.Parent = Me}},
     {"Code_Wind_ASCE710", New ClsWind_ASCE710 With {.Parent = Me}},
     {"Code_Wind_ASCE716", New ClsWind_ASCE716 With {.Parent = Me}},
     {"Code_Wind_ASCE722", New ClsWind_ASCE722 With {.Parent = Me}},
     {"Code_Wind_BS6399", New ClsWind_BS6399() With {.Parent = Me}},
     {"Code_Wind_BSCP3", New ClsWind_BSCP3 With {.Parent = Me}},
     {"Code_Wind_CFE2008", New ClsWind_CFE2008() With {.Parent = Me}},
     {"Code_Wind_CICIND10", New ClsWind_CICIND10() With {.Parent = Me}},
     {"Code_Wind_EURO", New Wind_Euro() With {.Parent = Me}},
     {"Code_Wind_Indian", New ClsWind_Indian() With {.Parent = Me}},
     {"Code_Wind_Indian16", New ClsWind_Indian16() With {.Parent = Me}},
     {"Code_Wind_Manual", New ClsWind_ManualNew() With {.Parent = Me}},
     {"Code_Wind_NBCC10", New ClsWind_NBCC10() With {.Parent = Me}},
     {"Code_Wind_NBCC15", New ClsWind_NBCC15() With {.Parent = Me}},
     {"Code_Wind_NBCC20", New ClsWind_NBCC20() With {.Parent = Me}},
     {"Code_Wind_NBR6123", New Wind_NBR6123() With {.Parent = Me}},
     {"Code_Wind_None", New ClsWind_None() With {.Parent = Me}}}
  ''' <summary>
  ''' Resolves the selected wind object on each access. The setter replaces or adds the entry under
  ''' the current key.
  ''' </summary>
  Public Property CurrentWind As IStackWindStandard
    Get
      Return DictionaryWind.GetValue(Code_Wind)
    End Get
    Set(value As IStackWindStandard)
      DictionaryWind(Code_Wind) = value
    End Set
  End Property
  ''' <summary>
  ''' User shape-factor settings. Shape_Fac_Riser consults their override flag first, and
  ''' Shape_Fac_LandP returns their LandP value.
  ''' </summary>
  Public Property Shape_Factors As New ClsShapeFactors
#End Region '"WIND"

#Region "VORTEX  "
  ''' <summary>
  ''' Raised on every assignment to Vortex, even when the value does not change.
  ''' </summary>
  Public Event VortexChanged As EventHandler
  Public Property Vortex As String
    Get
      Return _Vortex
    End Get
    Set(value As String)
      ' A description not in VortexList falls back to "NONE".
      _Vortex = If(VortexList.Contains(value), value, "NONE")
      RaiseEvent VortexChanged(Me, New EventArgs)
      UpdateGlobalValidation()
      Validate()
    End Set
  End Property
  ''' <summary>
  ''' Converts the stored description into its key through the Codes column of the Vortex table.
  ''' </summary>
  Public Property Code_Vortex As String
    Get
      Dim Row As DataRow = DtVortex.GetRow("Vortex", "Short_Description", Vortex)
      Return Row.Item("Codes").ToString
    End Get
    Set(value As String)
      ' Converts a key into its description through the Vortex table, passing "Code_Vortex_STS16"
      ' with the lookup.
      Vortex = DtVortex.GetField("Vortex", "Codes", value, "Code_Vortex_STS16", "Short_Description")
    End Set
  End Property
  Private _Vortex As String = "NONE"
  Public ReadOnly Property VortexList As IEnumerable(Of String)
    Get
      Return DtVortex.DropDown_List("Vortex", "Short_Description")
    End Get
  End Property
  ''' <summary>
  ''' Editable only when the custom standard is selected and the risk has been accepted.
  ''' </summary>
  Public Property VortexUI As New UIDropDown(Me, "Vortex", "Vortex Shedding Criteria", TTvortex, "VortexUI") With {.BindItemSource = "VortexList", .SetEnable = Function(x As ClsCodes) x.Code_Standard.In("Code_Std_Custom") And x.AcceptRisk}
  ''' <summary>
  ''' Public, unlike the other category dictionaries, so outside code can read or replace vortex
  ''' entries directly.
  ''' </summary>
  Public Property DictionaryVortex() As New Dictionary(Of String, IVortexStandard) From {
        {"Code_Vortex_BS4076", New Vortex_BS4076 With {.Parent = Me}},
        {"Code_Vortex_CFE2008", New ClsVortex_CFE2008 With {.Parent = Me}},
        {"Code_Vortex_CICIND10", New Vortex_CICIND10 With {.Parent = Me}},
        {"Code_Vortex_Euro", New ClsVortex_Euro With {.Parent = Me}},
        {"Code_Vortex_Indian", New ClsVortex_Indian With {.Parent = Me}},
        {"Code_Vortex_ISO13705", New ClsVortex_ISO13705 With {.Parent = Me}},
        {"Code_Vortex_STS16", New ClsVortex_STS16 With {.Parent = Me}},
        {"Code_Vortex_STS21", New ClsVortex_STS21 With {.Parent = Me}},
        {"Code_Vortex_None", New ClsVortex_None With {.Parent = Me}}}
  ''' <summary>
  ''' Resolves the selected vortex object on each access. The setter replaces or adds the entry
  ''' under the current key.
  ''' </summary>
  Public Property CurrentVortex As IVortexStandard
    Get
      Return DictionaryVortex.GetValue(Code_Vortex)
    End Get
    Set(value As IVortexStandard)
      DictionaryVortex(Code_Vortex) = value
    End Set
  End Property

#End Region '"VORTEX "

#Region "FATIGUE"


  ''' <summary>
  ''' Raised on every assignment to Fatigue, even when the value does not change.
  ''' </summary>
  Public Event FatigueChanged As EventHandler
  Public Property Fatigue As String
    Get
      Return _Fatigue
    End Get
    Set(value As String)
      ' A description not in FatigueList falls back to "NONE".
      _Fatigue = If(FatigueList.Contains(value), value, "NONE")
      RaiseEvent FatigueChanged(Me, New EventArgs)
      UpdateGlobalValidation()
      Validate()
    End Set
  End Property
  ''' <summary>
  ''' Converts the stored description into its key through the Codes column of the Fatigue table.
  ''' </summary>
  Public Property Code_Fatigue As String
    Get
      Dim Row As DataRow = DtFatigue.GetRow("Fatigue", "Short_Description", Fatigue)
      Return Row.Item("Codes").ToString
    End Get
    Set(value As String)
      ' Converts a key into its description through the Fatigue table, passing
      ' "Code_Fatigue_AISC36010" with the lookup.
      Fatigue = DtFatigue.GetField("Fatigue", "Codes", value, "Code_Fatigue_AISC36010", "Short_Description")
    End Set
  End Property
  Private _Fatigue As String = "NONE"
  Public ReadOnly Property FatigueList As IEnumerable(Of String)
    Get
      Return DtFatigue.DropDown_List("Fatigue", "Short_Description")
    End Get
  End Property
  ''' <summary>
  ''' Editable only when the custom standard is selected and the risk has been accepted.
  ''' </summary>
  Public Property FatigueUI As New UIDropDown(Me, "Fatigue", "Fatigue Criteria", TTfatigue, "FatigueUI") With {.BindItemSource = "FatigueList", .SetEnable = Function(x As ClsCodes) x.Code_Standard.In("Code_Std_Custom") And x.AcceptRisk}
  ''' <summary>
  ''' Typed as ClsFatigue_AISC36010_Parent, the class stored under this key. Help builds its section
  ''' from ClsFatigue_AISC36010 instead.
  ''' </summary>
  Public ReadOnly Property Fatigue_AISC36010 As ClsFatigue_AISC36010_Parent
    Get
      Return DictionaryFatigue("Code_Fatigue_AISC36010")
    End Get
  End Property
  Public ReadOnly Property Fatigue_Euro As ClsFatigue_Euro
    Get
      Return DictionaryFatigue("Code_Fatigue_Euro")
    End Get
  End Property
  Public ReadOnly Property Fatigue_CICIND10 As ClsFatigue_CICIND10
    Get
      Return DictionaryFatigue("Code_Fatigue_CICIND10")
    End Get
  End Property
  ''' <summary>
  ''' Four fatigue entries, each created with this instance as Parent.
  ''' </summary>
  Private Property DictionaryFatigue() As New Dictionary(Of String, IFatigueStandard) From {
      {"Code_Fatigue_AISC36010", New ClsFatigue_AISC36010_Parent With {.Parent = Me}},
      {"Code_Fatigue_CICIND10", New ClsFatigue_CICIND10 With {.Parent = Me}},
      {"Code_Fatigue_Euro", New ClsFatigue_Euro With {.Parent = Me}},
      {"Code_Fatigue_None", New ClsFatigue_None With {.Parent = Me}}}
  ''' <summary>
  ''' Unlike the other Current setters, this one only replaces an existing entry. A key missing from
  ''' the dictionary leaves it unchanged rather than adding it.
  ''' </summary>
  Public Property CurrentFatigue As IFatigueStandard
    Get
      Return DictionaryFatigue.GetValue(Code_Fatigue)
    End Get
    Set(value As IFatigueStandard)
      If DictionaryFatigue.ContainsKey(Code_Fatigue) Then
        DictionaryFatigue(Code_Fatigue) = value
      End If
    End Set
  End Property


#End Region '"FATIGUE"

#Region "SEISMIC"

  ''' <summary>
  ''' Raised on every assignment to Seismic, even when the value does not change.
  ''' </summary>
  Public Event SeismicChanged As EventHandler
  Public Property Seismic As String
    Get
      Return _Seismic
    End Get
    Set(value As String)
      ' A description not in SeismicList falls back to "NONE".
      _Seismic = If(SeismicList.Contains(value), value, "NONE")
      RaiseEvent SeismicChanged(Me, New EventArgs)
      UpdateGlobalValidation()
      Validate()
    End Set
  End Property
  ''' <summary>
  ''' Converts the stored description into its key through the Codes column of the Seismic table.
  ''' </summary>
  Public Property Code_Seismic As String
    Get
      Dim Row As DataRow = DtSeismic.GetRow("Seismic", "Short_Description", Seismic)
      Return Row.Item("Codes").ToString
    End Get
    Set(value As String)
      ' Converts a key into its description through the Seismic table, passing
      ' "Code_Seismic_IBC21" with the lookup.
      Seismic = DtSeismic.GetField("Seismic", "Codes", value, "Code_Seismic_IBC21", "Short_Description")
    End Set
  End Property
  Private _Seismic As String = "NONE"
  Public ReadOnly Property SeismicList As IEnumerable(Of String)
    Get
      Return DtSeismic.DropDown_List("Seismic", "Short_Description")
    End Get
  End Property
  ''' <summary>
  ''' No enable condition is set, so unlike the four other category dropdowns it is not tied to the
  ''' custom standard or AcceptRisk.
  ''' </summary>
  Public Property SeismicUI As New UIDropDown(Me, "Seismic", "Seismic Criteria", TTseismic, "SeismicUI") With {.BindItemSource = "SeismicList"}
  ''' <summary>
  ''' Thirteen seismic entries, each created with this instance as Parent. Keys are full code keys
  ''' compared with Code_Seismic.
  ''' </summary>
  Private Property DictionarySeismic() As New Dictionary(Of String, ISeismicStandard) From {
       {"Code_Seismic_Euro", New EQ_Euro With {.Parent = Me}},
       {"Code_Seismic_IBC12", New ClsEQ_IBC12 With {.Parent = Me}},
       {"Code_Seismic_IBC15", New ClsEQ_IBC15 With {.Parent = Me}},
       {"Code_Seismic_IBC21", New ClsEQ_IBC21 With {.Parent = Me}},
       {"Code_Seismic_IBC24", New ClsEQ_IBC24 With {.Parent = Me}},
       {"Code_Seismic_Indian2015", New EQ_Indian2015 With {.Parent = Me}},
       {"Code_Seismic_Manual", New ClsEQ_Manual() With {.Parent = Me}},
       {"Code_Seismic_NBCC10", New EQ_NBCC10 With {.Parent = Me}},
       {"Code_Seismic_NBCC15", New EQ_NBCC15 With {.Parent = Me}},
       {"Code_Seismic_NBCC20", New EQ_NBCC20 With {.Parent = Me}},
       {"Code_Seismic_Response", New ClsEQ_ResponseNew With {.Parent = Me}},
       {"Code_Seismic_UBC", New ClsEQ_UBC97 With {.Parent = Me}},
       {"Code_Seismic_None", New EQ_None With {.Parent = Me}}}
  ''' <summary>
  ''' Resolves the selected seismic object on each access. The setter replaces or adds the entry
  ''' under the current key.
  ''' </summary>
  Public Property CurrentSeismic As ISeismicStandard
    Get
      Return DictionarySeismic.GetValue(Code_Seismic)
    End Get
    Set(value As ISeismicStandard)
      DictionarySeismic(Code_Seismic) = value
    End Set
  End Property
#End Region

  ''' <summary>
  ''' Assigned in the constructor before any code selection is made.
  ''' </summary>
  Public Property SeismicDescriptions() As Descriptions 'A big table with lots of descriptions in it
  Public Property LiveLoad() As ClsLiveLoad
  Public Property Deflection() As ClsDefl_Criteria

  ''' <summary>
  ''' Returns a new array on every read, holding the eight entries in the order listed.
  ''' </summary>
  Public ReadOnly Property UserInput() As IEnumerable(Of IEntry) Implements IUserInput.UserInput
    Get
      Return {StandardUI, HelpRiskUI, AcceptRisk, StressUI, WindUI, VortexUI, FatigueUI, SeismicUI}
    End Get
  End Property

  ''' <summary>
  ''' Validates only the selected object in each category, skipping any that is Nothing. It then
  ''' raises property-changed notifications so bindings re-read values and re-evaluate visibility
  ''' and enable rules, and raises ValidateChanged last. The category setters call this method, so a
  ''' single Standard change can run it several times.
  ''' </summary>
  Public Overrides Sub Validate()
    'Note that validation already covers standard and accept risk because they are parents to the others
    CurrentStress?.Validate()
    CurrentWind?.Validate()
    CurrentVortex?.Validate()
    CurrentSeismic?.Validate()
    CurrentFatigue?.Validate()
    'Dont need to do Shape factor because it is validated as a shape factor
    Deflection?.Validate()
    LiveLoad?.Validate()
    RaisePropertyChanged("Code_Standard")
    RaisePropertyChanged("Standard")
    ' AcceptRisk raises its own notification; the UI wrappers are refreshed by name on this
    ' instance.
    AcceptRisk.RaisePropertyChanged()
    RaisePropertyChanged("HelpRiskUI")
    RaisePropertyChanged("Stress")
    RaisePropertyChanged("StressUI")
    RaisePropertyChanged("Wind")
    RaisePropertyChanged("WindUI")
    RaisePropertyChanged("Vortex")
    RaisePropertyChanged("VortexUI")
    RaisePropertyChanged("Fatigue")
    RaisePropertyChanged("FatigueUI")
    RaisePropertyChanged("Seismic")
    RaisePropertyChanged("SeismicUI")

    ' Raised after all notifications, so handlers see the refreshed state.
    RaiseEvent ValidateChanged(Me, New EventArgs)
  End Sub
  Public Event ValidateChanged As EventHandler

  ''' <summary>
  ''' The tooltip texts here are passed to the dropdowns and reused as section text in Help.
  ''' </summary>
  Private ReadOnly Property TTComprehensive As String
    Get
      Return "A comprehensive code is one in which covers most or all aspects of the stack design.  Typically it will provide guidance on along wind loading, across wind loading (Vortex shedding), stress analysis and fatigue analysis.  In the cases where all of these are not specified, Valretro has inserted the standard which we felt was most closely aligned with the comprehensive standard.  Since some comprehensive standards do not specify the seismic loading, that selection is independently selected by the designer.  When a comprehensive standard is selected, all remaining standards are selected automatically (except Seismic)."
    End Get
  End Property
  Private ReadOnly Property TTStress As String
    Get
      Return "The stress code is the standard that is to be followed in determining if the stresses on the stack are at an acceptable level."
    End Get
  End Property
  Private ReadOnly Property TTwind As String
    Get
      Return "Wind loading is often the controlling loading for a stack.  The standard selected provides the basis for which the along wind loading is calculated and applied to the stack."
    End Get
  End Property
  Private ReadOnly Property TTvortex As String
    Get
      Return "Stacks have a certain wind speed or wind speeds at which the they can experience wind induced vibration through the phenomena known as Vortex Shedding.  The standard selected will provide the method by which the stack will be analyzed to determine if Vortex Shedding is a concern.  The most common cause of failure for a stack is vortex shedding, and so it is important to select a good standard for vortex shedding and then verify that the damping is conservatively estimated."
    End Get
  End Property
  Private ReadOnly Property TTseismic As String
    Get
      Return "The seismic code selected is used to calculate seismic loads on the stack based upon the parameters entered by the designer.  Seismic doesn't usually control the design of a stack, unless it is very heavy, but should still be calculated in order to verify that it is not controlling any aspect of the design.  Not all comprehensive codes dictate the specific seismic code to be utilized, and so the seismic selection has been made to be independent from the comprehensive code selection."
    End Get
  End Property
  Private ReadOnly Property TTfatigue As String
    Get
      Return "The fatigue code selected is used to calculate the fatigue stresses on the stack.  Generally the cyclical loading is due to vortex shedding, and this fatigue criteria is how the cyclical stresses are determined to be either acceptable or unacceptable.  Please note that not all vortex shedding criteria calculates fatigue stresses, and so it depends upon the specific selection of codes as to whether the fatigue code is utilized."
    End Get
  End Property

  ''' <summary>
  ''' By the time this body runs, the field initialisers have already built the dictionaries and UI
  ''' entries, and the shared constructor has loaded the tables. LiveLoad and Deflection are created
  ''' before the code selection because the setters it triggers call Validate, which validates both.
  ''' </summary>
  Public Sub New()
    SeismicDescriptions = New Descriptions

    LiveLoad = New ClsLiveLoad
    Deflection = New ClsDefl_Criteria()
    IsGuyed = False
    ' Setting the key routes through Standard, which copies that standard's wind, stress, vortex
    ' and fatigue keys into the categories. Seismic stays at its "NONE" default.
    Code_Standard = "Code_Std_STS21"
    UpdateGlobalValidation()
  End Sub
  ''' <summary>
  ''' Builds the help document. It contains general guidance and the tooltip texts, followed by one
  ''' section for each supported code. Each section is rendered from a freshly constructed
  ''' calculation object, or from that object's own Help, never from this instance's dictionaries.
  ''' The help therefore shows the required inputs, not the values currently entered.
  ''' </summary>
  Public ReadOnly Property Help(Optional TOCLevel As Integer = 0, Optional HeaderTextHorizontalAlignment As Windows.HorizontalAlignment = HorizontalAlignment.Center) As ClsOutput_Collection Implements IUserInput.Help
    Get
      Dim Out As New ClsOutput_Collection
      Out.AddHdr(TOCLevel, "Design Standards", "Design Standards", , , HeaderTextHorizontalAlignment)
      Out.AddBlank()
      Out.AddLineMulti("This window is used to select the design standards to be used for the analysis, as well as enter all of the necessary design parameters.  " &
                      "The best course of action is to select a Comprehensive Standard, which will automatically determine the Stress, Wind, Vortex Shedding and Fatigue.  " &
                      "When you select the comprehensive standard, the individual codes (Stress, Wind, Vortex Shedding and Fatigue) are automatically selected.  Then " &
                       "there is a tab for each of these codes across the top of the screen, click those tabs to enter the parameters needed for each code.  " &
                       "For example, the design wind speed and any other necessary parameters can be entered by clicking the 'Wind' tab at the top." &
                       "  If there are no parameters included on the tab, then there is no additional  information needed.")
      Out.AddBlank()

      ' Level one below the caller's level, always left-aligned, whatever alignment the caller
      ' asked for.
      Out.AddHdr(TOCLevel + 1, "Customized Codes", "Customized Codes", , , HorizontalAlignment.Left) 'Can be hidden to simplify design
      Out.AddLineMulti("There are some special instances where a designer needs to deviate from these comprehensive standards; however, doing so does present some risk and technical challenges.  " &
                        "There are many things that must be when combining multiple codes, and it is a mistake to assume that the developers of this software have considered " &
                        "every possible scenario that a designer may enter.  There is a hidden 'customized' option that allows the designer to make a custom selection of each " &
                        "code for Stress, Wind, Vortex Shedding and Fatigue; however, using this option is not recommended because it requires an expert user that fully understands " &
                        "the technical challenges and risks.  This is why it is a hidden option, it is too tempting for every user to click it, and most users don't understand the risk.")
      Out.AddBlank()
      Out.AddLineMulti("Customized codes are activated by clicking:  Alt+C  {Press Alt key and C at the same time}.")
      Out.AddBlank()
      Out.AddLine("As a minimum we offer the following things that should be considered:")
      Out.AddBlank()
      Out.AddLineMulti("* Some codes are based upon Allowable Stress Design (ASD) and others on Strength Design (LRFD, Ultimate, etc..")
      Out.AddLineMulti("* Load combination factors must take into account ASD vs Strength design for selection of Wind, Seismic and Stress codes. If they are all not " &
                       "the same basis, it can become quite complicated.")
      Out.AddLineMulti("• Wind basis can be completely different, And so this can lead to great confusion.  Here are some examples:")
      Out.AddLineMulti("  - ASCE 7-05 – 3 second Gust, 50 year return period. ")
      Out.AddLineMulti("  - ASCE 7-10/16 – 3 Second gust period")
      Out.AddLineMulti("      Return of 300 yrs (Cat I), 700 Yrs (Cat II) And 1,700 year (Cat III And IV) ")
      Out.AddLineMulti("  - CICIND – 10 minute average, 50 year return ")
      Out.AddLineMulti("  - BS CP 3 Ch 5 – 3 sec gust, 50 year return ")
      Out.AddLineMulti("  - BS 6399 – 1 hr mean, 50 year return ")
      Out.AddLineMulti("  - NBCC 2010 – 1 hr mean, 50 year return ")
      Out.AddBlank()

      Out.AddLineMulti("• Vortex shedding analysis Is based upon parameters from the wind analysis.  If the wind And vortex are Not consistent, then you can see above that the " &
                     "wind speed alone Is also Not compatible, Not to mention all of the other parameters that are specific to that code (Exposure, terrain, etc..)  ")
      Out.AddBlank()
      Out.AddLineMulti("Most designers assumed the software was taking all Of this into consideration, And that Is a mistake.  Although we do try to get them on " &
                       "a comparable basis As much As we could, you can see based upon the list above that it's not realistic to think we thought through every possible scenario." &
                       "In addition, because we have Not tested every possible combination Of codes that can be selected, the number of bugs And errors that could " &
                       "be found are increased exponentially. ")
      Out.AddLineMulti("The safest design would be To use the standard codes which are included In the software, And have been most thoroughly tested.  " &
                       "If you need to check two codes that are Not compatible, then we recommend you make two separate analysis, And then select each " &
                       "respective code.  This ensures that you As the designer have decided what 'Equivalent' code parameters " &
                       "should be used, rather than letting the software.")
      Out.AddBlank()
      Out.AddHdr(TOCLevel + 1, "Stress", "Stress", , , HorizontalAlignment.Left)
      Out.AddLineMulti(TTStress)
      Out.AddBlank()
      Out.AddHdr(TOCLevel + 1, "Wind", "Wind", , , HorizontalAlignment.Left)
      Out.AddLineMulti(TTwind)
      Out.AddBlank()
      Out.AddHdr(TOCLevel + 1, "Vortex Shedding", "Vortex Shedding", , , HorizontalAlignment.Left)
      Out.AddLineMulti(TTvortex)
      Out.AddBlank()
      Out.AddHdr(TOCLevel + 1, "Fatigue", "Fatigue", , , HorizontalAlignment.Left)
      Out.AddLineMulti(TTfatigue)
      Out.AddBlank()
      Out.AddHdr(TOCLevel + 1, "Seismic", "Seismic", , , HorizontalAlignment.Left)
      Out.AddLineMulti(TTseismic)
      Out.AddBlank()

      'Stress 
      Out.AddHdr(TOCLevel, "Stress Codes", "Stress Codes")
      Out.AddLine("The following stress codes are included in the software.", Nothing, HorizontalAlignment.Center)
      Out.AddBlank()
      ' Each stress section is built from a new object of the listed class with the title and
      ' intro line shown. Its header sits one level below the Stress Codes header.
      Out.Add(HelpBuilders.HelpBuilder.Standard(New ClsStress_AISC360_16, "Stress Code: American AISC 360-16", , , "The following are the inputs required for this code:", TOCLevel:=TOCLevel + 1, HeaderTextHorizontalAlignment:=HeaderTextHorizontalAlignment))
      Out.AddBlank()

      Out.Add(HelpBuilders.HelpBuilder.Standard(New ClsStress_BS4076, "Stress Code: British BS 4076", , , "The following are the inputs required for this code:", TOCLevel:=TOCLevel + 1, HeaderTextHorizontalAlignment:=HeaderTextHorizontalAlignment))
      Out.AddBlank()

      Out.Add(HelpBuilders.HelpBuilder.Standard(New ClsStress_CICIND10, "Stress Code: CICIND 2010", , , "The following are the inputs required for this code:", TOCLevel:=TOCLevel + 1, HeaderTextHorizontalAlignment:=HeaderTextHorizontalAlignment))
      Out.AddBlank()

      Out.Add(HelpBuilders.HelpBuilder.Standard(New ClsStress_Indian, "Stress Code: Indian IS 6533", , , "The following are the inputs required for this code:", TOCLevel:=TOCLevel + 1, HeaderTextHorizontalAlignment:=HeaderTextHorizontalAlignment))
      Out.AddBlank()

      Out.Add(HelpBuilders.HelpBuilder.Standard(New ClsStress_ISO13705, "Stress Code: ISO 13705", , "(Replaces API 560)", "The following are the inputs required for this code:", TOCLevel:=TOCLevel + 1, HeaderTextHorizontalAlignment:=HeaderTextHorizontalAlignment))
      Out.AddBlank()

      ' Both the NBCC 2010 and NBCC 2015 stress sections are rendered from ClsStress_STS16
      ' objects, as the intro text states.
      Out.Add(HelpBuilders.HelpBuilder.Standard(New ClsStress_STS16, "Stress Code: Canadian NBCC 2010", , , "The following are the inputs required for this code (ASME STS-1 is used for NBCC 2010):", TOCLevel:=TOCLevel + 1, HeaderTextHorizontalAlignment:=HeaderTextHorizontalAlignment))
      Out.AddBlank()
      Out.Add(HelpBuilders.HelpBuilder.Standard(New ClsStress_STS16, "Stress Code: Canadian NBCC 2015", , , "The following are the inputs required for this code (ASME STS-1 is used for NBCC 2010):", TOCLevel:=TOCLevel + 1, HeaderTextHorizontalAlignment:=HeaderTextHorizontalAlignment))
      Out.AddBlank()

      Out.Add(HelpBuilders.HelpBuilder.Standard(New ClsStress_STS16, "Stress Code: American ASME STS-1-2016", , , "The following are the inputs required for this code:", TOCLevel:=TOCLevel + 1, HeaderTextHorizontalAlignment:=HeaderTextHorizontalAlignment))
      Out.AddBlank()
      Out.AddURL("Knowledge Base Article: ", "https://support.example/a/solutions/articles/43000535842", "Why does ASME STS-1-2016 Still Use ASCE 7-05")
      Out.AddURL("Knowledge Base Article: ", "https://support.example/a/solutions/articles/43000212714", "How to I hide STS Table 4.4.7-1")
      Out.AddBlank()

      Out.Add(HelpBuilders.HelpBuilder.Standard(New ClsStress_STS21, "Stress Code: American ASME STS-1-2021", , , "The following are the inputs required for this code:", TOCLevel:=TOCLevel + 1, HeaderTextHorizontalAlignment:=HeaderTextHorizontalAlignment))
      Out.AddBlank()

      'Wind loads
      Out.AddHdr(TOCLevel, "Wind Codes", "Wind Codes", , , HorizontalAlignment.Center, Colors.Red, 16, General.HTMLFontStyle.Bold)
      Out.AddLine("The following wind codes are included in the software.", Nothing, HorizontalAlignment.Center)
      Out.AddBlank()

      Out.Add(HelpBuilders.HelpBuilder.Standard(New ClsWind_ASCE705, "Wind Code: American ASCE 7-05", , , "The following are the inputs required for this code:", TOCLevel:=TOCLevel + 1, HeaderTextHorizontalAlignment:=HeaderTextHorizontalAlignment))
      Out.AddBlank()

      Out.Add(HelpBuilders.HelpBuilder.Standard(New ClsWind_ASCE710, "Wind Code: American ASCE 7-10", , , "The following are the inputs required for this code:", TOCLevel:=TOCLevel + 1, HeaderTextHorizontalAlignment:=HeaderTextHorizontalAlignment))
      Out.AddBlank()

      Out.Add(HelpBuilders.HelpBuilder.Standard(New ClsWind_ASCE716, "Wind Code: American ASCE 7-16", , , "The following are the inputs required for this code:", TOCLevel:=TOCLevel + 1, HeaderTextHorizontalAlignment:=HeaderTextHorizontalAlignment))
      Out.AddBlank()

      Out.Add(HelpBuilders.HelpBuilder.Standard(New ClsWind_ASCE722, "Wind Code: American ASCE 7-22", , , "The following are the inputs required for this code:", TOCLevel:=TOCLevel + 1, HeaderTextHorizontalAlignment:=HeaderTextHorizontalAlignment))
      Out.AddBlank()

      Out.Add(HelpBuilders.HelpBuilder.Standard(New Wind_NBR6123, "Wind Code: Brazilian NBR 6123", , , "The following are the inputs required for this code:", TOCLevel:=TOCLevel + 1, HeaderTextHorizontalAlignment:=HeaderTextHorizontalAlignment))
      Out.AddBlank()

      Out.Add(HelpBuilders.HelpBuilder.Standard(New ClsWind_BS6399, "Wind Code: British BS6399", , , "The following are the inputs required for this code:", TOCLevel:=TOCLevel + 1, HeaderTextHorizontalAlignment:=HeaderTextHorizontalAlignment))
      Out.AddBlank()

      Out.Add(HelpBuilders.HelpBuilder.Standard(New ClsWind_BSCP3, "Wind Code: British CP3", , , "The following are the inputs required for this code:", TOCLevel:=TOCLevel + 1, HeaderTextHorizontalAlignment:=HeaderTextHorizontalAlignment))
      Out.AddBlank()

      Out.Add(HelpBuilders.HelpBuilder.Standard(New ClsWind_NBCC10, "Wind Code: Canadian NBCC 2010", , , "The following are the inputs required for this code:", TOCLevel:=TOCLevel + 1, HeaderTextHorizontalAlignment:=HeaderTextHorizontalAlignment))
      Out.AddBlank()

      Out.Add(HelpBuilders.HelpBuilder.Standard(New ClsWind_NBCC15, "Wind Code: Canadian NBCC 2015", , , "The following are the inputs required for this code:", TOCLevel:=TOCLevel + 1, HeaderTextHorizontalAlignment:=HeaderTextHorizontalAlignment))
      Out.AddBlank()

      Out.Add(HelpBuilders.HelpBuilder.Standard(New ClsWind_CICIND10, "Wind Code: CICIND 2010", , , "The following are the inputs required for this code:", TOCLevel:=TOCLevel + 1, HeaderTextHorizontalAlignment:=HeaderTextHorizontalAlignment))
      Out.AddBlank()

      Out.Add(HelpBuilders.HelpBuilder.Standard(New Wind_Euro, "Wind Code: European EN 1991-1-4", , , "The following are the inputs required for this code:", TOCLevel:=TOCLevel + 1, HeaderTextHorizontalAlignment:=HeaderTextHorizontalAlignment))
      Out.AddBlank()

      Out.Add(HelpBuilders.HelpBuilder.Standard(New ClsWind_Indian, "Wind Code: Indian IS 875 1975", , , "The following are the inputs required for this code:", TOCLevel:=TOCLevel + 1, HeaderTextHorizontalAlignment:=HeaderTextHorizontalAlignment))
      Out.AddBlank()

      Out.Add(HelpBuilders.HelpBuilder.Standard(New ClsWind_Indian16, "Wind Code: Indian IS 875 Part 3 2016", , , "The following are the inputs required for this code:", TOCLevel:=TOCLevel + 1, HeaderTextHorizontalAlignment:=HeaderTextHorizontalAlignment))
      Out.AddBlank()

      ' The manual wind section is produced by ClsWind_Manual's own Help, not by
      ' ClsWind_ManualNew, the class stored in DictionaryWind.
      Dim ClsManual As New ClsWind_Manual
      Out.Add(ClsManual.Help(TOCLevel + 1, HorizontalAlignment.Left))
      Out.AddBlank()

      Out.Add(HelpBuilders.HelpBuilder.Standard(New ClsWind_CFE2008, "Wind Code: Mexican CFE 2008", , , "The following are the inputs required for this code:", TOCLevel:=TOCLevel + 1, HeaderTextHorizontalAlignment:=HeaderTextHorizontalAlignment))
      Out.AddBlank()

      'Vortex Shedding
      Out.AddHdr(TOCLevel, "Vortex Shedding Codes", "Vortex Shedding Codes", , , HorizontalAlignment.Center, Colors.Red, 16, General.HTMLFontStyle.Bold)
      Out.AddLine("The following vortex shedding codes are included in the software.", Nothing, HorizontalAlignment.Center)
      Out.AddBlank()

      Out.AddURL("Knowledge Base Article: ", "https://support.example/a/solutions/articles/43000527743", "Two (2) or More closely spaced stacks in a Group")
      Out.AddURL("Knowledge Base Article: ", "https://support.example/a/solutions/articles/43000117562", "My stack is failing due to vortex shedding, what should I do?")
      Out.AddBlank()
      Out.Add(HelpBuilders.HelpBuilder.Standard(New ClsVortex_STS16, "Vortex Shedding: American ASME STS-1-2016", , , "The following are the inputs required for this code:", TOCLevel:=TOCLevel + 1, HeaderTextHorizontalAlignment:=HeaderTextHorizontalAlignment))
      Out.AddBlank()

      Out.Add(HelpBuilders.HelpBuilder.Standard(New ClsVortex_STS21, "Vortex Shedding: American ASME STS-1-2021", , , "The following are the inputs required for this code:", TOCLevel:=TOCLevel + 1, HeaderTextHorizontalAlignment:=HeaderTextHorizontalAlignment))
      Out.AddBlank()

      Out.Add(HelpBuilders.HelpBuilder.Standard(New ClsVortex_Euro, "Vortex Shedding: European EN 1991-1-4", , , "The following are the inputs required for this code:", TOCLevel:=TOCLevel + 1, HeaderTextHorizontalAlignment:=HeaderTextHorizontalAlignment))
      Out.AddBlank()

      Out.Add(HelpBuilders.HelpBuilder.Standard(New Vortex_BS4076, "Vortex Shedding: British BS 4076", , , "The following are the inputs required for this code:", TOCLevel:=TOCLevel + 1, HeaderTextHorizontalAlignment:=HeaderTextHorizontalAlignment))
      Out.AddBlank()

      Out.Add(HelpBuilders.HelpBuilder.Standard(New Vortex_CICIND10, "  Vortex Shedding: CICIND 2010", , , "The following are the inputs required for this code:", TOCLevel:=TOCLevel, HeaderTextHorizontalAlignment:=HeaderTextHorizontalAlignment))
      Out.AddBlank()

      Out.Add(HelpBuilders.HelpBuilder.Standard(New ClsVortex_Indian, "Vortex Shedding: Indian 6533 (Part 1)", , , "The following are the inputs required for this code:", TOCLevel:=TOCLevel + 1, HeaderTextHorizontalAlignment:=HeaderTextHorizontalAlignment))
      Out.AddBlank()

      Out.Add(HelpBuilders.HelpBuilder.Standard(New ClsVortex_ISO13705, "Vortex Shedding: ISO 13705", , "(Replaces the old API 560)", "The following are the inputs required for this code:", TOCLevel:=TOCLevel + 1, HeaderTextHorizontalAlignment:=HeaderTextHorizontalAlignment))
      Out.AddBlank()

      Out.Add(HelpBuilders.HelpBuilder.Standard(New ClsVortex_CFE2008, "Vortex Shedding: Mexican CFE 2008", , , "The following are the inputs required for this code:", TOCLevel:=TOCLevel + 1, HeaderTextHorizontalAlignment:=HeaderTextHorizontalAlignment))
      Out.AddBlank()

      'Fatigue
      Out.AddHdr(TOCLevel, "Fatigue Codes", "Fatigue Codes", , , HorizontalAlignment.Center, Colors.Red, 16, General.HTMLFontStyle.Bold)
      Out.AddLine("The following fatigue codes are included in the software.", Nothing, HorizontalAlignment.Center)
      Out.AddBlank()



      ' Fatigue sections come from each class's own Help method rather than the shared help
      ' builder.
      Dim ClsA As New ClsFatigue_AISC36010
      Out.Add(ClsA.Help(TOCLevel + 1, HorizontalAlignment.Left))
      Out.AddBlank()

      Dim ClsC As New ClsFatigue_CICIND10
      Out.Add(ClsC.Help(TOCLevel + 1, HorizontalAlignment.Center))
      Out.AddBlank()

      Dim ClsE As New ClsFatigue_Euro
      Out.Add(ClsE.Help(TOCLevel + 1, HorizontalAlignment.Center))
      Out.AddBlank()


      'Seismic
      Out.AddHdr(TOCLevel, "Seismic Codes", "Seismic Codes", , , HorizontalAlignment.Center, Colors.Red, 16, General.HTMLFontStyle.Bold)
      Out.AddLine("The following Seismic codes are included in the software.", Nothing, HorizontalAlignment.Center)
      Out.AddBlank()

      Out.Add(HelpBuilders.HelpBuilder.Standard(New ClsEQ_IBC12, "Seismic Code: American IBC 12/ASCE7-10", , , "The following are the inputs required for this code:", TOCLevel:=TOCLevel + 1, HeaderTextHorizontalAlignment:=HeaderTextHorizontalAlignment))
      Out.AddBlank()

      Out.Add(HelpBuilders.HelpBuilder.Standard(New ClsEQ_IBC15, "Seismic Code: American IBC 15/ASCE7-10", , , "The following are the inputs required for this code:", TOCLevel:=TOCLevel + 1, HeaderTextHorizontalAlignment:=HeaderTextHorizontalAlignment))
      Out.AddBlank()

      Out.Add(HelpBuilders.HelpBuilder.Standard(New ClsEQ_IBC21, "Seismic Code: American IBC 18 & 21/ASCE7-16", , , "The following are the inputs required for this code:", TOCLevel:=TOCLevel + 1, HeaderTextHorizontalAlignment:=HeaderTextHorizontalAlignment))
      Out.AddBlank()

      Out.Add(HelpBuilders.HelpBuilder.Standard(New ClsEQ_IBC24, "Seismic Code: American IBC 24/ASCE7-22", , , "The following are the inputs required for this code:", TOCLevel:=TOCLevel + 1, HeaderTextHorizontalAlignment:=HeaderTextHorizontalAlignment))

      Out.Add(HelpBuilders.HelpBuilder.Standard(New ClsEQ_UBC97, "Seismic Code: American UBC-97", , "This is an obsolete code that is popular due to it's simplicity in using zones for the design.",
                                                "The following are the inputs required for this code:", TOCLevel:=TOCLevel + 1, HeaderTextHorizontalAlignment:=HeaderTextHorizontalAlignment))
      Out.AddBlank()

      Out.Add(HelpBuilders.HelpBuilder.Standard(New EQ_NBCC10, "Seismic Code: Canadian NBCC 2010", , , "The following are the inputs required for this code:", TOCLevel:=TOCLevel + 1, HeaderTextHorizontalAlignment:=HeaderTextHorizontalAlignment))
      Out.AddBlank()

      Out.Add(HelpBuilders.HelpBuilder.Standard(New EQ_NBCC15, "  Seismic Code: Canadian NBCC 2015", , , "The following are the inputs required for this code:", TOCLevel:=TOCLevel + 1, HeaderTextHorizontalAlignment:=HeaderTextHorizontalAlignment))
      Out.AddBlank()

      Out.Add(HelpBuilders.HelpBuilder.Standard(New EQ_NBCC20, "Seismic Code: Canadian NBCC 2020", , , "The following are the inputs required for this code:", TOCLevel:=TOCLevel + 1, HeaderTextHorizontalAlignment:=HeaderTextHorizontalAlignment))
      Out.AddBlank()

      Out.Add(HelpBuilders.HelpBuilder.Standard(New EQ_Euro, "Seismic Code: Euro EN 1998-1 and 1998-6", , , "The following are the inputs for this code:", TOCLevel:=TOCLevel + 1, HeaderTextHorizontalAlignment:=HeaderTextHorizontalAlignment))
      Out.AddBlank()

      Out.Add(HelpBuilders.HelpBuilder.Standard(New EQ_Indian2015, "Seismic Code: Indian IS 1893 2015", , , "The following are the inputs required for this code:", TOCLevel:=TOCLevel + 1, HeaderTextHorizontalAlignment:=HeaderTextHorizontalAlignment))
      Out.AddBlank()

      Out.Add(HelpBuilders.HelpBuilder.Standard(New ClsEQ_Manual, "Seismic Code: Manual", , "Use this option when the desired code is not contained in the software.", "The following are the inputs required for this code:", TOCLevel:=TOCLevel + 1, HeaderTextHorizontalAlignment:=HeaderTextHorizontalAlignment))
      Out.AddBlank()

      Out.AddBlank()

      ' The response-spectrum seismic section is produced by its class's own Help method.
      Dim ClsResp As New ClsEQ_ResponseNew
      Out.Add(ClsResp.Help(TOCLevel + 1, HorizontalAlignment.Center))
      Out.AddBlank()

      ' The collection passes through With() before it is returned.
      Return Out.With()

    End Get
  End Property

#Region "WIND LOADS"
#End Region
#Region "FATIGUE LOADS"
#End Region
#Region "VORTEX SHEDDING"
#End Region
#Region "SEISMIC"

  ''' <summary>
  ''' Returns the wind shape factor for a riser segment whose top is at ElevTop. A user override
  ''' wins outright. Otherwise the current wind code's cylinder factor can be raised by strakes or
  ''' vertical stiffeners, and it is finally forced to zero inside an enclosure.
  ''' </summary>
  Public Function Shape_Fac_Riser(ElevTop As Double,
                                  ElevBot As Double,
                                  ByVal OD_ft As Double,
                                  ByVal OverallHt_ft As Double,
                                  ByVal RisElems As ClsRisElem_Collection,
                                  ByVal RiserType As String,
                                  ByVal Vertical_Stiffs As ClsStiffVer_Collection) As Parameter
    ' With the override flag set, the factor is looked up at ElevTop from the user table, and none
    ' of the adjustments below apply.
    If Shape_Factors.Override_Riser Then
      Return New Parameter(Subscript("C", "f"), "User Specified Shape Factor on Cylinder", Shape_Factors.Find_Riser_Shape_Fac(ElevTop), PublicUnits.Unit.None.Places3, "ENGLISH")
    End If

    ' The riser elements are handed to the current wind object before it is asked for the cylinder
    ' factor.
    CurrentWind.RisElems = RisElems
    Dim Sh_fac = CurrentWind.ShapeFactorCylinder(OD_ft, OverallHt_ft, ElevTop)

    ' Strakes and stiffeners only count for riser types exactly equal to "Stack " or "Liner ",
    ' including the trailing space.
    Dim condition1 = RiserType.In("Stack ", "Liner ")

    Dim IsStraked = Riser?.Strakes.IsStraked(ElevTop, ElevBot)
    Dim condition2 = If(condition1, IsStraked, False)

    ' Strakes count only when the damping criteria name "Helical Strakes" as the vortex device;
    ' any other device clears this condition.
    condition2 = If(GlobalValretroStack.StackSys.DampCriteria.Vortex_Device = "Helical Strakes", condition2, False)

    ' The strake factor replaces the computed one only if it is larger. For example, a computed
    ' 0.7 and a strake factor of 1.2 give 1.2.
    If condition2 AndAlso Riser.Strakes(0).Shape.Places3 > Sh_fac.Value Then
      Sh_fac.Value = Riser.Strakes(0).Shape.Places3
      Sh_fac.Description = "Shape Factor on Cylinder with Helical Strakes"
    End If

    If condition1 And Vertical_Stiffs IsNot Nothing Then
      ' Takes the first stiffener in collection order whose band holds ElevTop (above ElevBot, at
      ' or below TopElev). It must have a type other than "None", a positive quantity and a larger
      ' factor than the current value. For example, at ElevTop 50, a stiffener spanning 40 to 60
      ' with factor 1.0 replaces 0.8. Later stiffeners are not checked, even if larger.
      For Each V In (From x In Vertical_Stiffs Where x.StiffType.NotIn("None") AndAlso x.Qty > 0 AndAlso ElevTop <= x.TopElev AndAlso ElevTop > x.ElevBot AndAlso x.Shape_Fac > Sh_fac.Value)
        Sh_fac.Value = V.Shape_Fac
        Sh_fac.Description = "Shape Factor on Cylinder with Vertical Cylinder"
        Exit For
      Next
    End If

    ' Runs last, so it cancels every increase above. A segment top at or below the enclosure
    ' elevation gets zero; with Encl_Elev 20, an ElevTop of 15 gives 0. A liner gets zero at or
    ' below the global stack height.
    If ValretroFunctions.ElevLessOrMatch(ElevTop, GlobalVars.RefElevs.Encl_Elev) OrElse (RiserType.In("Liner ") AndAlso ElevTop <= ElevationHelper.StackHtGlobal) Then
      Sh_fac.Value = 0
      Sh_fac.Description = "No Wind on Stack within Enclosed Building"
    End If

    Return Sh_fac

  End Function
  ''' <summary>
  ''' Returns zero at or below the enclosure elevation; above it, returns the single LandP value
  ''' from Shape_Factors.
  ''' </summary>
  Public Function Shape_Fac_LandP(ByVal Elev As Double) As Double
    If ValretroFunctions.ElevLessOrMatch(Elev, GlobalVars.RefElevs.Encl_Elev) Then Return 0
    Return Shape_Factors.LandP
  End Function


#End Region

  ''' <summary>
  ''' Writes the design-code echo. A lift analysis gets the stress echo plus lifting criteria and
  ''' returns early, leaving out wind, vortex, fatigue and seismic. Lift is dereferenced whenever
  ''' LiftAnal is True, so it must then be supplied.
  ''' </summary>
  Public Function InputEcho(TOCLevel As Integer, LiftAnal As Boolean, Optional Lift As ClsLift = Nothing) As ClsOutput_Collection


    Dim Out As New ClsOutput_Collection
    Out.AddHdr(TOCLevel, "Design Codes", "Design Codes")
    Out.AddBlank()
    ' The custom-standard warning and the standard description are both suppressed for lift
    ' analyses.
    If Code_Standard = "Code_Std_Custom" Then
      If LiftAnal = False Then
        Out.AddLine("Customized Codes Selected", PublicConst.ColorHdr, HorizontalAlignment.Center)
        Out.AddLine("Designer responsible for verifying compatibility of Codes Selected", PublicConst.ColorHdr, HorizontalAlignment.Center)
      End If
    Else
      If LiftAnal = False Then
        'Note does not include a sensitivity to the stress code
        Out.AddLine($"Comprehensive Design Standard: {StandardCodeLongDesc}", PublicConst.ColorHdr)
      End If
    End If
    Out.AddBlank()
    Out.Add(CurrentStress.InputEcho, Blank)
    If LiftAnal Then
      Out.AddLine("Lifting Criteria:", PublicConst.ColorHdr)
      Out.AddBlank()
      Out.Add("Impact", "Impact Factor", Lift.ImpactFac, "ENGLISH", PublicUnits.Unit.None.Places2)
      Out.Add("Lift_El", "Elevation of Lifting Point", Lift.LiftUpr, "ENGLISH", PublicUnits.Unit.Elevation.Places3)
      Out.Add("UprOff", "Longitudinal Offset for Lifting Lug point from Lift Elev to Lift Eye", Lift.UprLongOffset, "ENGLISH", PublicUnits.Unit.Length.Ft_m_3places)
      Out.Add("Tail_El", "Elevation of Tailing Point", Lift.LiftLwr, "ENGLISH", PublicUnits.Unit.Elevation.Places3)
      Out.Add("LwrOff", "Radial Offset for Tailing Lug point from Ctr Line to Tail Pt", Lift.LwrRadOffset, "ENGLISH", PublicUnits.Unit.Length.Ft_m_3places)

      Out.Add("SF", "Stress Factor of Safety", Lift.StressFac, "ENGLISH", PublicUnits.Unit.None.Places3)
      Out.Add("Defl_Beam", "Deflection Limit between Lifting Points:  L / ", Lift.DeflBeam, "ENGLISH", PublicUnits.Unit.None.Places1)
      Out.Add("Defl_Cant", "Deflection Limit for Cantilevers:         L / ", Lift.DeflCant, "ENGLISH", PublicUnits.Unit.None.Places1)

      Out.Add(Lift.UseImpact)

      ' Values 1 to 4 each add one line describing the lift angles checked; any other value adds
      ' nothing.
      Select Case Lift.LiftAngles
        Case 1 : Out.AddLine("Check stack for horizontal lift position only")
        Case 2 : Out.AddLine("Check Stack for 0, 45 and 90 degrees")
        Case 3 : Out.AddLine("Check Stack for 0 to 90 Deg in 10 Deg increments")
        Case 4 : Out.AddLine("Check Stack for 0 to 90 Deg in 5 Deg Increments")
      End Select

      Out.AddBlank()
      Return Out.With()
    End If

    ' These four sections appear only for non-lift echoes, after the stress section written above.
    Out.Add(CurrentWind.InputEcho, Blank)
    Out.Add(CurrentVortex.InputEcho, Blank)
    Out.Add(CurrentFatigue.InputEcho, Blank)
    Out.Add(CurrentSeismic.InputEcho, Blank)

    Return Out.With()

  End Function

  ''' <summary>
  ''' Builds load combinations. The stress code adds its own combinations first. A dead, operating
  ''' and pressure combination is added if needed, then vortex combinations chosen by the vortex
  ''' code and its basis. The IsGuyed parameter, not the property, is passed to every combination.
  ''' </summary>
  Public Function StdLoadCombinations(ByVal IsGuyed As Boolean,
                               ByVal IsHot As Boolean,
                               ByVal IsPressure As Boolean,
                               ByVal PrimaryLoads As ClsLoadPrimary_Collection) As ClsLoadCombo_Collection

    Dim ComboLoads As New ClsLoadCombo_Collection

    ' The header lines name the stress, wind and seismic objects with their basis; vortex and
    ' fatigue are not listed.
    With ComboLoads.Description
      .Add($"Stress Criteria:  {CurrentStress.DescriptionShort} ({CurrentStress.DescriptionBasis})")
      .Add($"Wind Criteria:    {CurrentWind.DescriptionShort} ({CurrentWind.DescriptionBasis})")
      .Add($"Seismic Criteria: {CurrentSeismic.DescriptionShort} ({CurrentSeismic.DescriptionBasis})")
      .Add("")
    End With

    Dim Damp = GlobalValretroStack.StackSys.DampCriteria

    CurrentStress.StdLoadCombinations(ComboLoads, IsGuyed, IsHot)
    'Pressure loads
    Dim OperLoad = PrimaryLoads.Find_LoadType("Operating") IsNot Nothing
    ' Added when the system is pressurised or any primary load is of type "Operating", with every
    ' factor 1.0.
    If IsPressure Or OperLoad Then
      Dim LoadsC As New ClsLoadFac_Collection
      LoadsC.AddDead(1.0)
      LoadsC.AddOper(1.0)
      LoadsC.Add("Pressure", 1.0)
      ComboLoads.AddGuyorSelf("D+O+P", True, False, 1.0, LoadsC, IsGuyed)
    End If

    'Vortex Loads
    If Damp.Vortex_Device = "0" Then Damp.Vortex_Device = "None" 'This is a temporary fix for a problem with older files

    ' With helical strakes, no vortex combinations are added at all.
    Select Case Damp.Vortex_Device
      Case "Helical Strakes"
      Case Else
        Select Case Code_Vortex
          Case ""
          Case "Code_Vortex_STS21", "Code_Vortex_STS16"
            ' For the two STS vortex codes, an "ASD" basis gives the factor 1.5, which the
            ' description line calls the stress factor. Any other basis gives 1.0. Both branches
            ' add D+V and D+L+V with load factors of 1.
            Select Case CurrentVortex.DescriptionBasis
              Case "ASD"
                ComboLoads.Description.Add(" Since Vortex Loads are based upon ASD we use load factors of 1 and Stress Factor of 1.5")
                Dim LoadsVort1 As New ClsLoadFac_Collection
                LoadsVort1.AddDead(1.0)
                LoadsVort1.AddVortex(1.0)
                ComboLoads.AddGuyorSelf("D+V", True, False, 1.5, LoadsVort1, IsGuyed)

                Dim LoadsVort2 As New ClsLoadFac_Collection
                LoadsVort2.AddDead(1.0)
                LoadsVort2.AddVortex(1.0)
                LoadsVort2.AddLive(1.0)
                ComboLoads.AddGuyorSelf("D+L+V", True, False, 1.5, LoadsVort2, IsGuyed)

              Case Else
                ComboLoads.Description.Add(" Since Vortex Loads are based upon ASD we use load factors of 1 and Stress Factor of 1.0")
                Dim LoadsVort1 As New ClsLoadFac_Collection
                LoadsVort1.AddDead(1.0)
                LoadsVort1.AddVortex(1.0)
                ComboLoads.AddGuyorSelf("D+V", True, False, 1.0, LoadsVort1, IsGuyed)

                Dim LoadsVort2 As New ClsLoadFac_Collection
                LoadsVort2.AddDead(1.0)
                LoadsVort2.AddVortex(1.0)
                LoadsVort2.AddLive(1.0)
                ComboLoads.AddGuyorSelf("D+L+V", True, False, 1.0, LoadsVort2, IsGuyed)
            End Select

          ' This code combines dead load with the vortex fatigue load rather than the plain vortex
          ' load, using the factor 1.1.
          Case "Code_Vortex_CICIND10"
            Dim LoadsVortF1 As New ClsLoadFac_Collection
            LoadsVortF1.AddDead(1.0)
            LoadsVortF1.AddVortexFatigue(1.0)
            ComboLoads.AddGuyorSelf("D+VF", True, False, 1.1, LoadsVortF1, IsGuyed)

          ' Dead load at 0.9 and vortex at 1.6, with the factor 1.1, in a single combination.
          Case "Code_Vortex_Indian"
            Dim LoadsVort2 As New ClsLoadFac_Collection
            LoadsVort2.AddDead(0.9)
            LoadsVort2.AddVortex(1.6)
            ComboLoads.AddGuyorSelf("0.9*D+1.6*V", True, False, 1.1, LoadsVort2, IsGuyed)

          ' Both codes share one D+V combination at factor 1.0.
          Case "Code_Vortex_Euro", "Code_Vortex_CFE2008"
            Dim LoadsVort2 As New ClsLoadFac_Collection
            LoadsVort2.AddDead(1.0)
            LoadsVort2.AddVortex(1.0)
            ComboLoads.AddGuyorSelf("D+V", True, False, 1.0, LoadsVort2, IsGuyed)

          ' These two codes, an empty key and the None key add no vortex combinations here.
          Case "Code_Vortex_BS4076"
          Case "Code_Vortex_ISO13705"

        End Select
    End Select

    Return ComboLoads

  End Function

  ''' <summary>
  ''' Runs the riser analysis. The stress, fatigue and vortex objects first receive the riser name,
  ''' FEA, loads and dynamic mode. The output sections are then gathered in a fixed order, because
  ''' each section reads what that first step supplied.
  ''' </summary>
  Public Function PerformAnalysis(ByVal TOCLevel As Integer,
                                  RiserName As String,
                                  ByRef FEA As ClsRisFEA,
                                  ByVal PrimaryLoads As ClsLoadPrimary_Collection,
                                  ComboLoads As ClsLoadCombo_Collection,
                                  ByVal List_WindPress As List(Of Double),
                                  ByVal List_qz As List(Of Double),
                                  ByRef WorstRisStresses As ClsWorstRisStress_Collection,
                                  ByVal DynMode_Vortex As ClsDynMode,
                                  ByVal NonLinearAnalysis As Boolean,
                                  Optional Output_Stress As ClsOutput_Collection = Nothing) As OutputResultCollection

    ' Stress receives the qz list when it has items, and the wind-pressure list otherwise.
    CurrentStress.UpdateSupportingInfo(RiserName, FEA, False, PrimaryLoads, ComboLoads, If(List_qz.HasItems, List_qz, List_WindPress), False, WorstRisStresses)
    CurrentFatigue.UpdateSupportingInfo(RiserName, FEA, PrimaryLoads, DynMode_Vortex, WorstRisStresses)
    CurrentVortex.UpdateSupportingInfo(RiserName, FEA, DynMode_Vortex)

    ' The riser is found by name in the global stack system to echo its stiffening rings; its
    ' InputEcho is dereferenced directly.
    Dim Riser As ClsRiser = GlobalValretroStack.StackSys?.GetRiser(RiserName)
    Dim Output = New OutputResultCollection
    Output.Add(Riser.RiserStiffRings.InputEcho(TOCLevel).ToOutputResult)
    Output.Add(CurrentStress.MinimumThicknessAndStiffeners(TOCLevel))
    Output.Add(CurrentStress.StiffeningRingStatic(TOCLevel))
    Output.Add(CurrentVortex.StiffeningRingDynamic(TOCLevel))
    Output.Add(CurrentStress.AllowableStresses(TOCLevel).ToOutputResult)
    Output.Add(CurrentFatigue.FatigueStresses(TOCLevel))
    Output.Add(CurrentStress.ActualStresses(TOCLevel))

    Return Output.With()

  End Function

  ''' <summary>
  ''' Lift analysis touches only the stress object. It is updated with the lift flag True and no
  ''' wind list, and its actual-stress section is returned.
  ''' </summary>
  Public Function Perform_Analysis_Lift(ByVal TOCLevel As Integer,
                                        RiserName As String,
                                        ByRef FEA As ClsRisFEA,
                                        ByVal PrimaryLoads As ClsLoadPrimary_Collection,
                                        ByVal ComboLoads As ClsLoadCombo_Collection,
                               ByRef WorstRisStresses As ClsWorstRisStress_Collection,
                                       ByVal FEAIndex As Integer,
                               ByVal Output_Stress As ClsOutput_Collection) As OutputResult

    CurrentStress.UpdateSupportingInfo(RiserName, FEA, True, PrimaryLoads, ComboLoads, Nothing, False, WorstRisStresses)
    Return CurrentStress.ActualStresses(TOCLevel)

  End Function
  ''' <summary>
  ''' Updates the stress object with no loads or combinations and returns only its allowable
  ''' stresses. The header sits one level above the one requested; for example, TOCLevel 3 gives 2.
  ''' </summary>
  Public Function RiserAllowableStress(ByVal TOCLevel As Integer, RiserName As String, ByRef FEA As ClsRisFEA) As ClsOutput_Collection
    CurrentStress.UpdateSupportingInfo(RiserName, FEA, True, Nothing, Nothing, Nothing, False, Nothing)
    Return CurrentStress.AllowableStresses(TOCLevel - 1)
  End Function

#Region "Wind Results"

  ''' <summary>
  ''' Returns the Basis of the currently selected wind object.
  ''' </summary>
  Public Function WindConversion() As ClsWindConversion
    Return CurrentWind.Basis
  End Function
  ''' <summary>
  ''' Returns the WindPress of the currently selected wind object.
  ''' </summary>
  Private Function WindPress() As List(Of Object)
    Return CurrentWind.WindPress
  End Function

#End Region

  ''' <summary>
  ''' Set to False by the constructor. StdLoadCombinations uses its own IsGuyed parameter rather
  ''' than this property.
  ''' </summary>
  Public Property IsGuyed As Boolean

End Class
