' Holds the five inputs for a standard support lug chair, each paired with a UIEntry that the
' constructor binds to its property by name. Every property setter stores the value and then
' reruns Validate, which clears all errors and re-checks the whole set, so changing one input can
' raise or clear errors on another. UserInput hands the entries to the interface, and Help builds
' its help output from them. Validate guards against re-entry with DisableValidation and ends by
' raising change notifications for all entries.
Imports System.Runtime.CompilerServices
Imports ZalsaDex.Units

<Serializable>
Partial Public Class ClsSupportLugStandard

    Inherits WPFNotificationsBase
    Implements IUserInput

#Region "Properties"
    Public Property Dbolt As Double
        Set(value As Double)
            _Dbolt = value
            ' The check runs after the backing field is written, so Validate sees the new value
            ' together with the other current inputs.
            Validate()
        End Set
        Get
            Return _Dbolt
        End Get
    End Property
    Public Property DboltUI As UIEntry
    Private _Dbolt As Double


    Public Property Nbolt As Integer
        Set(value As Integer)
            _Nbolt = value
            Validate()
        End Set
        Get
            Return _Nbolt
        End Get
    End Property
    Public Property NboltUI As UIEntry
    Private _Nbolt As Integer


    Public Property Wf As Double
        Set(value As Double)
            _Wf = value
            Validate()
        End Set
        Get
            Return _Wf
        End Get
    End Property
    Public Property WfUI As UIEntry
    Private _Wf As Double


    Public Property Gap As Double
        Set(value As Double)
            _Gap = value
            Validate()
        End Set
        Get
            Return _Gap
        End Get
    End Property
    Public Property GapUI As UIEntry
    Private _Gap As Double

    Public Property ED As Double
        Set(value As Double)
            _ED = value
            Validate()
        End Set
        Get
            Return _ED
        End Get
    End Property
    Private _ED As Double
    Public Property EdUI As UIEntry

