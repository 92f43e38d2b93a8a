' Shared base for lug stress checks. It holds one lug and one point load, and resolves the load
' into the local force components Fs, Fa and Fw. It exposes the lug's geometry and material values
' as entries attached to the check. Derived checks supply UnityRatio and ParameterCol, and Output
' then writes a header whose PASS/FAIL text comes from Result, followed by those parameters. Lug
' must be assigned before Load, because the Load setter reads the lug's axes and in-plane setting.
Imports ZalsaDex
Imports ValretroLib = ZalsaDex

<Serializable()> Public MustInherit Class ClsStressCheckBase
    Implements ValretroLib.IStressCheck
    Implements ValretroLib.IUserInput

    Sub New()
        MyBase.New()
        ' The three force entries are created here, before any load arrives, so the Load setter
        ' always has Fs, Fa and Fw to fill; each is set to kip/kN display.
        _Fw = New ValretroLib.Units.Force(Me, Html.Subscript("F", "w"), "Weak Axis Force", , , "Fw") With {.SetDefaultKipKN = True}
        _Fs = New ValretroLib.Units.Force(Me, Html.Subscript("F", "s"), "Strong Axis Force", , , "Fs") With {.SetDefaultKipKN = True}
        _Fa = New ValretroLib.Units.Force(Me, Html.Subscript("F", "a"), "Axial Force", , , "Fa") With {.SetDefaultKipKN = True}
    End Sub

