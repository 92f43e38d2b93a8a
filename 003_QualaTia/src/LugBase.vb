' Holds a lug's design inputs and passes most of them through to contained objects: CheekPlate,
' AttachBeam, AttachCylinder and EyeshotLug.Lug. It exposes those values either as plain inch
' doubles or as unit-wrapped values for the interfaces it implements. The click handlers open an
' editor dialog, and only when the edit is accepted do they raise a change notification for the
' description text and call Validate. Category and Settings are stored on EyeshotLug.Lug when one
' exists. DetailedOutput and NumElements come from the global lift system settings when
' PublicConst.IsLiftSys is set. Derived types supply DistHoleToBase and UIEntries.
Imports System.Windows.Media
Imports System.Windows.Media.Imaging
Imports devDept.Geometry
Imports ZalsaDex

<Serializable> Partial Public MustInherit Class LugBase
    Inherits WPFNotificationsBase
    Implements IUserInput
    Implements ILugBase
    Implements IShackle

#Region "Declarations"

    Public MustOverride ReadOnly Property DistHoleToBase As Double Implements ILugBase.DistHoleToBase
    Public MustOverride ReadOnly Property UIEntries As IEnumerable(Of IEntry) Implements ILugBase.UIEntries, IUserInput.UserInput
    ''' <summary>Stub and Trunnion draw their welds in their own Entities and keep this empty.</summary>
    Public Overridable ReadOnly Property Welds_Lug(CenterPoint As Point3D) As ClsSweep_Collection
        Get
            ' A new empty collection is built on every call, so whatever a caller adds to it is
            ' not seen by later calls.
            Return New ClsSweep_Collection
        End Get
    End Property

    ''' <summary>
    ''' Initialised inline, so a new instance starts with an empty collection rather than Nothing.
    ''' </summary>
    Public Property WorstCases As New ClsWorstCase_Collection Implements ILugBase.WorstCases
    Public Property IsLapTypeLug As Boolean Implements ILugBase.IsLapTypeLug

    Public Property GridSelectItem As GridSelectImageSettings Implements IGridImageSelectionItem.GridSelectItem

    Public Property Id As String Implements ILugBase.Id
    Public Property SoloPostID As Int32 Implements ILugBase.SoloPostID
    Public Overridable ReadOnly Property KeyImage As String
        Get
            ' For an Id of "A1" this gives "Key_A1".
            Return "Key_" & Id
        End Get
    End Property
    Public Overridable ReadOnly Property KeyDiagram As ImageSource Implements ILugBase.KeyDiagram
        Get
            ' A resource named Key_{Id}.png must exist in the QualaTia assembly for each Id.
            Return New BitmapImage(New Uri($"pack://application:,,,/QualaTia;component/Resources/Key Config/Key_{Id}.png"))
        End Get
    End Property

    Public Property TailOffset As Double Implements ILugBase.TailOffset
        Get
            ' The tail offset is the sum of L1 and L2 plus half of Dcyl. For example, with L1 = 2,
            ' L2 = 6 and Dcyl = 4, the result is 2 + 6 + 2 = 10.
            Return L1.Inches + L2.Inches.Value + Dcyl.Inches / 2
        End Get
        Set(Value As Double)
            ' When the requested offset goes past L1 plus half of Dcyl, only L2 is changed, so the
            ' getter then returns exactly Value. For example, with L1 = 2, Dcyl = 4 and Value =
            ' 10, L2 becomes 10 − 2 − 2 = 6.
            If Value > L1.Inches + Dcyl.Inches / 2 Then
                L2.Inches.Value = Value - L1.Inches - Dcyl.Inches / 2
            Else
                ' Otherwise, what remains after half of Dcyl is split evenly between L1 and L2.
                ' For example, Value = 3 with Dcyl = 4 gives L1 = L2 = 0.5, which sums back to 3.
                L1.Inches.Value = (Value - Dcyl.Inches / 2) / 2
                L2.Inches.Value = (Value - Dcyl.Inches / 2) / 2
            End If
        End Set
    End Property
    Protected _DhValue As Double
    ''' <summary>
    ''' The getter returns the stored field, not CheekPlate.Dh. The setter copies the value into the
    ''' cheek plate and then revalidates, so the two stay aligned only when they are written through
    ''' this property.
    ''' </summary>
    Public Property DhValue As Double Implements IShackle.DhValue
        Get
            Return _DhValue
        End Get
        Set(Value As Double)
            _DhValue = Value
            CheekPlate.Dh.Inches.Value = _DhValue
            Validate()
        End Set
    End Property
    Public ReadOnly Property ErrorDhR As String
        Get
            ' The hole diameter is compared against the full lug diameter, 2 × Radius, which is
            ' formatted through the inch/mm converter.
            Return "The hole diameter (Dh = " & Dh.DisplayValueFormatted & ") which Is larger than the lug diameter (2*R = " & PublicUnits.Unit.Length.In_mm.SendStrToForm(2 * Radius.Inches, True, False) & ").  Resolve by by one Or more Of the following: 1) Increase Lug Radius (R), 2) Decrease Hole Diameter (Dh)"
        End Get
    End Property
    Public ReadOnly Property ErrorRW1W2 As String
        Get
            ' The space available is half of the width minus the absolute hole offset. For
            ' example, W1 = 8 and W2 = −1 leave 4 − 1 = 3.
            Return $"The Lug Radius ({Radius} = {Radius.DisplayValueFormatted}) is too large to fit in the half width of the lug ({W1}/2-|{W2}| = {PublicUnits.Unit.Length.In_mm.SendStrToForm(W1.Inches.Value / 2 - Math.Abs(W2.Inches.Value), True, False)}).  Resolve by by one or more of the following: 1) Increase Lug Radius ({Radius}), 2) Increase the Lug Width ({W1}), 3) Decrease the magnitude of the hole offset ({W2})"
        End Get
    End Property


    Private _Category As String
    Public Property Category As String
        Get
            ' The getter reads only from EyeshotLug.Lug. It falls back to "B" when there is no lug
            ' or its Category is Nothing.
            Return If(EyeshotLug.Lug?.Category, "B")
        End Get
        Set(value As String)
            _Category = value
            ' The value is pushed to the lug only when one exists; otherwise it stays in the
            ' private field alone.
            If EyeshotLug.Lug IsNot Nothing Then EyeshotLug.Lug.Category = value
        End Set
    End Property
    Public Function CategoryIEntry() As IEntry
        Return CategoryUI
    End Function

    Public Property Settings As ClsLugSettings
        Get
            ' Returns Nothing when there is no EyeshotLug.Lug, and a set in that state changes
            ' nothing.
            Return EyeshotLug.Lug?.Settings
        End Get
        Set(value As ClsLugSettings)
            If EyeshotLug.Lug IsNot Nothing Then EyeshotLug.Lug.Settings = value
        End Set
    End Property
    Public ReadOnly Property DetailedOutput As Boolean Implements ILugBase.DetailedOutput
        Get
            ' Uses the global lift system settings when running as a lift system, and this lug's
            ' own Settings otherwise.
            Return If(PublicConst.IsLiftSys,
                CBool(MainMenuGlobal.LiftSys?.Settings?.DetailedOutput), CBool(Settings?.DetailedOutput))
        End Get
    End Property

    Public ReadOnly Property NumElements As Units.Integer Implements ILugBase.NumElements
        Get
            ' The value is taken from the same source as DetailedOutput, then passed through
            ' CopyTo with this instance and the property name before the cast.
            Return DirectCast(If(PublicConst.IsLiftSys, MainMenuGlobal.LiftSys?.Settings?.NumElements, Settings?.NumElements).CopyTo(Me, "NumElements"), Units.Integer)
        End Get
    End Property

#End Region

#Region "Cheek Plate"

    Public Property IsCheek As Boolean Implements ILugBase.IsCheek
        Get
            Return CheekPlate.IsCheek
        End Get
        Set(Value As Boolean)
            CheekPlate.IsCheek.Value = Value
        End Set
    End Property

    Public Function IsCheekValid() As Boolean
        Return CheekPlate.IsCheekValid
    End Function
    Public ReadOnly Property CheekPlateButtonText As String
        Get
            Return CheekPlate.Description
        End Get
    End Property
    ''' <summary>
    ''' Parent is assigned before the dialog opens, so the cheek plate editor is given this lug as
    ''' its owner.
    ''' </summary>
    Private Sub CheekPlateButtonClick()
        CheekPlate.Parent = Me
        ' Edit returns True only when the user accepts. Only then are the button text refreshed
        ' and the inputs revalidated.
        If WPFUserInput.Edit(CheekPlate, "Cheek Plates", "Parameters", "Description",
                            "Value", "Units", True, True, True,
                            True, 10, True, FileMgmt.LugForm) Then
            RaisePropertyChanged(NameOf(CheekPlateButtonText))
            Validate()
        End If
    End Sub

    ''' <summary>
    ''' TcValue and Tc both read and write the same CheekPlate.Tc value: one as a plain inch double,
    ''' the other as a unit value.
    ''' </summary>
    Public Property TcValue As Double Implements IShackle.TcValue
        Get
            Return CheekPlate.Tc.Inches
        End Get
        Set(Value As Double)
            CheekPlate.Tc.Inches.Value = Value
        End Set
    End Property
    Public Property Tc As Units.Length Implements ILugBase.Tc
        Get
            Return CheekPlate.Tc
        End Get
        Set(Value As Units.Length)
            CheekPlate.Tc.Inches.Value = Value
        End Set
    End Property

    Public ReadOnly Property Dc As Double
        Get
            Return CheekPlate.Dc.Inches.Value
        End Get
    End Property
    Public Overridable Function Cheek_Width(Dist_From_Base As Double) As Double
        ' The cheek plate is treated as a disc of diameter Dc centred at L1 + L2 from the base.
        ' Below its lower edge or above its upper edge the width is 0.
        If IsCheek AndAlso Dist_From_Base >= L1.Inches + L2.Inches.Value - CheekPlate.Dc.Inches / 2 AndAlso
                Dist_From_Base <= L1.Inches + L2.Inches.Value + CheekPlate.Dc.Inches / 2 Then
            ' D is signed, but it is squared in the next step, so points above and below the
            ' centre give the same width.
            Dim D As Double = L1.Inches + L2.Inches.Value - Dist_From_Base
            Cheek_Width = 2 * ((CheekPlate.Dc.Inches / 2) ^ 2 - D ^ 2) ^ 0.5
        Else
            Cheek_Width = 0
        End If
    End Function
#End Region


#Region "Attachment"

    Private _AttachBeam As Stiffener
    Public Property AttachBeam As Stiffener
        Get
            Return _AttachBeam
        End Get
        Set(Value As Stiffener)
            _AttachBeam = Value
            ' Section properties are recomputed as soon as a beam is assigned. Assigning Nothing
            ' is accepted and skips the recompute.
            If _AttachBeam IsNot Nothing Then _AttachBeam.UpdateSectionProperties(False)
        End Set
    End Property
    Public ReadOnly Property AttachBeamDesc As String
        Get
            Return AttachBeam.Size
        End Get
    End Property
    Public ReadOnly Property D As Double
        Get
            Return AttachBeam.D.Inches.Value
        End Get
    End Property
    Public ReadOnly Property Bf As Double
        Get
            Return AttachBeam.Bf.Inches.Value
        End Get
    End Property
    Public ReadOnly Property Tf As Double
        Get
            Return AttachBeam.Tf.Inches.Value
        End Get
    End Property
    Public ReadOnly Property Tw As Double
        Get
            ' Of the beam dimensions, only Tw has a fallback: it returns 0 when no beam is
            ' attached.
            If AttachBeam Is Nothing Then Return 0
            Return AttachBeam.Tw.Inches.Value
        End Get
    End Property
    Private Sub AttachBeamClick()
        ' The description is refreshed and the lug revalidated only when the stiffener editor
        ' reports an accepted edit.
        If WPFStiffener.Edit(AttachBeam, FileMgmt.LugForm) Then
            RaisePropertyChanged(NameOf(AttachBeamDesc))
            Validate()
        End If
    End Sub

    Public ReadOnly Property AttachCylinderDesc As String
        Get
            Return AttachCylinder.Description
        End Get
    End Property
    Private Sub AttachCylinderClick()
        ' As with the cheek plate, the owner is set before the dialog opens, and follow-up work
        ' happens only after an accepted edit.
        AttachCylinder.Parent = Me
        If WPFUserInput.Edit(AttachCylinder, "Cylinder Attachment", "Parameters", "Description",
                            "Value", "Units", True, True, True,
                            True, 10, True, FileMgmt.LugForm) Then
            RaisePropertyChanged(NameOf(AttachCylinderDesc))
            Validate()
        End If
    End Sub

    Public Property Rwld As Units.Length
        Get
            Return AttachCylinder.Rwld
        End Get
        Set(value As Units.Length)
            AttachCylinder.Rwld = value
        End Set
    End Property
    Public Property Rw As Units.Length Implements ILugBase.Rw
        Get
            ' Rw and Rl return the cylinder's value after passing it through CopyTo with this lug
            ' and the property name. Their setters assign directly to AttachCylinder.
            Return DirectCast(AttachCylinder.Rw.CopyTo(Me, "Rw"), Units.Length)
        End Get
        Set(Value As Units.Length)
            AttachCylinder.Rw = Value
        End Set
    End Property
    Public Property Rl As Units.Length Implements ILugBase.Rl
        Get
            Return DirectCast(AttachCylinder.Rl.CopyTo(Me, "Rl"), Units.Length)
        End Get
        Set(Value As Units.Length)
            AttachCylinder.Rl = Value
        End Set
    End Property
    Public Property Rt As Units.Length Implements ILugBase.Rt
        Get
            ' When there is no repad, the thickness reported is zero inches, whatever the cylinder
            ' holds.
            Return If(IsRepad, DirectCast(AttachCylinder.Rt.CopyTo(Me, "Rt"), Units.Length), Units.Length.From.Inches(0))
        End Get
        Set(Value As Units.Length)
        End Set
    End Property

#End Region

#Region "Lug Position (Root & FP)"
#End Region

#Region "Pair Info"
    Private _PairAngleValue As Double
#End Region

#Region "General Attachment Properties"
#End Region

#Region "Attachment Cylinder Checking Parameters "
    ''' <summary>
    ''' Help text for the input giving the fillet cap size on the trunnion-to-shell full penetration
    ''' weld.
    ''' </summary>
    Private Const TT_Twk As String = "Fillet weld size at the outside of trunnion to shell/cylinder.  Please note that if there is a " &
        "repad, the repad must have a hole that allows the trunnion cylinder to penetrate through the repad.  The weld must be " &
        "full penetration and must connect the trunnion cylinder to the repad and shell.  The weld size 'Tw' is referring to the " &
        "fillet cap size on the outside of this full penetration weld. Please refer to the key diagram for a graphical " &
        "representation of the dimension."
#End Region

#Region "Calculated Properties"

    ''' <summary>
    ''' A public field holding a DelegateRaiseModelUpdated callback.
    ''' </summary>
    Public ParentRaiseModelUpdated As DelegateRaiseModelUpdated

    Private _LengthAlongCylAxis, _WidthAcrossCylAxis As Double
#End Region

#Region "Stress Checking Apparatus"
    ''' <summary>
    ''' Protected, so derived lug types can build and read their own lists of stress-check
    ''' collections.
    ''' </summary>
    Protected _StressChecks As List(Of ClsStressCheckCollection)
#End Region

End Class
