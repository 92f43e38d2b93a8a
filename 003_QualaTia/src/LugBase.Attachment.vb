' Exposes a lug's attachment inputs (cylinder, plate, stiffeners, weld and bolting) as properties
' that forward to the owned AttachCylinder, AttachPlate, Stiffeners and BoltMaterial objects, with
' most Length getters passing the stored value through CopyTo(Me). The click handlers open a WPF
' edit dialog, and only when it is accepted do they run Validate and raise change notices so the
' bound description text refreshes. Setters of plain inputs such as Nw, Loc and PairAngleValue
' call Validate straight away. Bolt layout comes from the lug widths, heights and the row and
' column counts and spacings, and edge distances are measured from that layout.
Imports devDept.Geometry
Imports ZalsaDex
Imports ZalsaDex.Units
Imports System.Windows.Media

Partial Public MustInherit Class LugBase
    Inherits WPFNotificationsBase
    Implements IUserInput, ILugBase, IShackle

    ''' <summary>
    ''' Backing store for Nw; writing through the property also triggers Validate.
    ''' </summary>
    Private _Nw As String
    ''' <summary>
    ''' Held bolt; while Nothing, the Bolt property builds a ClsBolt from the current material, so
    ''' material changes reset this to Nothing.
    ''' </summary>
    Private _Bolt As ClsBolt

#Region "Description"
#End Region 'Description

#Region "Attachment Cylinder"

    Public Property Dcyl As Length Implements ILugBase.Dcyl
        Get
            Return AttachCylinder.Dcyl.CopyTo(Me)
        End Get
        Set(value As Length)
            AttachCylinder.Dcyl = value
        End Set
    End Property
    Public Property Tcyl As Length Implements ILugBase.Tcyl
        Get
            Return AttachCylinder.Tcyl.CopyTo(Me)
        End Get
        Set(value As Length)
            AttachCylinder.Tcyl = value
        End Set
    End Property
    Public Overridable Property IsRepad As Boolean Implements ILugBase.IsRepad
        Get
            Return AttachCylinder.IsRepad
        End Get
        Set(value As Boolean)
            ' Writes into the existing IsRepad object's Value, whereas Dcyl and Tcyl replace the
            ' stored Length.
            AttachCylinder.IsRepad.Value = value
        End Set
    End Property
    ''' <summary>
    ''' Largest of 3×Rl (counted only with a repad), 3×W1 and 0. Example: repad, Rl=10, W1=2 gives
    ''' max(30, 6, 0) = 30; without a repad it gives 6.
    ''' </summary>
    Public Overridable Function Cyl_Len() As Double
        Return {If(IsRepad, 3 * Rl.Inches, 0), 3 * W1.Inches.Value, 0}.Max
    End Function

#End Region 'Attachment Cylinder

#Region "Attachment Plate"

    Public ReadOnly Property AttachPlateDesc As String
        Get
            Return AttachPlate.Description
        End Get
    End Property
    ''' <summary>
    ''' Seeds the plate size before the dialog opens. Length is W1 plus twice (Ts + Twa), for
    ''' example 6 + 2×(0.5 + 0.25) = 7.5 in; width is Ws.
    ''' </summary>
    Private Sub AttachPlateClick()
        With AttachPlate
            .LugLength = W1.Inches + 2 * (Ts.Inches + Twa.Inches)
            .LugWidth = Ws.Inches
        End With
        ' Edit returns True only when the user accepts; a cancelled dialog leaves validation and
        ' the description untouched.
        If WPFUserInput.Edit(AttachPlate, "Plate Attachment", "Parameters", "Description", "Value", "Units", True, True, True, True, 10, True, FileMgmt.LugForm) Then
            Validate()
            RaisePropertyChanged(NameOf(AttachPlateDesc))
        End If
    End Sub
    Public Property La As Length
        Get
            Return AttachPlate.La.CopyTo(Me)
        End Get
        Set
            AttachPlate.La = Value
        End Set
    End Property
    Public Property Wa As Length
        Get
            Return AttachPlate.Wa.CopyTo(Me)
        End Get
        Set
            AttachPlate.Wa = Value
        End Set
    End Property
    Public Property Ta As Length
        Get
            Return AttachPlate.Ta.CopyTo(Me)
        End Get
        Set
            AttachPlate.Ta = Value
        End Set
    End Property


#End Region 'Attachment Plate

#Region "Attachment Stiffeners"

    Public ReadOnly Property StiffenersDesc As String
        Get
            Return Stiffeners.Description
        End Get
    End Property
    Protected Overridable Sub StiffenersClick()
        ' Parent is set on every open so the stiffener editor works against this lug.
        Stiffeners.Parent = Me
        If WPFUserInput.Edit(Stiffeners, "Stiffeners", "Parameters", "Description", "Value", "Units", True, True, True, True, 10, True, FileMgmt.LugForm) Then
            RaisePropertyChanged(NameOf(StiffenersDesc))
            Validate()
        End If
    End Sub

    Public Property Ws As Length Implements ILugBase.Ws
        Get
            Return Stiffeners.Ws
        End Get
        Set(value As Length)
            Stiffeners.Ws = value
        End Set
    End Property
    Public Property Ls As Length
        Get
            Return Stiffeners.Ls.CopyTo(Me)
        End Get
        Set(value As Length)
            Stiffeners.Ls = value
        End Set
    End Property
    Public Property Ts As Length
        Get
            Return Stiffeners.Ts.CopyTo(Me)
        End Get
        Set(value As Length)
            Stiffeners.Ts = value
        End Set
    End Property
    Public Property Ds As Length
        Get
            Return Stiffeners.Ds.CopyTo(Me)
        End Get
        Set(value As Length)
            Stiffeners.Ds = value
        End Set
    End Property
    Public Property Tsl As Length
        Get
            Return Stiffeners.Tsl.CopyTo(Me)
        End Get
        Set(value As Length)
            Stiffeners.Tsl = value
        End Set
    End Property
    Public Property Tsu As Length
        Get
            Return Stiffeners.Tsu.CopyTo(Me)
        End Get
        Set(value As Length)
            Stiffeners.Tsu = value
        End Set
    End Property
    Public Property Dsl As Length
        Get
            Return Stiffeners.Dsl.CopyTo(Me)
        End Get
        Set(value As Length)
            Stiffeners.Dsl = value
        End Set
    End Property

    Public ReadOnly Property IsStiff As Boolean Implements ILugBase.IsStiff
        Get
            Return Stiffeners.IsStiff
        End Get
    End Property

#End Region 'Attachment Stiffeners

#Region "Attachment Weld to Structure"

    ''' <summary>
    ''' True only for the lug types listed in IsFPVisible with IsFP also set; for any other Id, IsFP
    ''' has no effect here.
    ''' </summary>
    Protected ReadOnly Property IsFPWeld As Boolean
        Get
            Return IsFPVisible And IsFP
        End Get
    End Property
    Private ReadOnly Property IsFPVisible As Boolean
        Get
            Return Id.In({"Lug_Plate_Perpendicular",
                          "Lug_IBeam_Transverse",
                          "Lug_IBeam_Parallel",
                          "Lug_Cylinder_Longitudinal",
                          "Lug_Cylinder_Transverse",
                          "Lug_Cylinder_Stub"})
        End Get
    End Property


#Region "Description"

    Public ReadOnly Property Fexx As Stress Implements ILugBase.Fexx
        Get
            ' A new Stress is built on each read; BaseOverride routes its value through FexxValue,
            ' so reads and writes reach the underlying lug.
            Dim NewStress = New Stress(Me, Html.Subscript("F", "exx"), "Ultimate Weld Tensile Stress", "The ultimate tensile stress Of the weld material.")
            NewStress.BaseOverride = NameOf(FexxValue)
            Return NewStress
        End Get
    End Property
    Public Property FexxValue As Double
        Get
            ' Falls back to 70000 psi when EyeshotLug.Lug is Nothing; in that case the setter
            ' discards the value.
            Return If(EyeshotLug.Lug?.Fexx.PSI.Value, 70000)
        End Get
        Set
            If Not EyeshotLug.Lug Is Nothing Then EyeshotLug.Lug.Fexx.PSI.Value = Value
        End Set
    End Property

#End Region 'Description


    Public Property Nw As String Implements ILugBase.Nw
        Get
            Return _Nw
        End Get
        Set(Value As String)
            _Nw = Value
            Validate()
        End Set
    End Property

    ''' <summary>
    ''' Clears backing fields, then uses the section whose DistFromHole exactly equals
    ''' DistHoleToBase, or the last section if none matches. That section takes the load and returns
    ''' its weld load at the base. With no sections, a default ClsPtLoad is returned.
    ''' </summary>
    Public Function WeldLoad(_Load As ClsPtLoad) As ClsPtLoad Implements ILugBase.WeldLoad
        ClearBackingFields()
        If LugSectionProperties.HasNoItems Then
            Return New ClsPtLoad
        Else
            With LugSectionProperties.FirstOrDefault(Function(section) section.DistFromHole = DistHoleToBase,
                                                     LugSectionProperties?.Last)
                .SetLoad(_Load)
                Return .WeldLoadAtBase
            End With
        End If
    End Function
    Public Property Loc As String
        Get
            Return _Loc
        End Get
        Set(Value As String)
            _Loc = Value
            Validate()
        End Set
    End Property

    ''' <summary>
    ''' Overridable default unbraced length equal to Hl.
    ''' </summary>
    Public Overridable ReadOnly Property Lunbraced As Length Implements ILugBase.Lunbraced
        Get
            Return New Length(Me, Html.Subscript("L", "unb"), $"Unbraced Length: {Hl}") With {.SetDefaultValue = Length.From.Inches(Hl.Inches)}
        End Get
    End Property
    ''' <summary>
    ''' With stiffeners only L2 is unbraced, otherwise L1+L2. Example: L1=4, L2=6 gives 6 with
    ''' stiffeners and 10 without.
    ''' </summary>
    Protected ReadOnly Property LunbracedBacking1 As Length
        Get
            Dim ltr As String = Html.Subscript("L", "unb")
            If IsStiff Then
                Return New Length(Me, ltr, $"Unbraced Length: {L2}") With {.SetDefaultValue = Length.From.Inches(L2.Inches)}
            Else
                Return New Length(Me, ltr, $"Unbraced Length: {L1}+{L2}") With {.SetDefaultValue = Length.From.Inches(L1.Inches + L2.Inches)}
            End If
        End Get
    End Property
    Public ReadOnly Property Tattach As Length Implements ILugBase.Tattach
        Get
            ' Default thickness is taken from the attachment plate's Ta.
            Return New Length(Me, Html.Subscript("T", "attach"), "Attachment Thickness") With {.SetDefaultValue = Length.From.Inches(AttachPlate.Ta)}
        End Get
    End Property
#End Region 'Attachment Weld to Structure

#Region "Attachment Bolting to Structure"

    Protected ReadOnly Property IsTangential As Boolean
        Get
            Return Not IsRadial
        End Get
    End Property
    Public Property PairAngleValue() As Double
        Get
            ' Reads 0 whenever the lugs are not a pair; the stored angle is kept, so it reappears
            ' when IsPair becomes true again.
            Return If(Not IsPair,
                      0,
                      _PairAngleValue)
        End Get
        Set(value As Double)
            _PairAngleValue = value
            Validate()
        End Set
    End Property
    Protected ReadOnly Property PairHalfAngle As Angular
        Get
            ' BaseOverrideGet computes the value at read time from PairAngleValue. For example, 60
            ' gives 30, and a non-pair gives 0.
            Return New Angular(Me, $"{PairAngle}/2", "Half Angle of Lug Pair", "Half of the angle between the two lugs where the mid-plane of the lug intersects with the Outer Diameter of the cylinder.") With {.BaseOverrideGet = Function(x As LugBase) x.PairAngleValue / 2,
                                                                                                                                                                                 .Col0Color = Brushes.LightGreen}
        End Get
    End Property

    Protected ReadOnly Property Bolt As ClsBolt Implements ILugBase.Bolt
        Get
            ' Uses diameter Db and the material's ultimate and yield stresses, with a coarse
            ' thread and the cast-in hooked anchor type.
            Return If(_Bolt, New ClsBolt(BoltMaterialSpec, Db.Inches, BoltUltimateStress.PSI, BoltYieldStress.PSI, 0, "COARSE", "Cast-in Hooked Anchor", True))
        End Get
    End Property
    Private ReadOnly Property EDMin As Length
        Get
            ' Minimum AISC edge distance for hole diameter Dbh, taken from the current Bolt.
            Return Bolt.EdgeDistanceMinimumAISC(Dbh).CopyTo(Me)
        End Get
    End Property

    Public ReadOnly Property IsBoltVisible As Boolean
        Get
            Return Id.In({"Lug_Plate_Parallel",
                          "Lug_Channel_End",
                          "Lug_Channel_Web",
                          "Lug_IBeam_End",
                          "Lug_IBeam_Lapped"})
        End Get
    End Property
    Protected ReadOnly Property IsBolted As Boolean Implements ILugBase.IsBolted
        Get
            Return IsBolt
        End Get
    End Property
    Private ReadOnly Property IsWelded As Boolean
        Get
            Return Not IsBolt
        End Get
    End Property
    Public ReadOnly Property SlipCriticalRequirements As String Implements ILugBase.SlipCriticalRequirements
        Get
            Return "ASME BTH-1 has some special criteria that must be followed when the connection is designed as slip-critical. " &
                    "The hole diameter must not be greater than 1/16 in [2 mm] than the bolt diameter. " &
                    "The initial bolt tension must be at least 70% of the specified minimum tensile strength of the bolt. " &
                    "A hardened flat washer shall be used under the part turned (Nut or bolt head) during installation. " &
                    "Washers shall be used under both the bolt head and nut of the A490 bolts when connected material has a specified minimum yield stress less than 40 ksi [276 MPa]. " &
                    "Only A325 or A490 bolts shall be used in slip-critical connections. " &
                    "The faying surfaces are assumed to be clean and unpainted, if this is not the case then testing must be determined."
        End Get
    End Property

    Private Function BoltUpperLeft() As Point3D
        ' Starts at the bolt group centre: x = -W2 + Erow, and y = the midpoint of -Hl and
        ' -(L1+L2), shifted by Ecol. It then moves left by half the column span and up by half the
        ' row span. Example: Ncol=2, Scol=3 shifts x by -1.5.
        Return New Point3D(-W2.Inches + Erow.Inches, -Hl.Inches - (L1.Inches + L2.Inches - Hl.Inches) / 2 + Ecol.Inches, 0).
            AddRelative(-(Ncol.Value - 1) * Scol.Inches / 2, (Nrow.Value - 1) * Srow.Inches / 2, 0)
    End Function
    Private Function BoltLowerRight() As Point3D
        ' Opposite corner, one full column span to the right and one full row span down from
        ' BoltUpperLeft.
        Return BoltUpperLeft.AddRelative((Ncol.Value - 1) * Scol.Inches, -(Nrow.Value - 1) * Srow.Inches, 0)
    End Function
    Public ReadOnly Property BoltEdgeDistCol As Length Implements ILugBase.BoltEdgeDistCol
        Get
            ' Smaller of the clearances from the outer bolt columns to the plate sides at x =
            ' -(W1/2 + W2) and x = W1/2 - W2. Example: W1=8, W2=0, corners at x = ±2.5 gives
            ' min(1.5, 1.5) = 1.5.
            Dim edgeDist As Double = {W1.Inches * 0.5 + W2.Inches + BoltUpperLeft.X,
                                      W1.Inches * 0.5 - W2.Inches - BoltLowerRight.X}.Min
            Return New Length(Me, Html.Subscript("ED", "col"), "Edge Distance on Columns") With {.SetDefaultValue = Length.From.Inches(edgeDist)}
        End Get
    End Property
    Public ReadOnly Property BoltEdgeDistRow As Length Implements ILugBase.BoltEdgeDistRow
        Get
            ' Smaller of the clearances from the outer bolt rows to the edges at y = -Hl and y =
            ' -(L1+L2). Example: Hl=2, L1+L2=10, rows at y=-4 and y=-8 gives min(2, 2) = 2.
            Dim edgeDist As Double = {-Hl.Inches - (BoltUpperLeft.Y),
                                      (BoltLowerRight.Y) + (L1.Inches + L2.Inches)}.Min
            Return New Length(Me, Html.Subscript("ED", "row"), "Edge Distance on Rows") With {.SetDefaultValue = Length.From.Inches(edgeDist)}
        End Get
    End Property
    Public Property BoltMaterialSpec As String Implements ILugBase.BoltMaterialSpec
        Get
            Return BoltMaterial.MatlSpec
        End Get
        Set(Value As String)
            BoltMaterial.MatlSpec = Value
            ' Drops the held bolt so its stresses and spec are rebuilt from the new material.
            _Bolt = Nothing
        End Set
    End Property


    Public ReadOnly Property BoltUltimateStress As Stress Implements ILugBase.BoltUltimateStress
        Get
            ' Defaults to the material's ultimate stress in psi and is shown in ksi/MPa;
            ' BoltYieldStress below follows the same pattern with yield stress.
            Return New Stress(Me, Html.Subscript("F", "ub"), "Bolt Ultimate Tensile Stress") With {.SetDefaultValue = Stress.From.PSI(BoltMaterial.UltimateStress),
                                                                                                    .SetDefaultKsiMPa = True}
        End Get
    End Property
    Public ReadOnly Property BoltYieldStress As Stress Implements ILugBase.BoltYieldStress
        Get
            Return New Stress(Me, Html.Subscript("F", "yb"), "Bolt Yield Stress") With {.SetDefaultValue = Stress.From.PSI(BoltMaterial.YieldStress),
                                                                                         .SetDefaultKsiMPa = True}
        End Get
    End Property


    Public ReadOnly Property ButtonBoltMaterial As String
        Get
            Return BoltMaterial.MatlSpec
        End Get
    End Property
    Private Sub BoltMatlClick()
        If WPFUserInput.Edit(BoltMaterial, "Anchor Bolt Material", "Parameters", "Description", "Value", "Units", True, True, True, True, 10, True, FileMgmt.LugForm) Then
            ' An accepted material edit invalidates the held bolt before validation runs, so
            ' checks see the new material.
            _Bolt = Nothing
            Validate()
        End If

    End Sub

#End Region 'Attachment Bolting to Structure

End Class
