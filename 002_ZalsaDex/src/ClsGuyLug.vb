' Holds the geometry, material and hardware dimensions of a guy lug that is either "Single" or
' "Double", and turns them into a weight, a description and a centre of gravity. Several
' dimensions keep one stored value per lug type, and the current GuyLugType chooses which one is
' read or written, so switching type brings back that type's own numbers. Most setters store the
' value, call Validate, then raise change notifications for related displayed values. Cable type,
' hardware sizes and system settings come from parent objects found through Parents. Pin and jaw
' sizes follow that hardware unless HardwareOverride is set.
Imports System.Math
Imports System.Windows
Imports ZalsaDex.HelpBuilders
Imports Ookii.Dialogs.Wpf

<Serializable>
Partial Public Class ClsGuyLug
    Inherits StackAttachDiscrete
    Implements IUserInput


    ''' <summary>
    ''' True when the parent guy set's cable type is one of the three listed rope kinds.
    ''' </summary>
    Private ReadOnly Property IsWireRope As Boolean
        Get
            Return GuyType.In("WIRE ROPE", "STRUCTURAL WIRE ROPE", "USER_ROPE")
        End Get
    End Property



    Public Property IsDisableGuyLug As Boolean

#Region "Format"

    ''' <summary>
    ''' Reports this attachment to the base class as a point load rather than another load kind.
    ''' </summary>
    Public Overrides ReadOnly Property StackAttachLoadType As String
        Get
            Return "Point"
        End Get
    End Property



    ''' <summary>
    ''' The dual-valued dimension properties below read this value to pick their stored field, so
    ''' assigning it changes what they return without changing any stored number.
    ''' </summary>
    Public Property GuyLugType As String
        Set(value As String)
            _GuyLugType = value
            Validate()
        End Set
        Get
            Return _GuyLugType
        End Get
    End Property


    Public ReadOnly Property Single_Visibility() As Visibility
        Get
            ' Visible only for the exact text "Single". All_Visibility below accepts either type,
            ' so any other text hides all three groups.
            Return (GuyLugType = "Single").ToVisibility
        End Get
    End Property

    Public ReadOnly Property Double_Visibility() As Visibility
        Get
            Return (GuyLugType = "Double").ToVisibility
        End Get
    End Property

    Public ReadOnly Property All_Visibility() As Visibility
        Get
            Return GuyLugType.In("Single", "Double").ToVisibility
        End Get
    End Property

    Public ReadOnly Property GuyType As String
        Get
            ' Walks up to the owning ClsGuySet and returns its cable type. The result is Nothing
            ' when there is no such parent or no cable.
            Return Parents.GetParent(Of ClsGuySet)(Me)?.Cable?.CableType
        End Get
    End Property






    Dim _PinDiaBaseValue As Double

    ''' <summary>
    ''' Without override, every read copies the hardware pin diameter into the field (0 when no
    ''' hardware is found). A value set in that state is overwritten on the next read. For example,
    ''' with hardware at 1.25 and 2 assigned, the next read returns 1.25. Only with HardwareOverride
    ''' on does an assigned value persist.
    ''' </summary>
    Public Property PinDiaBaseValue As Double
        Get
            If Not HardwareOverride Then

                _PinDiaBaseValue = If(GuyHardware?.GuyLug_PinDia, 0R)
            End If
            Return _PinDiaBaseValue
        End Get
        Set(value As Double)
            _PinDiaBaseValue = value
            Validate()
        End Set
    End Property


    Dim _JawWidthBaseValue As Double

    ''' <summary>
    ''' Same rule as PinDiaBaseValue: hardware jaw width unless overridden, 0 when no hardware.
    ''' </summary>
    Public Property JawWidthBaseValue As Double
        Get
            If Not HardwareOverride Then
                _JawWidthBaseValue = If(GuyHardware?.GuyLug_JawWidth, 0R)
            End If
            Return _JawWidthBaseValue
        End Get
        Set(value As Double)
            _JawWidthBaseValue = value
            Validate()
        End Set
    End Property


    Dim _JawDepthBaseValue As Double

    ''' <summary>
    ''' Same rule as PinDiaBaseValue: hardware jaw depth unless overridden, 0 when no hardware.
    ''' </summary>
    Public Property JawDepthBaseValue As Double
        Get
            If Not HardwareOverride Then
                _JawDepthBaseValue = If(GuyHardware?.GuyLug_JawDepth, 0R)
            End If
            Return _JawDepthBaseValue
        End Get
        Set(value As Double)
            _JawDepthBaseValue = value
            Validate()
        End Set
    End Property



#End Region

#Region "Standard Values"


    Private Sub GetStandard()
        ' Only a Yes answer reloads the standard values and validates. Any other answer leaves
        ' every value as it is.
        If ValretroBox.Show("The values will be overwritten with the standard values. Do you wish to proceed?", "Overwrite Values?", MessageBoxButton.YesNo, MessageBoxImage.None, MessageBoxResult.None, "Yes", "No", "Cancel") = MessageBoxResult.Yes Then
            GetStandardValues()
            Validate()
        End If
    End Sub


#End Region

#Region "Guywire System Settings"


    Private Sub GuySettingsBtnMethod()
        ' Validates only when the editor reports that a change was accepted. When no ClsGuySys
        ' parent exists, GuySettings hands over a new object, and this class does not keep it.
        If WPFUserInput.Edit(GuySettings, "Guywire System Settings", "Parameters", "Description", "Value", "Units", True, True, True, True, 10, True, Nothing) Then
            Validate()
        End If
    End Sub


#End Region

#Region "Dimensions"



    ''' <summary>
    ''' One stored radius per lug type. Which one is live depends on GuyLugType at the moment of
    ''' access.
    ''' </summary>
    Private Property RadiusDouble As Double
    Private Property RadiusSingle As Double

    Private ReadOnly Property RadiusVariable As String
        Get
            ' Label letter for the radius: "B" for a single lug and "R" for every other type.
            Return If(GuyLugType = "Single", "B", "R")
        End Get
    End Property

    Public Property Radius_RBaseValue As Double
        Get
            ' Any type other than "Single", including empty text, reads the double-lug radius.
            Return If(GuyLugType = "Single", RadiusSingle, RadiusDouble)
        End Get
        Set(value As Double)

            If GuyLugType = "Single" Then
                RadiusSingle = value
            Else
                RadiusDouble = value
            End If
            Validate()
            ' The cheek outside diameter display is refreshed after a radius change. Then
            ' LugHt_H's current inch value is assigned back to itself so that its setter runs
            ' again with the new radius in place.
            RaisePropertyChanged("CheekOD_Pd")
            LugHt_H.Inches.Value = CDbl(LugHt_H.Inches)
        End Set
    End Property


    Private Property LugThkSingle As Double
    Private Property LugThkDouble As Double

    Public Property LugThk_Bt() As Double
        Get
            ' Picks the single-lug thickness through IsEqual. Every other type text uses the
            ' double-lug field.
            Return If(IsEqual(GuyLugType, "Single"), LugThkSingle, LugThkDouble)
        End Get
        Set(value As Double)
            If IsEqual(GuyLugType, "Single") Then
                LugThkSingle = value
            Else
                LugThkDouble = value
            End If

            Validate()
        End Set
    End Property


    Private Property HoleDiaDouble As Double
    Private Property HoleDiaSingle As Double

    Public Property HoleDia_Hd As Double
        Get
            ' Both sides are upper-cased, so "single" in any letter case reads the single-lug
            ' diameter.
            Return If(UCase(GuyLugType) = UCase("Single"), HoleDiaSingle,
                     HoleDiaDouble)
        End Get
        Set(value As Double)
            If GuyLugType = "Single" Then
                HoleDiaSingle = value
            Else
                HoleDiaDouble = value
            End If

            Validate()
            ' The top-to-hole distance depends on the hole diameter, so its display is refreshed.
            RaisePropertyChanged("DistTopToHole_D")

        End Set
    End Property



    Private Property CheekThk As Double

    Public Property CheekThk_Tp() As Double
        Get
            Return CheekThk
        End Get
        Set(value As Double)
            CheekThk = value
            Validate()
            ' A cheek thickness change also refreshes the top-to-hole distance and the lug
            ' thickness displays.
            RaisePropertyChanged("DistTopToHole_D")
            RaisePropertyChanged("LugThk_Bt")
        End Set
    End Property


    Private Property CheekOdDouble As Double
    Private Property CheekOdSingle As Double

    Public Property CheekOD_Pd() As Double
        Get
            ' Unlike the other dual fields, the test is for "Double", so every type other than
            ' "Double" uses the single-lug value.
            Return If(GuyLugType = "Double", CheekOdDouble,
                     CheekOdSingle)
        End Get
        Set(value As Double)

            ' These self-assignments rerun the stiffener depth, stiffener-to-hole distance and
            ' weld setters, which raises their notifications and, for the weld, validates. They
            ' run before the new cheek diameter is stored, so they still see the old one.
            StiffDepth_Hs = StiffDepth_Hs
            DistStiffToHole_Hl.Inches.Value = CDbl(DistStiffToHole_Hl.Inches)
            Weld_Tw = Weld_Tw
            If GuyLugType = "Double" Then
                CheekOdDouble = value
            Else
                CheekOdSingle = value
            End If

            Validate()
            RaisePropertyChanged("DistTopToHole_D")
        End Set
    End Property


    Private Property StiffDepth As Double

    Public Property StiffDepth_Hs() As Double
        Get
            Return StiffDepth
        End Get
        Set(value As Double)
            ' Unlike the other dimensions, this setter does not call Validate. It only raises its
            ' own change notification.
            StiffDepth = value
            RaisePropertyChanged("StiffDepth_Hs")
        End Set
    End Property


    Private Property StiffThk As Double

    Public Property StiffThk_Ts() As Double
        Get
            Return StiffThk
        End Get
        Set(value As Double)
            StiffThk = value
            Validate()
        End Set
    End Property


    Private Property WeldSingle As Double
    Private Property WeldDouble As Double

    Public Property Weld_Tw() As Double
        Get
            Return If(GuyLugType = "Single", WeldSingle, WeldDouble)
        End Get
        Set(value As Double)
            If GuyLugType = "Single" Then
                WeldSingle = value
            Else
                WeldDouble = value
            End If
            Validate()
            RaisePropertyChanged("DistTopToHole_D")
        End Set
    End Property


    Private Property RadialDistToHole As Double

    Public Property RadialDistToHole_A As Double
        Get
            Return RadialDistToHole
        End Get
        Set(value As Double)
            RadialDistToHole = value
            ' After validation, the hole diameter, weld and cheek thickness displays are refreshed
            ' because they depend on this distance.
            Validate()
            RaisePropertyChanged("HoleDia_Hd")
            RaisePropertyChanged("Weld_Tw")
            RaisePropertyChanged("CheekThk_Tp")
        End Set
    End Property


    Private Property DistTopToHole As Double

    Public Property DistTopToHoleD() As Double
        Get
            Return DistTopToHole
        End Get
        Set(value As Double)
            DistTopToHole = value
            Validate()
            RaisePropertyChanged("HoleDia_Hd")
            RaisePropertyChanged("Weld_Tw")
            RaisePropertyChanged("CheekThk_Tp")
        End Set
    End Property

    Private Property StiffThkRt As Double

    Public Property StiffThk_Rt() As Double
        Get
            Return StiffThkRt
        End Get
        Set(value As Double)
            StiffThkRt = value
            ' The stiffener ring thickness feeds the weld check, so the weld display is refreshed.
            Validate()
            RaisePropertyChanged("Weld_Tw")
        End Set
    End Property


    Private Property BandThk As Double
    Public Property BandThk_Rt1() As Double
        Get
            Return BandThk
        End Get
        Set(value As Double)
            BandThk = value
            Validate()
            RaisePropertyChanged("Weld_Tw")
        End Set
    End Property


    Private Property BandExt As Double
    Public Property BandExt_Rs() As Double
        Get
            Return BandExt
        End Get
        Set(value As Double)
            BandExt = value
            Validate()
        End Set
    End Property


#End Region

#Region "Material"

    Public Property Material As String
        Get
            ' A stored material missing from MaterialList reads as "A-36". The stored field itself
            ' is left unchanged.
            If MaterialList.IndexOf(_Material) < 0 Then
                Return "A-36"
            End If
            Return _Material
        End Get
        Set(value As String)
            _Material = value
            Validate()
        End Set
    End Property



#End Region




    Private Property GuySet As ClsGuySet

    Private ReadOnly Property GuyHardware As ClsGuyHardware
        Get
            ' Prefers the hardware of the nearest ClsGuySet parent and falls back to the GuySet
            ' property. The result is Nothing when neither is available.
            Dim Hardware As ClsGuyHardware = Parents.FindParent(Of ClsGuySet)(Me)?.GuyHardware
            If Hardware Is Nothing Then Return GuySet?.GuyHardware
            Return Hardware
        End Get
    End Property


    Public ReadOnly Property GuySettings As ClsSettings_Guy
        Get
            Dim GuySys As ClsGuySys = Parents.FindParent(Of ClsGuySys)(Me)
            ' Without a ClsGuySys parent, each read returns a newly constructed default settings
            ' object.
            Return If(GuySys IsNot Nothing, GuySys.Settings, New ClsSettings_Guy)
        End Get
    End Property



    Public Overrides ReadOnly Property UIEntries As IEnumerable(Of IEntry)
        Get
            ' This order sets the order of input entries in the editor. It is also passed to
            ' HelpBuilder.Standard, which builds the help page from it.
            Return {GuyLugTypeUi, StandardUI, GuySettingsBtnUI, MaterialUi, GuyTypeUi, ElevUI, GuyWireDia, HardwareOverride, PinDia, JawWidth, JawDepth, LugHt_H, DistStiffToHole_Hl, DistTopToHole_D, RadialDistToHoleUi, StiffThkRtUi, BandThkUi, BandExtUi, Radius_R, LugThkUi, HoleDiaUi, CheekThkUi, CheekODUi, StiffDepthUi, StiffThkTsUi, WeldUi, Fuw}
        End Get
    End Property

    Public Overrides ReadOnly Property Help(Optional TOCLevel As Integer = 0, Optional HeaderTextHorizontalAlignment As HorizontalAlignment = HorizontalAlignment.Center) As ClsOutput_Collection
        Get
            Dim HelpText As New ClsOutput_Collection
            With HelpText
                .AddLineMulti("There are many different types of guy lugs that are used in practice, and it is not feasible to include every possibility.  We have included two of the most common types of guy lugs, one with a single stiffening ring and another with a double stiffening ring (Top and Bottom).", Nothing, HorizontalAlignment.Left, 12, General.HTMLFontStyle.Regular, 105)
                .AddBlank()
                .AddLine("Single Guy Lug:", Nothing, HorizontalAlignment.Left, 12, General.HTMLFontStyle.Regular)
                .AddImage("GuyLug_Single", 350, HorizontalAlignment.Center)
                .AddBlank()
                .AddLine("Double Guy Lug:", Nothing, HorizontalAlignment.Left, 12, General.HTMLFontStyle.Regular)
                .AddImage("GuyLug_Double", 350, HorizontalAlignment.Center)
                .AddBlank()
                .AddLineMulti("There are several validation checks to make sure that the hardware attaching to the guy lug will fit. The hardware contained within the software is based upon the supplier 'Crosby', which is common supplier in the industry; however, there are many equivalent suppliers that may not have hardware with identical dimensions. This can create problems with regard to the validation checks, and so there are two options to overcome this issue:", Nothing, HorizontalAlignment.Left, 12, General.HTMLFontStyle.Regular, 105)
                .AddBlank()
                .AddLineMulti("1) On the Guy Lug Termination select 'Custom'. When this is selected no validation checks are performed", Nothing, HorizontalAlignment.Left, 12, General.HTMLFontStyle.Regular, 105)
                .AddBlank()
                .AddLineMulti("2) Check the 'Override' option which will allow the user to manually enter the hardware dimensions that will be used for the validation checks.", Nothing, HorizontalAlignment.Left, 12, General.HTMLFontStyle.Regular, 105)
                .AddBlank()


            End With

            ' The text built above becomes the body of the standard help page, together with the
            ' entries listed in UIEntries.
            Return HelpBuilder.Standard(UIEntries, "Guy Lug", "Guy Lug", "", "", HelpText.[With](), TOCLevel, HeaderTextHorizontalAlignment)

        End Get
    End Property

    ''' <summary>
    ''' Weight sums steel volumes in cubic inches, each scaled by 490/1728. The lug type comes from
    ''' EffGuyLugType() rather than GuyLugType, and OD is the riser outside diameter at this
    ''' elevation. Cheek example: OD 4, hole 2, thickness 0.5 and 3 guys give π/4·(16−4)·2·0.5 ≈
    ''' 9.425 in³ per lug. That times 490/1728 ≈ 2.67, and times 3 ≈ 8.02.
    ''' </summary>
    Public Overrides Property WeightValue As Double
        Get

            Dim OD As CommonUnit = Riser.Dims.FindOD(Elevation, 0).Inches
            If EffGuyLugType() = "Double" Then
                ' Two identical stiffening rings (top and bottom), each an annulus StiffDepth_Hs
                ' wide and StiffThk_Ts thick.
                Dim StiffRing_Bot As Double = 2 * (Pi / 4 * ((OD + 2 * StiffDepth_Hs) ^ 2 - OD ^ 2) * StiffThk_Ts * 490 / 1728)
                ' The lug plate height leaves out both ring thicknesses. Its length runs from the
                ' riser through the stiffener depth, the stiffener-to-hole distance and the
                ' radius, and the total is multiplied by the guys per set.
                Dim RoundPortion As Double = GuysPerSet * ((LugHt_H.Inches - 2 * StiffThk_Ts) * (StiffDepth_Hs + DistStiffToHole_Hl.Inches + Radius_R.Inches) * LugThk_Bt * 490 / 1728)
                Dim Cheeks As Double = GuysPerSet * (Pi / 4 * (CheekOD_Pd ^ 2 - HoleDia_Hd ^ 2) * 2 * CheekThk_Tp * 490 / 1728)
                Return StiffRing_Bot + RoundPortion + Cheeks
            Else
                ' The single lug's ring extends radially to the hole distance plus the radius and
                ' is StiffThk_Rt thick.
                Dim StiffRing_Bot As Double = (Pi / 4 * ((OD + 2 * (RadialDistToHole_A + Radius_R.Inches)) ^ 2 - OD ^ 2) * StiffThk_Rt * 490 / 1728)
                Dim SqrPortion As Double = GuysPerSet * ((DistTopToHole_D.Inches + Radius_R.Inches) * LugThk_Bt * (RadialDistToHole_A + Radius_R.Inches) * 490 / 1728)
                Dim Cheeks As Double = GuysPerSet * (Pi / 4 * (CheekOD_Pd ^ 2 - HoleDia_Hd ^ 2) * 2 * CheekThk_Tp * 490 / 1728)
                ' The top band is BandThk_Rt1 thick radially. Its height covers the radius, the
                ' top-to-hole distance, the ring thickness and two band extensions.
                Dim StiffRing_Top As Double = (Pi / 4 * ((OD + 2 * (BandThk_Rt1)) ^ 2 - OD ^ 2) * (Radius_R.Inches + DistTopToHole_D.Inches + StiffThk_Rt + 2 * BandExt_Rs) * 490 / 1728)
                Return StiffRing_Bot + SqrPortion + Cheeks + StiffRing_Top
            End If

        End Get
        Set(value As Double)
        End Set
    End Property

    Public Overrides Property Description As String
        Get
            ' The elevation is formatted by the project's elevation unit formatter after the fixed
            ' "GuyLug @ Elev " prefix.
            Return "GuyLug @ Elev " & PublicUnits.Unit.Elevation.Flex3.SendStrToForm(Elevation, True, False)
        End Get
        Set(value As String)
        End Set
    End Property

    Public Overrides Property COG As Double
        Get
            ' The centre of gravity is taken as the attachment elevation. Assignments are ignored.
            Return Elevation
        End Get
        Set(value As Double)
        End Set
    End Property

End Class
