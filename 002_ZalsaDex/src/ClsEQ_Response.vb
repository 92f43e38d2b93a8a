' Holds one period and acceleration pair of a response spectrum and exposes both values as UI
' entries for the form and the help system. Every assignment to Period or Acceleration runs
' Validate. Validate clears earlier errors and may skip checking under a global flag or during a
' lift analysis. Otherwise it requires a positive acceleration and then asks the parent to
' revalidate. FileIO exchanges the pair under keys built from a prefix supplied by the caller.
Imports ZalsaDex.PublicUnits
Imports ExtensionsLibrary
Imports MonitorAndCreateDocs


''' <summary>
''' Provides the typical input for a period and corresponding acceleration for response spectrum analysis.
''' </summary>
''' <remarks></remarks>
<Serializable>
Public Class ClsEQ_Response
    Inherits WPFNotificationsBase
    Implements IUserInput
    Implements ValretroFileIO.IFileIO

    Private Property _Period As Double
    ''' <summary>
    ''' Period has no range check of its own, so any value is stored; the setter's Validate call
    ''' only re-checks the acceleration and the parent.
    ''' </summary>
    Public Property Period As Double
        Get

            Return _Period

        End Get
        Set(value As Double)

            _Period = value
            Validate()

        End Set

    End Property

    ''' <summary>
    ''' Binds to Period by name, so edits made through this entry reach the Period setter and its
    ''' validation.
    ''' </summary>
    Public Property PeriodUI As UIEntry = New UIEntry(Me, NameOf(Period), PublicConst.UITypes.ScientificU, Unit.Scientific.Places2, "Period", "Enter the period that corresponds to this acceleration.  The period has the units of seconds.  The period must be entered in ascending order, starting at 0 as the first entry and then 9e99 must be the last entry", NameOf(PeriodUI))

    Private Property _Acceleration As Double
    Public Property Acceleration As Double
        Get

            Return _Acceleration

        End Get
        Set(value As Double)

            _Acceleration = value
            Validate()

        End Set

    End Property

    Public Property AccelerationUI As UIEntry = New UIEntry(Me, NameOf(Acceleration), PublicConst.UITypes.DoubleU, Unit.Acceleration.Gs, "Acceleration", "Enter the acceleration that is associated with the period.  The units of acceleration are a fractional g force, where a value of 1 would correspond to 1 g where the full gravity load is acting horizontally.", NameOf(AccelerationUI))


    ''' <summary>
    ''' Lists the entries in the order Period then Acceleration, and Help passes this same sequence
    ''' to the help builder.
    ''' </summary>
    Public ReadOnly Property UserInput As IEnumerable(Of IEntry) Implements IUserInput.UserInput
        Get
            Return {PeriodUI, AccelerationUI}

        End Get

    End Property


    Public ReadOnly Property Help(Optional TOCLevel As Integer = 0, Optional HeaderTextHorizontalAlignment As System.Windows.HorizontalAlignment = System.Windows.HorizontalAlignment.Center) As ClsOutput_Collection Implements IUserInput.Help
        Get

            Dim x As New ClsOutput_Collection

            x.AddLineMulti("This option exists when a response spectrum analysis is being performed.  This requires a set of data pars involving a peior and corresponding acceleration.  This data would either be provided by a site analysis or obtained by retrieving these values from a site response graph.  This data is used by the software to determine the loads acting on the structure, and several modes of vibration will be considered (based upon the maximum number of modes specified by the user).  In order to ensure that the software has values across all possible periods, so that an acceleration can be achieved for any period, it is important to put in accelerations for periods that are very small to very large.  The periods are entered from smallest to largest values, and so the first entry should have a period of 0 and the last entry should have a period of 9e99", , , , , 105)

            Return HelpBuilders.HelpBuilder.Standard(UserInput, "  Seismic Code: Response Spectrum Analysis", "Response Spectrum Analysis", , , x, TOCLevel, HeaderTextHorizontalAlignment)

        End Get

    End Property


    Public Overrides Sub Validate() Implements IUserInput.Validate

        ' Errors are cleared first so that each early Return below leaves no stale error behind.
        ClearErrorsAll()

        ' When the global validation flag is set, DisableValidation is reset to False and no
        ' checks run.
        If Global.ZalsaDex.Validation.ValidationGlobal Then
            DisableValidation = False
            Return
        End If

        If GlobalVars.IsLiftAnalysis Then
            Return
        End If

        ' Acceleration must be strictly greater than zero; for example, 0 fails while 0.05 passes.
        ValueMeets(NameOf(Acceleration), Acceleration, ">", 0, Unit.None.Places3, Header, "", True, False, 0.01)

        ' Reached only when neither early exit was taken, so the parent is not revalidated under
        ' the global flag or during a lift analysis.
        ValidateParent()

    End Sub

    Sub New()

        Header = ""

    End Sub

    Sub New(_Period As Double, _Acceleration As Double, Optional _PeriodEnable As Boolean = True)

        MyBase.New
        ' Period is assigned before Acceleration and each setter runs Validate, so construction
        ' validates twice; the first pass sees Acceleration still at its default of 0.
        Me.Period = _Period
        Me.Acceleration = _Acceleration

    End Sub

    ''' <summary>
    ''' The PERIOD and ACCELERATION suffixes follow the prefix, so two rows need different prefixes
    ''' to keep their keys apart.
    ''' </summary>
    Public Overrides Sub FileIO(prefix As String) Implements ValretroFileIO.IFileIO.FileIO

        LineIO(prefix & "PERIOD", Period, 0)
        LineIO(prefix & "ACCELERATION", Acceleration, 0)
    End Sub

End Class