#Region "Entry Parameters"


    ''' <summary>
    ''' Starts as an empty list for each instance; nothing in this class adds to it.
    ''' </summary>
    ReadOnly Property MeasurementsList As New List(Of ValretroLib.IEntry) Implements ValretroLib.IValidation.MeasurementsList


    ''' <summary>
    ''' Takes its color from the shared tab-color helper given this check; derived classes may
    ''' override it.
    ''' </summary>
    Public Overridable Function ErrorColor() As System.Windows.Media.Brush Implements ValretroLib.IValidation.ErrorColor
        Return ValretroLib.General.GetTabColor(Me)
    End Function

    Protected Property TitleBase() As String
    Protected Property Lug() As ILugBase

    Private _Load As ValretroLib.ClsPtLoad
    ''' <summary>
    ''' Setting a non-null load passes the lug's strong, axial and weak axes and the in-plane
    ''' setting to SetLocalCoordinates. It then copies the local components into the force entries:
    ''' local X goes to Fs, local Y to Fa and local Z to Fw. The setter dereferences Lug, so Lug
    ''' must be set first. A Nothing load is stored but leaves Fs, Fa and Fw unchanged.
    ''' </summary>
    Protected Property Load As ValretroLib.ClsPtLoad Implements IStressCheck.Load
        Get
            Return _Load
        End Get
        Set(Value As ValretroLib.ClsPtLoad)
            _Load = Value
            If _Load IsNot Nothing Then
                _Load.SetLocalCoordinates(Lug.AxisStrong, Lug.AxisAxial, Lug.AxisWeak, Fs, Fa, Fw, Nothing, Nothing, Nothing, Lug.InPlane)
                Fs.Pounds.Value = _Load.FxLocal.Pounds
                Fw.Pounds.Value = _Load.FzLocal.Pounds
                Fa.Pounds.Value = _Load.FyLocal.Pounds
            End If
        End Set
    End Property
    ''' <summary>
    ''' Goes through the Load property, so the same local-axis mapping runs as when a derived
    ''' constructor assigns Load.
    ''' </summary>
    Public Sub SetLoad(ByVal SetLoad As ValretroLib.ClsPtLoad) Implements IStressCheck.SetLoad
        Load = SetLoad
    End Sub
    Public ReadOnly Property Fw As ValretroLib.Units.Force
    Public ReadOnly Property Fs As ValretroLib.Units.Force
    Public ReadOnly Property Fa As ValretroLib.Units.Force

    ''' <summary>
    ''' Requires a non-null Load; the heading puts the base title first and the load's long label
    ''' after a space, while TOC puts the short label first with no space.
    ''' </summary>
    Protected ReadOnly Property Title() As String Implements ValretroLib.IStressCheck.Title
        Get
            Return $"{TitleBase} {Load.LoadLugLong()}"
        End Get
    End Property
    Protected ReadOnly Property TOC() As String Implements ValretroLib.IStressCheck.TOC
        Get
            Return $"{Load.LugLoadShort()}{TitleBase}"
        End Get
    End Property
    Protected Property TOCLevel() As Integer
    ''' <summary>
    ''' Getters written with ?. return Nothing when Lug is unset; the others, such as Tc, Hl and W2,
    ''' need Lug assigned. Each read goes back to the lug and passes the value through CopyTo with
    ''' this check and the property name, so nothing is cached in this class.
    ''' </summary>
    Protected ReadOnly Property T() As ValretroLib.Units.Length
        Get
            Return Lug?.T.CopyTo(Me, NameOf(T))
        End Get
    End Property
    ''' <summary>
    ''' A lug without cheeks reports a cheek thickness of 0 inches here, whatever its own Tc holds,
    ''' so any formula using Tc sees zero.
    ''' </summary>
    Protected ReadOnly Property Tc() As ValretroLib.Units.Length
        Get
            Dim TmpTc As ValretroLib.Units.Length = Lug.Tc.CopyTo(Me, NameOf(Tc))
            If Not Lug.IsCheek Then TmpTc.Inches.Value = 0
            Return TmpTc
        End Get
    End Property
    Protected ReadOnly Property Tattach() As ValretroLib.Units.Length
        Get
            Return Lug?.Tattach.CopyTo(Me, NameOf(Tattach))
        End Get
    End Property
    Protected ReadOnly Property Dh() As ValretroLib.Units.Length
        Get
            Return Lug?.Dh.CopyTo(Me, NameOf(Dh))
        End Get
    End Property
    Protected ReadOnly Property Dp() As ValretroLib.Units.Length
        Get
            Return Lug?.Dpin.CopyTo(Me, NameOf(Dp))
        End Get
    End Property
    Protected ReadOnly Property R() As ValretroLib.Units.Length
        Get
            Return Lug?.Radius.CopyTo(Me, NameOf(R))
        End Get
    End Property
    Protected ReadOnly Property Be() As ValretroLib.Units.Length
        Get
            Return Lug?.Be().CopyTo(Me, NameOf(Be))
        End Get
    End Property
    Protected ReadOnly Property LugWidthAtHole() As ValretroLib.Units.Length
        Get
            Return Lug?.LugWidthAtHole.CopyTo(Me, NameOf(LugWidthAtHole))
        End Get
    End Property
    Protected ReadOnly Property Nd() As ValretroLib.Units.Dimensionless
        Get
            Return Lug?.Nd.CopyTo(Me, NameOf(Nd))
        End Get
    End Property
    Protected ReadOnly Property Fyld() As ValretroLib.Units.Stress
        Get
            Return Lug?.Material.Fy.CopyTo(Me, NameOf(Fyld))
        End Get
    End Property
    Protected ReadOnly Property Fult() As ValretroLib.Units.Stress
        Get
            Return Lug?.Material.Fu.CopyTo(Me, NameOf(Fult))
        End Get
    End Property
    Protected ReadOnly Property Sa() As ValretroLib.Units.Stress
        Get
            Return Lug?.Material.Sa.CopyTo(Me, NameOf(Sa))
        End Get
    End Property
    ''' <summary>
    ''' Resultant of the strong-axis and axial forces, leaving out Fw: (Fs² + Fa²)^0.5 in kips. For
    ''' Fs = 3 kips and Fa = 4 kips it gives 5 kips. A new entry is built on every read, so it
    ''' follows the current Fs and Fa.
    ''' </summary>
    Public ReadOnly Property Fshr As ValretroLib.Units.Force
        Get
            Dim TmpFshr = New ValretroLib.Units.Force(Me, Html.Subscript("F", "v"), $"({Fs.Superscript("2")}+{Fa.Superscript("2")}){Html.Superscript("", "0.5")}")
            TmpFshr.SetDefaultValue = ValretroLib.Units.Force.From.Kips((Fs.Kips ^ 2 + Fa.Kips ^ 2) ^ 0.5)
            TmpFshr.SetDefaultKipKN = True
            Return TmpFshr
        End Get
    End Property
    Protected ReadOnly Property E() As ValretroLib.Units.Stress
        Get
            Return Lug?.Material.E.CopyTo(Me, NameOf(E))
        End Get
    End Property

    ''' <summary>
    ''' Asks the lug for the load to use on the weld, based on the current Load; Lug must be set.
    ''' </summary>
    Protected ReadOnly Property WeldLoad() As ValretroLib.ClsPtLoad
        Get
            Return Lug.WeldLoad(Load)
        End Get
    End Property

    Protected ReadOnly Property Nw() As String
        Get
            Return Lug.Nw
        End Get
    End Property
    Protected ReadOnly Property Hl() As ValretroLib.Units.Length
        Get
            Return Lug.hl.CopyTo(Me, NameOf(Hl))
        End Get
    End Property
    Protected ReadOnly Property Twa() As ValretroLib.Units.Length
        Get
            Return Lug.Twa.CopyTo(Me, NameOf(Twa))
        End Get
    End Property
    Protected ReadOnly Property L1() As ValretroLib.Units.Length
        Get
            Return Lug?.L1.CopyTo(Me, NameOf(L1))
        End Get
    End Property
    Protected ReadOnly Property L2() As ValretroLib.Units.Length
        Get
            Return Lug?.L2.CopyTo(Me, NameOf(L2))
        End Get
    End Property
    Protected ReadOnly Property W1() As ValretroLib.Units.Length
        Get
            Return Lug?.W1.CopyTo(Me, NameOf(W1))
        End Get
    End Property
    Protected ReadOnly Property W2() As ValretroLib.Units.Length
        Get
            Return Lug.W2.CopyTo(Me, NameOf(W2))
        End Get
    End Property
    ''' <summary>
    ''' Stiffener thickness reads as zero when the lug is not stiffened, but the lug's stiffener
    ''' object is read first, so Lug.Stiffeners must exist either way.
    ''' </summary>
    Protected ReadOnly Property Ts() As ValretroLib.Units.Length
        Get
            Dim TmpTs = Lug.Stiffeners.Ts.CopyTo(Me, NameOf(Ts))
            If Not Lug.IsStiff Then TmpTs.Value = 0
            Return TmpTs
        End Get
    End Property

    Protected ReadOnly Property Loads As ValretroLib.ClsPtLoad_Collection
        Get
            Return Lug?.Loads
        End Get
    End Property

    Protected ReadOnly Property Fexx As ValretroLib.Units.Stress
        Get
            Return Lug?.Fexx.CopyTo(Me, NameOf(Fexx))
        End Get
    End Property

    Protected ReadOnly Property Lunbraced() As ValretroLib.Units.Length
        Get
            Return Lug?.Lunbraced.CopyTo(Me, NameOf(Lunbraced))
        End Get
    End Property
    ''' <summary>
    ''' Position of the current load within the lug's load collection; both Lug and its Loads must
    ''' be present, since Loads is read through Lug.
    ''' </summary>
    Public ReadOnly Property LoadIndex As Integer
        Get
            Return Loads.IndexOf(Load)
        End Get
    End Property
    Public ReadOnly Property LugAnalysisType As LugAnalysisTypes
        Get
            Return Lug.AnalysisType
        End Get
    End Property
    Protected ReadOnly Property Dt() As ValretroLib.Units.Length
        Get
            Return Lug.Dt.CopyTo(Me, NameOf(Dt))
        End Get
    End Property
    Protected ReadOnly Property Tt() As ValretroLib.Units.Length
        Get
            Return Lug.Tt.CopyTo(Me, NameOf(Tt))
        End Get
    End Property
    Protected ReadOnly Property Tko() As ValretroLib.Units.Length
        Get
            Return Lug.Tko.CopyTo(Me, NameOf(Tko))
        End Get
    End Property
    Protected ReadOnly Property Tki() As ValretroLib.Units.Length
        Get
            Return Lug.Tki.CopyTo(Me, NameOf(Tki))
        End Get
    End Property
    ''' <summary>
    ''' Smaller of Tko and Tki, picked by Min over the two Length entries; for Tko = 0.5 in and Tki
    ''' = 0.375 in the result is 0.375 in, renamed Tkmin for this check.
    ''' </summary>
    Protected ReadOnly Property Tkmin() As ValretroLib.Units.Length
        Get
            Return {Tko, Tki}.Min.CopyTo(Me, NameOf(Tkmin))
        End Get
    End Property
    Protected ReadOnly Property Dk() As ValretroLib.Units.Length
        Get
            Return Lug.Dk.CopyTo(Me, NameOf(Dk))
        End Get
    End Property

    Protected ReadOnly Property Tcyl() As ValretroLib.Units.Length
        Get
            Return Lug.AttachCylinder.Tcyl.CopyTo(Me, NameOf(Tcyl))
        End Get
    End Property
    Protected ReadOnly Property Dcyl() As ValretroLib.Units.Length
        Get
            Return Lug.AttachCylinder.Dcyl.CopyTo(Me, NameOf(Dcyl))
        End Get
    End Property
    Protected ReadOnly Property AllowLocalStressOverride() As ValretroLib.Units.Boolean
        Get
            Return Lug.AllowLocalStressOverride
        End Get
    End Property
    Protected ReadOnly Property AllowLocalStressUser() As ValretroLib.Units.Stress
        Get
            Return Lug.AllowLocalStressUser.CopyTo(Me, NameOf(AllowLocalStressUser))
        End Get
    End Property