#End Region

    Public ReadOnly Property UserInput As IEnumerable(Of IEntry) Implements IUserInput.UserInput
        Get
            ' EdUI comes before GapUI here, so Help receives the entries in this order rather than
            ' the order the properties are declared.
            Return {DboltUI,
                    NboltUI,
                    WfUI,
                    EdUI,
                    GapUI
            }
        End Get
    End Property

    Public ReadOnly Property Help(Optional TOCLevel As Integer = 0, Optional HeaderTextHorizontalAlignment As System.Windows.HorizontalAlignment = System.Windows.HorizontalAlignment.Center) As ClsOutput_Collection Implements IUserInput.Help
        Get
            Return HelpBuilders.HelpBuilder.Standard(UserInput, "Support Lug Chair", "Support Lug Chair", "Required Parameters to Generate Standard Dimensions for a Support Lug Chair.", "", Nothing, TOCLevel, HeaderTextHorizontalAlignment)
        End Get
    End Property

    Public Sub New()

        DboltUI = New UIEntry(Me, NameOf(Dbolt), PublicConst.UITypes.DoubleU, PublicUnits.Unit.Length.In_mm, "Dbolt", "Nominal Bolt Diameter", NameOf(DboltUI)) With {.Description = "Nominal Bolt Diameter"}
        NboltUI = New UIEntry(Me, NameOf(Nbolt), PublicConst.UITypes.IntegerU, PublicUnits.Unit.None.Places0, "Nbolt", "Number of bolts.  In the case of a baseplate the number of bolts are generally recommended to be in multiples of 4, so that the bolts can straddle centerlines.  For support lug chairs the number of bolt input is indicitave of the number of bolts per lug, and the only acceptable options are 2 or 4.", NameOf(NboltUI)) With {.Description = "Number of Bolts"}
        WfUI = New UIEntry(Me, NameOf(Wf), PublicConst.UITypes.DoubleU, PublicUnits.Unit.Length.In_mm, "Wf", "Width of the flange for the supporting beam.", NameOf(WfUI)) With {.Description = "Width of Support Flange"}
        GapUI = New UIEntry(Me, NameOf(Gap), PublicConst.UITypes.DoubleU, PublicUnits.Unit.Length.In_mm, "Gap", "The gap between the outer diameter of the stack and the inside edge of the support beam.", NameOf(GapUI)) With {.Description = "Gap between OD of Stack & Edge of Beam"}


        ' Ed is shown only when Nbolt is 2, which matches Validate checking ED only for two-bolt
        ' lugs.
        EdUI = New UIEntry(Me, NameOf(ED), PublicConst.UITypes.DoubleU, PublicUnits.Unit.Length.In_mm, "Ed", "Distance from the center of the bolt hole to the outer edge of the bottom stiffener plate.", NameOf(EdUI)) With {.Description = "Edge Distance", .SetVisibility = Function(x As ClsSupportLugStandard) x.Nbolt = 2}

        ' Clearing the flag here lets later setter calls reach the checks in Validate.
        DisableValidation = False
    End Sub

    Public Overrides Sub Validate()
        If DisableValidation Then Exit Sub
        ' The flag is raised before any check so that nested Validate calls return at once. Every
        ' exit path must lower it again, as the ValidationGlobal branch and the end of the method
        ' do.
        DisableValidation = True
        Const tabName As String = "Baseplate"
        ClearErrorsAll()
        ' When ValidationGlobal is set, errors are cleared but no checks run and no notifications
        ' are raised.
        If ValidationGlobal Then
            DisableValidation = False
            Exit Sub
        End If


        ValueMeets(NameOf(Dbolt), Dbolt, ">", 0, PublicUnits.Unit.Length.In_mm, tabName, "", True, False, 0.01)
        ValueMeets(NameOf(Dbolt), Dbolt, ">=", 3 / 4.0, PublicUnits.Unit.Length.In_mm, tabName, "", False, True, 0.01)

        ' Any other count, including 0, is an error, and it also skips both the bolt-dependent Wf
        ' check and the ED checks below.
        If Nbolt <> 2 AndAlso Nbolt <> 4 Then
            AddError(NameOf(Nbolt), "Number of bolts must be either 2 or 4", tabName)
        End If

        ValueMeets(NameOf(Wf), Wf, ">", 0, PublicUnits.Unit.Length.In_mm, tabName, "", True, False, 0.01)
        ValueMeets(NameOf(Wf), Wf, ">=", 4, PublicUnits.Unit.Length.In_mm, tabName, "", False, True, 0.01)

        If Nbolt = 4 Then
            ' With four bolts the minimum is about 5.667·Dbolt. For example, Dbolt 0.75 gives
            ' roughly 4.25, which is above the fixed minimum of 4.
            ValueMeets(NameOf(Wf), Wf, ">=", 2.666667 * Dbolt + 3 * Dbolt, PublicUnits.Unit.Length.In_mm, tabName, "", False, False, 0.01)
        ElseIf Nbolt = 2 Then
            ' With two bolts the minimum is 2·ED. For example, ED 1.125 gives 2.25, so here the
            ' fixed minimum of 4 is the larger bound.
            ValueMeets(NameOf(Wf), Wf, ">=", 2 * ED, PublicUnits.Unit.Length.In_mm, tabName, "", False, False, 0.01)

        End If

        If Nbolt = 2 Then
            ' For Dbolt 0.75 these two limits are 0.875 and 1.125. The 1.5·Dbolt limit is the
            ' larger one whenever Dbolt exceeds 0.25.
            ValueMeets(NameOf(ED), ED, ">=", Dbolt + 1 / 8, PublicUnits.Unit.Length.In_mm, tabName, "", True, False, 0.01)
            ValueMeets(NameOf(ED), ED, ">=", 1.5 * Dbolt, PublicUnits.Unit.Length.In_mm, tabName, "", False, True, 0.01)
        End If

        ' GapRecMin feeds only the message text, while GapRecMax supplies both the upper bound,
        ' via its Inches value, and its message.
        Dim GapRecMin As Length = Length.From.Inches(1)
        Dim GapRecMax As Length = Length.From.Inches(6)

        ValueMeets(NameOf(Gap), Gap, ">", 0, PublicUnits.Unit.Length.In_mm, tabName, "", True, False, 0.01)
        ValueMeets(NameOf(Gap), Gap, ">=", 1, PublicUnits.Unit.Length.In_mm, tabName, $"The gap ({ToString_Len(Gap)}) would typically be ≥ {GapRecMin.DisplayUnit}.", True, True, 0.01)
        ValueMeets(NameOf(Gap), Gap, "<=", GapRecMax.Inches, PublicUnits.Unit.Length.In_mm, tabName, $"The gap ({ToString_Len(Gap)}) would typically be ≤ {GapRecMax.DisplayUnit}.", True, True, 0.01)

        ' Notifications are raised after all checks so that bound entries pick up the new error
        ' state at once.
        IEntryHelper.RaisePropertyChangedAll(Me)
        DisableValidation = False
    End Sub
End Class
