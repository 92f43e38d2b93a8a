' Holds the dimensions of the cylinder a lug attaches to, plus an optional reinforcement pad, as
' unit-aware entries owned by this object. The constructors load defaults while validation is
' switched off. Validate then checks the entries against each other and, for the fit checks,
' against the enclosing lug found through Parents. IsRoundAttachment picks which pad dimensions
' are shown, listed, saved and described. Teff and Reff build derived lengths from the current
' cylinder and pad values.
Option Explicit On
Option Infer Off

Imports ZalsaDex
Imports ZalsaDex.Units
Imports ZalsaDex.HelpBuilders
Imports System.ComponentModel

<Serializable>
Public Class ClsAttachCylinder
    Inherits WPFNotificationsBase
    Implements IUserInput


#Region "Constructors"

    ''' <summary>
    ''' Validate returns at once while DisableValidation is set, so the defaults are loaded without
    ''' any check seeing a half-set object, such as a new Tcyl compared against an old Dcyl.
    ''' </summary>
    Public Sub New()

        DisableValidation = True
        DefaultValues()
        DisableValidation = False

    End Sub

    ''' <summary>
    ''' Both layout flags are stored before the defaults are loaded and before validation is
    ''' re-enabled. The visibility rules and the first Validate call therefore see the chosen
    ''' layout.
    ''' </summary>
    Public Sub New(_ShowRepad As Boolean, _IsRoundAttachment As Boolean)

        DisableValidation = True
        ShowRepad = _ShowRepad
        IsRoundAttachment = _IsRoundAttachment
        DefaultValues()
        DisableValidation = False

    End Sub

#End Region 'Constructors

#Region "UserInput"

    Public Property Dcyl As New Length(Me, Html.Subscript("D", "cyl"), "Cylinder Outer Diameter", "Enter the outer diameter of the cylinder. Please refer to the key diagram for a graphical representation.", , NameOf(Dcyl))

    Private ReadOnly TT_Tcyl As String = "Enter the thickness of the cylinder. Please refer to the key diagram for a graphical representation."
    ''' <summary>
    ''' Under the Demo license level the entry is disabled. On every read, the get override writes
    ''' 0.125 back into NativeValue, so any typed or loaded value is replaced by 0.125.
    ''' </summary>
    Public Property Tcyl As New Length(Me, Html.Subscript("T", "cyl"), "Cylinder Thickness", TT_Tcyl, , NameOf(Tcyl)) With {.SetEnable = Function(x As ClsAttachCylinder) SecurityLibrary.LicenseLevel <> "Demo",
                                        .BaseOverrideGet = Function(x As ClsAttachCylinder)
                                                               If SecurityLibrary.LicenseLevel = "Demo" Then x.Tcyl.NativeValue = 0.125 ' If Demo Then Force to Restricted value
                                                               Return x.Tcyl.NativeValue
                                                           End Function
                                        }

    ''' <summary>
    ''' ShowRepad gates the IsRepad toggle, Rt, Rwld and the pad checks in Validate. The visibility
    ''' of Rw, Rl and RadialWidth depends only on IsRepad and IsRoundAttachment.
    ''' </summary>
    Public Property ShowRepad As Boolean = True

    Public Property IsRepad As New Units.Boolean(Me, "IsPad", "Is Repad Included", NameOf(IsRepad), NameOf(IsRepad)) With {.SetVisibility = Function(x As ClsAttachCylinder) x.ShowRepad}

    ' If this value is true, the repad will have a fixed radial width. Otherwise it will have a fixed length along the cylinder axis.
    Public Property IsRoundAttachment As Boolean = False

    Const TT_Rt As String = "Enter the thickness of the reinforcement pad (Repad).  The Repad serves to reduce the local stress that the lug exerts on the cylinder to which it is attached.  Please refer to the key diagram for a graphical representation of the repad"
    Public Property Rt As New Length(Me, Html.Subscript("R", "t"), "Repad Thickness", TT_Rt, , NameOf(Rt)) With {.SetVisibility = Function(x As ClsAttachCylinder) x.ShowRepad And x.IsRepad}

    Const TT_Rw As String = "Enter the circumferential width of the reinforcement pad (Repad).  The Repad serves to reduce the local stress that the lug exerts on the cylinder to which it Is attached.  Please refer to the key diagram for a graphical representation of the repad"
    ''' <summary>
    ''' Rw and Rl belong to the axial layout; in the round layout RadialWidth replaces both.
    ''' </summary>
    Public Property Rw As New Length(Me, Html.Subscript("R", "w"), "Repad Width Circumference", TT_Rw, , NameOf(Rw)) With {.SetVisibility = Function(x As ClsAttachCylinder) x.IsRepad And Not x.IsRoundAttachment}

    Const TT_RadialWidth As String = "Enter the radial width of the reinforcement pad (Repad). The Repad serves to reduce the local stress that the lug exerts on the cylinder to which it Is attached.  Please refer to the key diagram for a graphical representation of the repad."
    Public Property RadialWidth As New Length(Me, Html.Subscript("R", "w"), "Repad Radial Width", TT_RadialWidth, , NameOf(RadialWidth)) With {.SetVisibility = Function(x As ClsAttachCylinder) x.IsRepad And x.IsRoundAttachment}

    Const TT_Rl As String = "Enter the longitudinal length of the reinforcement pad (Repad).  The Repad serves to reduce the local stress that the lug exerts on the cylinder to which it Is attached.  Please refer to the key diagram for a graphical representation of the repad"
    Public Property Rl As New Length(Me, Html.Subscript("R", "l"), "Repad Length Along Cylinder", TT_Rl, , NameOf(Rl)) With {.SetVisibility = Function(x As ClsAttachCylinder) x.IsRepad And Not x.IsRoundAttachment}

    Const TT_Rwld As String = "Enter the size of the fillet weld attaching the reinforcement pad (Repad) to the cylinder. The Repad serves to reduce the local stress that the lug exerts on the cylinder to which it Is attached.  Please refer to the key diagram for a graphical representation of the repad"
    Public Property Rwld As New Length(Me, Html.Subscript("R", "wld"), "Repad Fillet Weld Size", TT_Rwld, , NameOf(Rwld)) With {.SetVisibility = Function(x As ClsAttachCylinder) x.ShowRepad And x.IsRepad}

    Public ReadOnly Property Description As String
        Get
            Dim Output As String
            ' The result is "None" only when both values are zero or negative; if only one is, the
            ' full text is still built.
            If Dcyl.Inches <= 0 AndAlso Tcyl.Inches <= 0 Then
                Output = "None" 'If the outer diameter and the thickness are 0 then the code will not proceed.
            Else
                If IsRoundAttachment Then
                    ' In the round layout the pad width and thickness are formatted from inches
                    ' through In_mm_Flex, not from the entries' own display strings.
                    Output = Dcyl.DisplayValueFormatted & " OD x " & Tcyl.DisplayValueFormatted & " Thk " & If(IsRepad, Environment.NewLine & "Repad: " & PublicUnits.Unit.Length.In_mm_Flex.SendStrToForm(RadialWidth.Inches.Value, False) & " Wide x " & PublicUnits.Unit.Length.In_mm_Flex.SendStrToForm(Rt.Inches.Value, False) & " Thk", "")
                Else
                    ' The axial pad reads as length x width x thickness, with the thickness left
                    ' unlabeled.
                    Output = Dcyl.DisplayValueFormatted & " OD x " & Tcyl.DisplayValueFormatted & " Thk " & If(IsRepad, Environment.NewLine & "Repad: " & Rl.DisplayValueFormatted & " x " & Rw.DisplayValueFormatted & " x " & PublicUnits.Unit.Length.In_mm_Flex.SendStrToForm(Rt.Inches.Value, False), "")
                End If
            End If

            Return Output
        End Get
    End Property

    ''' <summary>
    ''' This array is what Help passes to HelpBuilder.Standard, so its order is also the help order.
    ''' The round layout lists six entries and the axial layout seven.
    ''' </summary>
    Public ReadOnly Property UserInput As IEnumerable(Of IEntry) Implements IUserInput.UserInput
        Get
            If IsRoundAttachment Then
                Return {Dcyl, Tcyl, IsRepad, RadialWidth, Rt, Rwld}
            Else
                Return {Dcyl, Tcyl, IsRepad, Rw, Rl, Rt, Rwld}
            End If
        End Get
    End Property

    Public Overridable ReadOnly Property Help(Optional TOCLevel As Integer = 0, Optional HeaderTextHorizontalAlignment As System.Windows.HorizontalAlignment = System.Windows.HorizontalAlignment.Center) As ClsOutput_Collection Implements IUserInput.Help
        Get
            Return HelpBuilder.Standard(UserInput, "Cylinder Attachment", "Cylinder Attachment", "", "", Nothing, TOCLevel, HeaderTextHorizontalAlignment)
        End Get
    End Property

    ''' <summary>
    ''' Used by the fit messages and by the axial branch of Validate to read the lug's sizes.
    ''' </summary>
    Private Function Lug() As LugBase
        Return Parents.GetParent(Of LugBase)(Me)
    End Function

    Public ReadOnly Property ErrorLugFitOnRepadLength As String
        Get
            Dim Results As String
            If Parent IsNot Nothing Then
                ' The type test is exact equality, not a subtype test. Any other parent type, or
                ' no ILugBase parent at all, yields an empty string.
                If Parents.GetParent(Of ILugBase)(Me)?.GetType = GetType(ClsConfig_CylTran) Then
                    Results = $"The Stiffener Width (Ws) ({Lug.Ws.DisplayValueFormatted}) is too large to fit on the Repad Length ({Rl.DisplayValueFormatted}). Resolve by one or more of the following:  1) Increase Repad Length ({Lug.Rl}), 2) Decrease stiffener width ({Lug.Ws})."
                Else
                    Results = ""
                End If
            Else
                ' Without any Parent the text is generic and quotes no sizes.
                Results = "The Lug is too large to fit on the repad length."
            End If

            Return Results
        End Get
    End Property

    Private ReadOnly Property Ws As Length
        Get
            Return Parent.Ws.CopyTo(Me)
        End Get
    End Property

    Public ReadOnly Property ErrorLugFitOnRepadWidth As String
        Get
            Dim Results As String
            If Parent IsNot Nothing Then
                If Parents.GetParent(Of ILugBase)(Me)?.GetType = GetType(ClsConfig_CylTran) Then
                    ' The terms listed in the message are the parts summed into
                    ' WidthAcrossCylAxis; that total is formatted with In_mm.
                    Results = $"The Lug Length ({Lug.W1}+2•{Lug.Ts}+2•{Lug.Twa} = ({PublicUnits.Unit.Length.In_mm.SendStrToForm(Lug.WidthAcrossCylAxis, True)}) is too long to fit on the Repad Width ({Rw.DisplayValueFormatted}). Resolve by one or more of the following:  1) Increase Repad Width ({Lug.Rw}), 2) Decrease lug width ({Lug.W1}), 3) Decrease Stiffener Thickness if applicable ({Lug.Ts}), 4) Decrease weld size ({Lug.Twa})."
                Else
                    Results = ""
                End If
            Else
                Results = "The Lug is too large to fit on the repad length."
            End If

            Return Results
        End Get
    End Property

#End Region 'UserInput

#Region "Validate"

    Public Overrides Sub Validate()

        ' The flag is set for the whole run, so any validation triggered while it runs, for
        ' example by RaisePropertyChangedAll, returns immediately. It is cleared again only at the
        ' end.
        If DisableValidation = True Then Exit Sub
        DisableValidation = True
        ClearErrorsAll()
        Header = "Cylinder Attachment"

        ' R cyl _________________________________________________________________
        If Dcyl.Inches.IsZero(0.01) Then Dcyl.Inches.ValueMeets(">", 0) Else Dcyl.Inches.ValueMeets(">", 2 * Tcyl.Inches.Value)

        ' tcyl thickness of cylinder____________________________________________
        If Tcyl.Inches.IsZero(0.01) Then Tcyl.Inches.ValueMeets(">", 0) Else Tcyl.Inches.ValueMeets("<", Dcyl.Inches.Value * 0.5)

        ' Rw and Rl Width and Length for repad__________________________________
        If ShowRepad And IsRepad Then

            ' Rt Repad Thickness
            If Rt.Inches.IsZero(0.01) Then Rt.Inches.ValueMeets(">", 0) Else Rt.Inches.ValueMeets(">=", Rwld.Inches.Value)

            'Rwld
            If Rwld.Inches.IsZero(0.01) Then Rwld.Inches.ValueMeets(">", 0) Else Rwld.Inches.ValueMeets("<=", Rt.Inches.Value)

            ' Only the pad dimensions of the active layout are checked; the other layout's fields
            ' are left unchecked.
            Select Case IsRoundAttachment

                Case True

                    ' With no parent, ParentDt is 0 and the bound becomes half the outer diameter.
                    ' For example, Dcyl 36 and Dt 4 give (36 − 4) × 0.5 = 16 in; with no parent it
                    ' is 18 in.
                    Dim ParentDt As Object = If(Parent IsNot Nothing, Parent.Dt.Inches.Value, 0)
                    RadialWidth.Inches.AcceptableRange(0, (Dcyl.Inches.Value - ParentDt) * 0.5, 1, (Dcyl.Inches.Value - ParentDt) * 0.5, ">", "<=", ">=", "<=", True)

                Case Else

                    ' The first bound pair is 0 to Dcyl and the second is up to 90% of Dcyl, so
                    ' Dcyl 36 gives 36 and 32.4 in.
                    Rw.Inches.AcceptableRange(0, Dcyl.Inches.Value, 1, Dcyl.Inches.Value * 0.9, ">=", "<=", ">=", "<=", True)
                    Rl.Inches.ValueMeets(">", 0)
                    ' The pad must cover the lug's footprint: Rl at least LengthAlongCylAxis, and
                    ' Rw strictly greater than WidthAcrossCylAxis. Both sizes are read through
                    ' Lug.
                    Rl.Inches.ValueMeets(">=", Lug.LengthAlongCylAxis)
                    Rw.Inches.ValueMeets(">", Lug.WidthAcrossCylAxis)

            End Select

        End If

        ' Do the validation check____________________
        Me.RaisePropertyChangedAll()
        ' Validation is re-enabled only after the change notifications have been raised, so they
        ' cannot re-enter Validate.
        DisableValidation = False

    End Sub

#End Region 'Validate

#Region "Methods"

    ''' <summary>
    ''' The pad fields of both layouts are filled whatever IsRoundAttachment is, so a later layout
    ''' switch still finds values in place.
    ''' </summary>
    Private Sub DefaultValues()

        IsRepad.Value = False 'AttachCyl.IsRepad. Repad is not automatically used. The user will decide to use the repad or not.
        Rw.Inches.Value = 24 'AttachCyl.Rw default value
        Rl.Inches.Value = 24 'AttachCyl.Rl default value 
        Rt.Inches.Value = 0.25
        RadialWidth.Inches.Value = 3
        Rwld.Inches.Value = 0.25 / 4 * 3 ' default repad to cylinder weld size. This is the size of the fillet weld that attaches the repad to the cylinder. The size of the weld is 3/16 inch for a 1/4 inch thick repad.
        Tcyl.Inches.Value = 0.25
        Dcyl.Inches.Value = 36


    End Sub

    ''' <summary>
    ''' Each key is the incoming prefix plus "AttachCyl." plus the property name. Only the active
    ''' layout's pad keys are handled, so IsRoundAttachment must already be set, as the constructor
    ''' does, before FileIO runs.
    ''' </summary>
    Public Overrides Sub FileIO(prefix As String)

        prefix &= "AttachCyl."
        IsRepad.All.LineIO(prefix & NameOf(IsRepad), False)
        Dcyl.Inches.LineIO(prefix & NameOf(Dcyl), 36) ' Default 
        Tcyl.Inches.LineIO(prefix & NameOf(Tcyl), 0.25) ' Default 
        Rt.Inches.LineIO(prefix & NameOf(Rt), 0.25) ' Default 
        If IsRoundAttachment Then
            RadialWidth.Inches.LineIO(prefix & NameOf(RadialWidth), 3) ' Default 
        Else
            Rw.Inches.LineIO(prefix & NameOf(Rw), 12) ' Default 
            Rl.Inches.LineIO(prefix & NameOf(Rl), 12) ' Default 
        End If
        Rwld.Inches.LineIO(prefix & NameOf(Rwld), 0.25) ' Default 

    End Sub

    Public ReadOnly Property Teff As Length
        Get
            ' A new Length is built on every read from the current values, and nothing is stored
            ' back. For example, Rt 0.25 and Tcyl 0.25 give √(0.0625 + 0.0625) ≈ 0.354 in; without
            ' a pad the result is Tcyl alone.
            If IsRepad Then
                Return New Length(Me, Html.Subscript("T", "eff"), $"Effective Thickness: ({Rt.Squared}+{Tcyl.Squared}){SquareRoot("")}", , , NameOf(Teff)) With {.SetDefaultValue = Length.From.Inches((Rt.Inches ^ 2 + Tcyl.Inches ^ 2) ^ 0.5)} ' (Reinforcement/Repad Thickness^2+Cylinder Thickness ^ 2) ^ (1/2), If ReinfPad is used.
            Else
                Return New Length(Me, Html.Subscript("T", "eff"), $"Effective Thickness: {Tcyl}", , , NameOf(Teff)) With {.SetDefaultValue = Length.From.Inches(Tcyl.Inches)}
            End If
        End Get
    End Property

    Public ReadOnly Property Reff As Length
        Get
            If IsRepad Then
                ' The pad thickness is added to the outer radius: Dcyl 36 with Rt 0.25 gives 18.25
                ' in, or 18 in without a pad.
                Return New Length(Me, Html.Subscript("R", "eff"), $"Effective Radius: {Dcyl}/2+{Rt}", , , NameOf(Reff)) With {.SetDefaultValue = Length.From.Inches(Dcyl.Inches / 2 + Rt.Inches)}
            Else
                Return New Length(Me, Html.Subscript("R", "eff"), $"Effective Radius: {Dcyl}/2", , , NameOf(Reff)) With {.SetDefaultValue = Length.From.Inches(Dcyl.Inches / 2)}
            End If
        End Get
    End Property

#End Region 'Methods

End Class