#End Region

#Region "Methods"
    ''' <summary>
    ''' Builds a subscripted reference by placing the library's equation prefix in front of the
    ''' given equation number, used in the formula text of derived checks.
    ''' </summary>
    Protected Function RefEqn(ByVal Eqn As String) As String
        Return Html.Subscript($"{ValretroLib.Ref.Eqn}{Eqn}")
    End Function

    Protected Function Result() As String Implements IStressCheck.Result
        ' Written as Not (ratio <= 1) so that a NaN ratio, which fails every comparison, reports
        ' FAIL: 1.0 passes, 1.001 fails, NaN fails. Reading UnityRatio is what triggers a derived
        ' check's calculation.
        If Not (UnityRatio.Value <= 1.0) Then Return "FAIL"
        Return "PASS"
    End Function

    ''' <summary>
    ''' Stores the requested level before building, then adds the header with TOC text, title and
    ''' PASS/FAIL, the derived check's parameters in two columns, and a blank line.
    ''' </summary>
    Public Overridable Function Output(ByVal zTOCLevel As Integer) As ValretroLib.ClsOutput_Collection Implements ValretroLib.IStressCheck.Output
        TOCLevel = zTOCLevel
        Dim OutCol As New ValretroLib.ClsOutput_Collection()
        OutCol.AddHdr(TOCLevel, TOC, Title, "", Result())
        OutCol.AddEntries2Col(ParameterCol())
        OutCol.AddBlank()
        Return OutCol.With
    End Function
