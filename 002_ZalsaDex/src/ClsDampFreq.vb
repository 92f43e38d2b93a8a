' Holds one vibration mode's frequency and structural damping inputs, each of which the user can
' switch to a manual override, and exposes them as UI entries bound to the properties by name. The
' setters for Mode, Frequency and Damping store the value and then call Validate, which rebuilds
' this object's errors, raises change notifications and then calls ValidateParent. The Frequency
' and Damping getters do not always return the stored value: Frequency reads 0 unless overridden,
' and Damping falls back to values taken from the parent's parent. Both constructors create every
' UI entry before assigning any value, because Validate dereferences OverrideDamping. FileIO keys
' the saved values by the mode number.
Imports System.ComponentModel
Imports System.Runtime.CompilerServices
Imports System.Windows
Imports ZalsaDex.ItemWithMandatoryInput

<Serializable>
Partial Public Class ClsDampFreq
    Inherits WPFNotificationsBase
    Implements IUserInput

    Private _Mode As Integer
    Private _ModeUI As UIEntry
    Private _OverrideFrequency As Units.Boolean
    ''' <summary>
    ''' Keeps the user's frequency even while the override is off; the Frequency getter hides it
    ''' behind 0 in that case.
    ''' </summary>
    Private _Frequency As Double
    Private _FrequencyUI As UIEntry
    Private _OverrideDamping As Units.Boolean
    ''' <summary>
    ''' Stored damping, returned when damping is overridden or when the parent's parent is a "Tuned
    ''' Mass Damper"; otherwise the getter ignores it.
    ''' </summary>
    Private _Damping As Double
    Private _DampingUI As UIEntry

    ''' <summary>
    ''' mode number, 1 = first mode
    ''' </summary>
    Public Property Mode As Integer
        Get
            Return _Mode
        End Get
        Set(ByVal value As Integer)
            _Mode = value
            ' Validates after storing, so the error list reflects the new mode.
            Validate()
        End Set
    End Property
    Public Property ModeUI As UIEntry
        Get
            Return _ModeUI
        End Get
        Set(ByVal value As UIEntry)
            _ModeUI = value
        End Set
    End Property
    Public Property OverrideFrequency As Units.Boolean
        Get
            Return _OverrideFrequency
        End Get
        Set(ByVal value As Units.Boolean)
            _OverrideFrequency = value
        End Set
    End Property

    ''' <summary>
    ''' frequency for mode
    ''' </summary>
    Public Property Frequency As Double
        Get
            ' Returns 0 unless the override is on. For example, with _Frequency = 2.5 and the
            ' override off, this reads 0, matching the help text where zero means an automatically
            ' calculated frequency.
            Return If(OverrideFrequency, _Frequency, 0R)
        End Get
        Set(ByVal value As Double)
            _Frequency = value
            ' Validate reads the masked getter, so a non-positive value is only reported while the
            ' override is on.
            Validate()
        End Set
    End Property
    Public Property FrequencyUI As UIEntry
        Get
            Return _FrequencyUI
        End Get
        Set(ByVal value As UIEntry)
            _FrequencyUI = value
        End Set
    End Property

    ''' <summary>
    ''' Raises change notifications on both the checkbox and the damping entry, so bound UI re-reads
    ''' them, including their SetEnable results.
    ''' </summary>
    Public Sub OverrideDampingEnableChanged()
        OverrideDamping.RaisePropertyChanged()
        DampingUI.RaisePropertyChanged()
    End Sub
    Public Property OverrideDamping As Units.Boolean
        Get
            Return _OverrideDamping
        End Get
        Set(ByVal value As Units.Boolean)
            _OverrideDamping = value
        End Set
    End Property

    ''' <summary>
    ''' Chooses the damping in this order: the stored value when overridden. With no parent's
    ''' parent, 0.001. The stored value when that ancestor's Vortex_Device is "Tuned Mass Damper".
    ''' Otherwise that ancestor's StrucDampingDefault. Example: with the override off and an
    ''' ancestor whose default is 0.02, this returns 0.02 whatever was stored.
    ''' </summary>
    Public Property Damping As Double
        Get
            If OverrideDamping Then
                Return _Damping
            Else
                ' The null-conditional guards an instance not yet attached to a collection and its
                ' owner, which then gets the fixed 0.001.
                If Me.Parent?.Parent IsNot Nothing Then
                    If Me.Parent.Parent.Vortex_Device = "Tuned Mass Damper" Then
                        Return _Damping
                    Else
                        Return Me.Parent.Parent.StrucDampingDefault
                    End If
                Else
                    Return 0.001
                End If
            End If
        End Get
        Set(ByVal value As Double)
            _Damping = value
            Validate()
        End Set
    End Property

    Public Property DampingUI As UIEntry
        Get
            Return _DampingUI
        End Get
        Set(ByVal value As UIEntry)
            _DampingUI = value
        End Set
    End Property

    Public ReadOnly Property UserInput As IEnumerable(Of IEntry) Implements IUserInput.UserInput
        Get
            ' Help builds its output from this sequence, so entries appear there in this order.
            Return {ModeUI, OverrideFrequency, FrequencyUI, OverrideDamping, DampingUI}
        End Get
    End Property

    Public ReadOnly Property Help(Optional TOCLevel As Integer = 0,
                                  Optional HeaderTextHorizontalAlignment As System.Windows.HorizontalAlignment = HorizontalAlignment.Center) As ClsOutput_Collection Implements IUserInput.Help
        Get
            ' The same title is passed in three text positions, with an empty string in between.
            Return HelpBuilders.HelpBuilder.Standard(UserInput, "Damping Frequencies and Damping",
                                                     "Damping Frequencies and Damping",
                                                     "",
                                                     "Damping Frequencies and Damping", Nothing, TOCLevel, HeaderTextHorizontalAlignment)
        End Get
    End Property

    Public Overrides Sub Validate()
        ' Errors are cleared first so errors from earlier values do not linger. Header is set
        ' before the checks because each AddError call passes it.
        ClearErrorsAll()
        Header = "Manual Frequency & Damping Override"

        ' frequency override
        If OverrideFrequency And Frequency <= 0.0 Then
            AddError("Frequency", "Frequency must be > 0", Header)
        End If

        ' damping override
        If OverrideDamping And Damping <= 0.0 Then
            AddError("Damping", "Damping must be > 0", Header)
        End If

        ' Notifications are raised for the computed properties so bound views re-read Frequency
        ' and Damping, whose getters depend on the override flags and on the parent chain.
        OverrideDamping.RaisePropertyChanged()
        RaisePropertyChanged("Frequency")
        RaisePropertyChanged("Damping")
        RaisePropertyChanged("DampingUI")
        OverrideDamping.RaisePropertyChanged()
        RaisePropertyChanged("FrequencyUI")

        ' The parent is revalidated after this object's own errors are rebuilt, so it sees the
        ' current state.
        ValidateParent()
    End Sub

    Public Sub New()
        'set defaults
        ModeUI = New UIEntry(Me, NameOf(Mode), PublicConst.UITypes.IntegerU, PublicUnits.Unit.Integer, "Mode",
                             "Mode number, with mode 1 representing the fundamental mode of vibration (Natural Frequency).",
                             NameOf(ModeUI)) With {.Description = "Mode Number", .SetEnable = Function(x As ClsDampFreq) False, .HeaderColor = Media.Brushes.LightSeaGreen}
        OverrideFrequency = New Units.Boolean(Me, "Override Frequency", "Override Automatically Calculated Frequency",
                                        "Click this option to override the automatically calculated frequency with a frequency that you have determined independently.",
                                        NameOf(OverrideFrequency))
        FrequencyUI = New UIEntry(Me, NameOf(Frequency), PublicConst.UITypes.DoubleU, PublicUnits.Unit.Dynamic.Hz, "Frequency",
                                  "The frequency of the structure that corresponds to the mode number specified.  If the 'Override Frequency' option is checked, then the user must specify the frequency manually.  A zero (0) means that the software is automatically calculating the frequency.",
                                  NameOf(FrequencyUI)) With {.Description = "Frequency for Mode", .SetEnable = Function(x As ClsDampFreq) x.OverrideFrequency}

        OverrideDamping = New Units.Boolean(Me, "Override Damping", "",
                                      "Check this option if the user intends to override the structural damping with the value which they enter manually.",
                                      NameOf(OverrideDamping)) With {.Description = "Override the structural damping with a value manually entered by the user.",
                                                                     .SetEnable = Function(x As ClsDampFreq) Not x.Parent?.Parent?.Criteria_Struc = "MANUAL",
                                                                     .BaseOverrideGet = Function(x As ClsDampFreq) (x.Parent?.Parent?.Criteria_Struc = "MANUAL") OrElse x.OverrideDamping.NativeValue,
                                                                     .HeaderColor = Media.Brushes.Bisque}
        DampingUI = New UIEntry(Me, NameOf(Damping), PublicConst.UITypes.DoubleU, PublicUnits.Unit.None.Places5,
                                "Structural Damping",
                                "The structural damping corresponding to the mode number specified.  If the 'Override Damping' is checked, then the user must manually specify the structural damping in this field.",
                                NameOf(DampingUI)) With {.Description = "Structural Damping", .SetEnable = Function(x As ClsDampFreq) x.OverrideDamping,
                                                         .HeaderColor = Media.Brushes.Bisque}

        ' Derives the mode from this item's position in its parent. When there is no parent, index
        ' is Nothing and becomes 0, giving Mode 1; an item at index 2 gets Mode 3.
        Dim index As Object = Parent?.IndexOf(Me)
        If index Is Nothing Then index = 0
        ' Setting Mode triggers Validate, which is why all UI entries above are created first.
        Mode = CInt(index) + 1
        OverrideFrequency.Value = False
    End Sub

    ''' <summary>
    ''' Constructor with parameters for reading from serialized XML file
    ''' </summary>
    Public Sub New(ByVal _Mode As Integer, ByVal _OverrideFrequency As Boolean, ByVal _frequency As Double,
                   ByVal _OverrideDamping As Boolean, ByVal _Damping As Double)
        ModeUI = New UIEntry(Me, NameOf(Mode), PublicConst.UITypes.IntegerU, PublicUnits.Unit.Integer, "Mode",
                             "Mode number, with mode 1 representing the fundamental mode of vibration (Natural Frequency).",
                             NameOf(ModeUI)) With {.Description = "Mode Number", .SetEnable = Function(x As ClsDampFreq) False, .HeaderColor = Media.Brushes.LightSeaGreen}
        OverrideFrequency = New Units.Boolean(Me, "Override Frequency", "Override Automatically Calculated Frequency",
                                        "Click this option to override the automatically calculated frequency with a frequency that you have determined independently.",
                                        NameOf(OverrideFrequency))
        FrequencyUI = New UIEntry(Me, NameOf(Frequency), PublicConst.UITypes.DoubleU, PublicUnits.Unit.Dynamic.Hz, "Frequency",
                                  "The frequency of the structure that corresponds to the mode number specified.  If the 'Override Frequency' option is checked, then the user must specify the frequency manually.  A zero (0) means that the software is automatically calculating the frequency.",
                                  NameOf(FrequencyUI)) With {.Description = "Frequency for Mode", .SetEnable = Function(x As ClsDampFreq) x.OverrideFrequency}

        OverrideDamping = New Units.Boolean(Me, "Override Damping", "",
                                      "Check this option if the user intends to override the structural damping with the value which they enter manually.",
                                      NameOf(OverrideDamping)) With {.Description = "Override the structural damping with a value manually entered by the user.",
                                                                     .SetEnable = Function(x As ClsDampFreq) Not x.Parent?.Parent?.Criteria_Struc = "MANUAL",
                                                                     .BaseOverrideGet = Function(x As ClsDampFreq) (x.Parent?.Parent?.Criteria_Struc = "MANUAL") OrElse x.OverrideDamping.NativeValue,
                                                                     .HeaderColor = Media.Brushes.Bisque}
        DampingUI = New UIEntry(Me, NameOf(Damping), PublicConst.UITypes.DoubleU, PublicUnits.Unit.None.Places5,
                                "Structural Damping",
                                "The structural damping corresponding to the mode number specified.  If the 'Override Damping' is checked, then the user must manually specify the structural damping in this field.",
                                NameOf(DampingUI)) With {.Description = "Structural Damping", .SetEnable = Function(x As ClsDampFreq) x.OverrideDamping,
                                                         .HeaderColor = Media.Brushes.Bisque}

        ' Override flags are set before Frequency and Damping, so each value's Validate run checks
        ' it against its final override state; Mode is assigned first because its Validate reads
        ' the flags created above.
        Mode = _Mode
        OverrideFrequency.Value = _OverrideFrequency
        Frequency = _frequency
        OverrideDamping.Value = _OverrideDamping
        Damping = _Damping
    End Sub

    Public Overrides Sub FileIO(prefix As String)
        ' Mode is embedded in the key prefix. For example, prefix "P." with Mode 2 produces keys
        ' such as "P.DAMPFREQ.MODE2.FREQUENCY", so two items with the same mode would share keys.
        prefix &= $"DAMPFREQ.MODE{Mode}."
        OverrideFrequency.All.LineIO(prefix & "OVERRIDEFREQUENCY", False)
        ' The value goes through the getter, so with the override off this passes 0 rather than
        ' the stored frequency; 0R is given as the default.
        ValretroFileIO.LineIO(prefix & "FREQUENCY", Frequency, 0R)
        OverrideDamping.All.LineIO(prefix & "OVERRIDEDAMPING", False)
        ' Damping also goes through its getter, so without an override this passes the fallback
        ' chosen from the parent's parent, or 0.001, rather than _Damping.
        ValretroFileIO.LineIO(prefix & "DAMPING", Damping, 0R)
    End Sub

End Class
