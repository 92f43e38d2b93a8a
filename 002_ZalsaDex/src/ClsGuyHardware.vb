''' <summary>
''' Holds one guy's hardware choices: the adjuster at the dead-man end, the dead-man and stack
''' terminations, and the stack shackle. It turns these into dimensional data by asking the
''' turnbuckle, take-up, spelter, rope clip, shackle and thimble objects to fill themselves from the
''' size strings and the cable's diameter and type. Unless their override flags are set, adjuster
''' and shackle sizes are picked from the cable breaking strength and the guy settings found three
''' parents up. Setting Adj, StackTermination or an override flag starts that sizing. The calculated
''' properties pick which hardware to read from the current terminations and adjuster, and FileIO
''' loads or saves the choices and then maps "0" values to defaults.
''' </summary>
<Serializable>
Public Class ClsGuyHardware
    Inherits WPFNotificationsBase

    Private _adj As String
    Private _dmTermination As String
    Private _adjType As String
    Private _adjSize As String
    Private _stackTermination As String
    Private _ShackleSize As String
    ''' <summary>
    ''' Each hardware object is created once and refilled by its getter on every read, so callers
    ''' get the same instance holding data for the current inputs.
    ''' </summary>
    Private _Turnbuckle As New ClsTurnbuckle
    Private _TakeUp As New ClsTakeUp
    Private _Spelter As New ClsSpelter
    Private _RopeClips As New ClsRopeClip
    Private _Shackle As New ClsShackle
    Private _Thimble As New ClsThimble
    Private _overrideTurnbuckleSize As Boolean = False
    Private _overrideShackleSize As Boolean = False

    'Guy Hardware
    Public Property Adj As String
        Get
            Return _adj
        End Get
        Set(value As String)
            ' A "0" is replaced by the default; every assignment then reruns turnbuckle
            ' auto-sizing.
            If value = "0" Then value = "Turnbuckle"
            _adj = value
            AutoSizeTurnbuckle()
        End Set
    End Property
    Public Property DMTermination As String
        Get
            Return _dmTermination
        End Get
        Set(value As String)
            If value = "0" Then value = "Spelter"
            _dmTermination = value
        End Set
    End Property
    Public Property AdjType As String
        Get
            Return _adjType
        End Get
        Set(value As String)
            If value = "0" Then value = "Jaw-Jaw"
            _adjType = value
        End Set
    End Property
    Public Property AdjSize As String
        Get
            Return _adjSize
        End Get
        Set(value As String)
            _adjSize = value
            ' With a take-up adjuster the size must be a plain integer such as "96", or
            ' Convert.ToInt32 throws; a turnbuckle size like "2.75x24" would not parse. Parent
            ' must be set before this setter runs.
            If AdjType = "Take Up" Then TakeUp.Take_Up = Convert.ToInt32(value)
            RaisePropertyChanged("AdjSize")
            Parent.RaisePropertyChanged("DMHardwareBtn")
        End Set
    End Property
    Public ReadOnly Property SizeListTakeup As List(Of Object)
        Get
            Return ClsTakeUp.DropDownList
        End Get
    End Property
    Public ReadOnly Property SizeListTurnbuckle As List(Of Object)
        Get
            Return ClsTurnbuckle.DropDownList
        End Get
    End Property
    Public Property OverrideTurnbuckleSize As Boolean
        Get
            Return _overrideTurnbuckleSize
        End Get
        Set(value As Boolean)
            _overrideTurnbuckleSize = value
            AutoSizeTurnbuckle()
            RaisePropertyChanged("OverrideTurnbuckleSize")
        End Set
    End Property
    ''' <summary>
    ''' Nothing happens until the cable and the settings three levels up exist. With the override
    ''' on, the entered size is kept. A turnbuckle is sized from the cable's BS_lbs, and a take-up
    ''' always gets "96". Other Adj values keep the size but still refresh the button.
    ''' </summary>
    Public Sub AutoSizeTurnbuckle()
        If Parent?.Cable Is Nothing OrElse Parent?.Parent?.Parent?.Settings Is Nothing Then Exit Sub
        If OverrideTurnbuckleSize = False Then
            Dim GuyLoad = Parent.Cable.BS_lbs
            Dim settings = Parent.Parent.Parent.Settings
            Select Case Adj
                Case "Turnbuckle"
                    AdjSize = ClsTurnbuckle.CalculateAdjSize(GuyLoad, CType(settings, ClsSettings_Guy))
                Case "Take Up"
                    AdjSize = "96"
            End Select
            Parent.RaisePropertyChanged("DMHardwareBtn")
        End If
    End Sub

    'Stack Hardware
    Public Property StackTermination As String
        Get
            Return _stackTermination
        End Get
        Set(value As String)
            _stackTermination = value
            AutoSizeStackShackle()
            RaisePropertyChanged("StackTermination")
            RaisePropertyChanged("ShackleList")
            RaisePropertyChanged("ShackleSize")
        End Set
    End Property
    Public Property ShackleSize As String
        Get
            Return _ShackleSize
        End Get
        Set(value As String)
            If value Is Nothing Then Exit Property
            _ShackleSize = value
            RaisePropertyChanged("ShackleSize")
            Parent.RaisePropertyChanged("StackHardwareBtn")
        End Set
    End Property
    Public ReadOnly Property ShackleList As List(Of Object)
        Get
            Return ClsShackle.DropDownList
        End Get
    End Property
    Public Property OverrideShackleSize As Boolean
        Get
            Return _overrideShackleSize
        End Get
        Set(value As Boolean)
            _overrideShackleSize = value
            AutoSizeStackShackle()
            RaisePropertyChanged("OverrideShackleSize")
            RaisePropertyChanged("ShackleList")
        End Set
    End Property
    Public Sub AutoSizeStackShackle()
        If Parent?.Cable Is Nothing OrElse Parent?.Parent?.Parent?.Settings Is Nothing Then Exit Sub
        If OverrideShackleSize = False Then

            Dim GuyLoad = Parent.Cable.BS_lbs
            Dim settings = Parent.Parent.Parent.Settings
            Select Case StackTermination
                ' Spelter and Custom keep the current shackle size; only Rope Clips computes one
                ' from the breaking strength.
                Case "Spelter", "Custom"
                Case "Rope Clips"
                    ShackleSize = ClsShackle.CalculateShackleSize(GuyLoad, CType(settings, ClsSettings_Guy))
            End Select

            Parent.RaisePropertyChanged("StackHardwareBtn")
        End If
    End Sub

    Private ReadOnly Property WireType As String
        Get
            Dim cabletype As String

            ' The cable is Parent's when Parent is a ClsGuySet and Parent's parent's otherwise.
            ' With no parent, wire rope is assumed. Only "WIRE ROPE" and "STRUCTURAL WIRE ROPE"
            ' map to "rope"; every other type is "strand".
            If Parent?.GetType = GetType(ClsGuySet) Then
                cabletype = Parent.cable.cabletype
            Else
                If Parent Is Nothing Then
                    cabletype = "WIRE ROPE"
                Else
                    cabletype = Parent.Parent.Cable.CableType
                End If
            End If

            Select Case cabletype
                Case "WIRE ROPE", "STRUCTURAL WIRE ROPE"
                    Return "rope"
                Case Else
                    Return "strand"
            End Select
        End Get
    End Property
    Private ReadOnly Property GuyDia As Double
        Get
            ' Uses the same cable lookup as WireType, with 0 when there is no parent; assigning to
            ' GuyDia sets the getter's return value.
            If Parent?.GetType = GetType(ClsGuySet) Then
                GuyDia = Parent.cable.diameter_Inch
            Else
                If Parent Is Nothing Then
                    Return 0
                Else
                    GuyDia = Parent.parent.cable.Diameter_Inch
                End If

            End If
        End Get
    End Property
    Public Property MaxLoad As Double

    'Hardware Data
    Public ReadOnly Property Turnbuckle As ClsTurnbuckle
        Get
            ' Uppercasing writes back through the AdjSize setter, so each read raises
            ' notifications and, with a take-up adjuster, reassigns Take_Up. Example: "2.75x24"
            ' becomes "2.75X24" and splits into a diameter of 2.75 and a length of 24.
            AdjSize = UCase(AdjSize)
            Dim strTemp() = AdjSize.Split("X")
            Dim Dia As Double = Convert.ToDouble(Val(strTemp(0)))
            ' "0", a non-positive diameter or a size with no X returns Nothing. After the X an
            ' integer length is needed.
            If AdjSize <> "0" And Dia > 0 AndAlso strTemp.Length > 1 Then
                Dim Len = Convert.ToInt32(strTemp(1))
                _Turnbuckle.GetTurnbuckleData(Dia, Len)
                Return _Turnbuckle
            Else
                Return Nothing
            End If
        End Get
    End Property

    Public ReadOnly Property TakeUp As ClsTakeUp
        Get
            _TakeUp.GetTakeUpData(GuyDia, AdjSize, WireType)

            Return _TakeUp
        End Get
    End Property

    Public ReadOnly Property Spelter As ClsSpelter
        Get
            _Spelter.GetSpelterData(GuyDia, WireType)

            Return _Spelter
        End Get
    End Property

    Public ReadOnly Property RopeClips As ClsRopeClip
        Get
            _RopeClips.GetRopeClipsData(GuyDia)

            Return _RopeClips
        End Get
    End Property

    Public ReadOnly Property Shackle As ClsShackle
        Get
            Dim strType = "G-215/S-215"
            Dim dblSize As Double
            ' ShackleSize is split at its first space into type and size. "G-213/S-213 25" gives
            ' type "G-213/S-213" and size 25. With no space, the type stays "G-215/S-215" and the
            ' size stays 0.
            For i = 1 To ShackleSize.Length
                Dim strXXX = Mid(ShackleSize, i, 1)

                If strXXX = " " Then
                    strType = Mid(ShackleSize, 1, i - 1)
                    dblSize = Val(Mid(ShackleSize, i + 1, ShackleSize.Length - i))
                    Exit For
                End If
            Next
            _Shackle.GetShackleData(dblSize, strType)

            Return _Shackle
        End Get
    End Property

    Public ReadOnly Property Thimble As ClsThimble
        Get
            _Thimble.GetThimbleData(GuyDia, "G-414")

            Return _Thimble
        End Get
    End Property

    'Calc'ed Parameters
    Public ReadOnly Property GuyLug_PinDia As Double
        Get
            If StackTermination = "Rope Clips" Then
                Return Shackle.Pin_size
            Else
                Return Spelter.D_Pin_Dia
            End If
        End Get
    End Property
    Public ReadOnly Property DM_PinDia As Double
        Get
            If DMTermination = "Rope Clips" OrElse Adj = "Turnbuckle" Then
                ' Turnbuckle is Nothing when the size is "0" or has no X, so 0 is returned then.
                Return If(Turnbuckle?.OO_Pin_Dia, 0)
            Else
                Return TakeUp.D_Pin_Dia
            End If
        End Get
    End Property
    Public ReadOnly Property DM_JawWidth As Double
        Get
            If DMTermination = "Rope Clips" OrElse Adj = "Turnbuckle" Then
                Return Turnbuckle.B_Jaw_Width
            Else
                Return TakeUp.H_Jaw_Spacing
            End If
        End Get
    End Property
    Public ReadOnly Property DM_Jawdepth As Double
        Get
            If DMTermination = "Rope Clips" OrElse Adj = "Turnbuckle" Then
                Return Turnbuckle.G_Jaw_Depth
            Else
                Return TakeUp.R_Jaw_Depth
            End If
        End Get
    End Property
    Public ReadOnly Property DM_NumClips As Double
        Get
            ' Rope clip values count only when the dead-man termination is Rope Clips; otherwise
            ' they are 0. The clips are always sized from the guy diameter.
            Return If(DMTermination = "Rope Clips", RopeClips.Num_Clips, 0)
        End Get
    End Property
    Public ReadOnly Property DM_Turnback As Double
        Get
            Return If(DMTermination = "Rope Clips" AndAlso RopeClips IsNot Nothing, RopeClips.Rope_Turnback, 0)
        End Get
    End Property
    Public ReadOnly Property DM_Torque As Double
        Get
            Return If(DMTermination = "Rope Clips", RopeClips.Torque, 0)
        End Get
    End Property
    ''' <summary>
    ''' These stack-side values read the same RopeClips object as the dead-man ones, gated on
    ''' StackTermination instead.
    ''' </summary>
    Public ReadOnly Property NumClips As Double
        Get
            Return If(StackTermination = "Rope Clips", RopeClips.Num_Clips, 0)
        End Get
    End Property
    Public ReadOnly Property Turnback As Double
        Get
            Return If(StackTermination = "Rope Clips", RopeClips.Rope_Turnback, 0)
        End Get
    End Property
    Public ReadOnly Property Torque As Double
        Get
            Return If(StackTermination = "Rope Clips", RopeClips.Torque, 0)
        End Get
    End Property

    'Input Values
    Public ReadOnly Property GuyLug_ModelNo As String
        Get
            ' The shackle capacity is divided by 2000 before " ton" is appended, so 50000 reads as
            ' 25 ton. Any termination other than Rope Clips reports a fixed model text.
            Return If(StackTermination = "Rope Clips", Shackle.Model & " " & (Shackle.Capacity / 2000).ToString & " ton", "G416/S416")
        End Get
    End Property
    Public ReadOnly Property GuyLug_JawWidth As Double
        Get
            Return If(StackTermination = "Rope Clips", Shackle.Jaw_Width, Spelter.C_Jaw_Width)
        End Get
    End Property

    Public ReadOnly Property GuyLug_JawDepth As Double
        Get
            Return If(StackTermination = "Rope Clips", Shackle.Inside_Depth, Spelter.L_Jaw_Depth)
        End Get
    End Property

    Public ReadOnly Property Adj_Capacity As Double
        Get
            Return If(Adj = "Turnbuckle", Turnbuckle.Work_Load, TakeUp.Capacity)
        End Get
    End Property
    ''' <summary>
    ''' Rope clips use the turnbuckle half length for the chosen end type, with Jaw-Eye or else
    ''' Jaw-Jaw. Spelter always uses the Jaw-Eye length. Only "Not Applicable" with a take-up uses
    ''' the take-up length; every other case is 0.
    ''' </summary>
    Public ReadOnly Property Adj_HalfLen As Double
        Get
            'Check Termination
            If DMTermination = "Rope Clips" Then
                If AdjType = "Jaw-Eye" Then
                    Return If(Turnbuckle IsNot Nothing, Turnbuckle.Half_Len_JawEye, 0)
                Else
                    Return If(Turnbuckle IsNot Nothing, Turnbuckle.Half_Len_JawJaw, 0)
                End If
            ElseIf DMTermination = "Spelter" Then
                Return If(Turnbuckle IsNot Nothing, Turnbuckle.Half_Len_JawEye, 0)
            ElseIf DMTermination = "Not Applicable" And Adj = "Take Up" Then
                Return If(TakeUp IsNot Nothing, TakeUp.Half_Len, 0)
            Else
                Return 0
            End If
        End Get
    End Property

    Public Sub New()
        ' No Parent exists yet, so the auto-sizing called by these setters exits at once and the
        ' sizes stay unset.
        StackTermination = "Spelter"
        DMTermination = "Rope Clips"
        Adj = "Turnbuckle"
        AdjType = "Jaw-Jaw"
    End Sub
    Overrides Sub FileIO(prefix As String)
        ' Each override flag is handled before the size it guards. Any auto-sizing set off by the
        ' flag's setter is then replaced by the stored size.
        ValretroFileIO.LineIO(prefix & "_GuyHardware_GuyTerm", StackTermination, "Spelter")
        ValretroFileIO.LineIO(prefix & "_GuyHardware_ShackleSize_Override", OverrideShackleSize, True)
        ValretroFileIO.LineIO(prefix & "_GuyHardware_ShackleSize", ShackleSize, "G-213/S-213 25")
        ValretroFileIO.LineIO(prefix & "_GuyHardware_Adj", Adj, "Turnbuckle")
        ValretroFileIO.LineIO(prefix & "_GuyHardware_EndTerm", DMTermination, "Rope Clips")
        ValretroFileIO.LineIO(prefix & "_GuyHardware_AdjSize_Override", OverrideTurnbuckleSize, True)
        ValretroFileIO.LineIO(prefix & "_GuyHardware_AdjSize", AdjSize, "2.75x24")
        ValretroFileIO.LineIO(prefix & "_GuyHardware_AdjType", AdjType, "Jaw-Jaw")

        ' Values that came back as "0" get defaults. A size of "0" turns its override off, which
        ' lets auto-sizing choose a size once a parent and settings exist.
        If StackTermination = "0" Then StackTermination = "Spelter"
        If Adj = "0" Then Adj = "Turnbuckle"
        If AdjType = "0" Then AdjType = "Jaw-Jaw"
        If AdjSize = "0" Then OverrideTurnbuckleSize = False
        If ShackleSize = "0" Then OverrideShackleSize = False

    End Sub
End Class