#End Region

#Region "IStressCheck"
    ''' <summary>
    ''' The base version returns an empty set; each check overrides it to list its own inputs and
    ''' results.
    ''' </summary>
    Protected Overridable Function ParameterCol() As ValretroLib.Entries Implements IStressCheck.ParameterCol
        Return New ValretroLib.Entries
    End Function
    ''' <summary>
    ''' Each derived check supplies its own ratio, which Result compares against 1.
    ''' </summary>
    Public MustOverride ReadOnly Property UnityRatio As ValretroLib.Units.Unity Implements IStressCheck.UnityRatio
#End Region

#Region "IUserInput"
    ReadOnly Property UserInput As IEnumerable(Of ValretroLib.IEntry) Implements ValretroLib.IUserInput.UserInput
        Get
            Throw New NotImplementedException
        End Get
    End Property

    Public ReadOnly Property Help(Optional ByVal TOCLevel As Integer = 0, Optional ByVal HeaderTextHorizontalAlignment As System.Windows.HorizontalAlignment = Windows.HorizontalAlignment.Center) As ValretroLib.ClsOutput_Collection Implements ValretroLib.IUserInput.Help
        Get
            Throw New NotImplementedException
        End Get
    End Property

    Public Property Header As String Implements ValretroLib.IUserInput.Header
        Get
            Throw New NotImplementedException
        End Get
        Set(value As String)
            Throw New NotImplementedException
        End Set
    End Property

#End Region

#Region "IValidation"
    ReadOnly Property PropertyCustomErrors As Dictionary(Of String, List(Of ValretroLib.CustomErrorType)) Implements ValretroLib.IValidation.PropertyCustomErrors
        Get
            Throw New NotImplementedException()
        End Get
    End Property

    ReadOnly Property HasErrors As Boolean Implements ValretroLib.IValidation.HasErrors
        Get
            Throw New NotImplementedException()
        End Get
    End Property

    ReadOnly Property HasErrorType(ByVal severity As ValretroLib.Severity) As Boolean Implements ValretroLib.IValidation.HasErrorType
        Get
            Throw New NotImplementedException()
        End Get
    End Property

    Public Property Validation As ValretroLib.ValidationClass Implements ValretroLib.IValidation.Validation
        Get
            Throw New NotImplementedException
        End Get
        Set(value As ValretroLib.ValidationClass)
            Throw New NotImplementedException
        End Set
    End Property

    Public Property DisableValidation As Boolean Implements ValretroLib.IValidation.DisableValidation
        Get
            Throw New NotImplementedException
        End Get
        Set(value As Boolean)
            Throw New NotImplementedException
        End Set
    End Property

    ''' <summary>
    ''' A check reports no parent: the getter always returns Nothing and the setter discards the
    ''' value.
    ''' </summary>
    Public Property Parent As Object Implements ValretroLib.IValidation.Parent
        Get
            Return Nothing
        End Get
        Set(value As Object)
        End Set
    End Property
    ''' <summary>
    ''' Likewise there is no parent root.
    ''' </summary>
    Public Function GetParentRoot() As ValretroLib.IParentRoot Implements ValretroLib.IParent.GetParentRoot
        Return Nothing
    End Function

    ''' <summary>
    ''' A check has no input form of its own.
    ''' </summary>
    Public ReadOnly Property UserControl As System.Windows.Controls.UserControl Implements ValretroLib.IUserControl.UserControl
    Public Property ShowUC As Boolean Implements ValretroLib.IUserControl.ShowUC
    Public Event VisibilityChanged As EventHandler Implements ValretroLib.IUserControl.VisibilityChanged

#Region "Errors"
    ''' <summary>
    ''' These validation methods do nothing when called.
    ''' </summary>
    Public Sub ClearCollectionErrorsAll() Implements ValretroLib.IValidation.ClearCollectionErrorsAll
    End Sub
    Public Sub GetSubErrors(sourceErrors As Dictionary(Of String, List(Of ValretroLib.CustomErrorType)), propertyName As String, header As String, Optional globalValidation As Boolean = True) Implements ValretroLib.IValidation.GetSubErrors
    End Sub
    Sub AddIssue(propertyName As String, errorMessage As String, Optional severity As ValretroLib.Severity = ValretroLib.Severity.Undefined, Optional header As String = "", Optional collectionError As Boolean = False, Optional globalValidation As Boolean = True) Implements ValretroLib.IValidation.AddIssue
    End Sub
    Public Sub Validate() Implements ValretroLib.IValidation.Validate
    End Sub
    Public Sub ValidateSubItems() Implements ValretroLib.IValidation.ValidateSubItems
    End Sub
#End Region
#End Region

    ''' <summary>
    ''' Always returns False.
    ''' </summary>
    Public Function Edit() As Boolean Implements ValretroLib.IStressCheck.Edit, ValretroLib.IValidation.Edit
        Return False
    End Function
End Class
