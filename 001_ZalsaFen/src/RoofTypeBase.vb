' Base class for roof types that holds the transverse-frame inputs (a frames flag, a frame count
' and a solidity ratio), lists them as UI entries, validates them and reads or writes them under a
' prefixed key. The count and ratio are shown only while the flag is in effect. The flag is shown
' and counted only when TransverseFramesAllowed is true and the building type is Open or Partially
' Enclosed. UC builds one input control for each unit system on first use.
Imports ZalsaDex

<Serializable()>
Public MustInherit Class RoofTypeBase
    Inherits WPFNotificationsBase
    Implements IRoofBase

    ''' <summary>
    ''' While false, the frames flag stays hidden and reads False no matter what was checked.
    ''' </summary>
    Public TransverseFramesAllowed As Boolean = False

    ''' <summary>
    ''' The effective value is the stored NativeValue only when frames are allowed and the building
    ''' is Open or Partially Enclosed. For example, an Enclosed building reads False even with the
    ''' box checked.
    ''' </summary>
    Public Property Transverse_Frames As New Units.Boolean(Me, "Frames", "Include Transverse Frames", "", "Transverse_Frames") With {
                .SetVisibility = Function() (TransverseFramesAllowed AndAlso ASCE?.Standard?.Building?.BuildingType.In({"Open", "Partially Enclosed"})) = True,
                .BaseOverrideGet = Function() (TransverseFramesAllowed AndAlso ASCE?.Standard?.Building?.BuildingType.In({"Open", "Partially Enclosed"})) AndAlso Transverse_Frames.NativeValue,
                .SetToolTip = Function() $"{Ref.Standard} {Ref.Ch28.TransverseFrames.Section} indicates that for Open or Partially Enclosed buildings with, transverse frames that a force in longitudinal direction (Along Ridge) must be considered.  By checking the 'Frames' box it is an indication that the transverse frames are included and the pressure and force per {Ref.Ch28.TransverseFrames.Section} will be included in the output.  Uncheck the 'Frames' option will not include this check."
            } Implements IRoofBase.Transverse_Frames
    Public Property Num_Frames As New Units.Integer(Me, "n", "Number of Frames", "Enter the number of transverse frames, but not less than 3 frames.", PublicConst.Sign.PositiveOnly, "Num_Frames") With {
                .SetVisibility = Function() Transverse_Frames} Implements IRoofBase.Num_Frames
    Public Property Solidity_Ratio As New Units.Dimensionless(Me, "e", "Solidity Ratio", "Enter the solidity ratio of the end frame.  Take the ratio of the area of Solid divided by the total gross area of the end wall.  The value is entered as a decimal, for example a 25% value is entered as 0.25.", PublicConst.Sign.PositiveOnly, "Solidity_Ratio") With {
                .SetVisibility = Function() Transverse_Frames
            } Implements IRoofBase.Solidity_Ratio

    ''' <summary>
    ''' Not serialized, so after deserialization this is Nothing and UC rebuilds the control.
    ''' </summary>
    <NonSerialized>
    Private _UserControlEnglish As UCUserInput

    <NonSerialized>
    Private _UserControlMetric As UCUserInput

    ''' <summary>
    ''' Any value of GlobalVars.UnitsGlobal other than "ENGLISH" gets the metric instance. Each
    ''' instance is reused until the object is deserialized again.
    ''' </summary>
    Public ReadOnly Property UC As UCUserInput Implements IRoofBase.UC
        Get
            If GlobalVars.UnitsGlobal = "ENGLISH" Then
                If _UserControlEnglish Is Nothing Then _UserControlEnglish = New UCUserInput(Me, "Parameters", "Description", "Value", "Units")
                Return _UserControlEnglish
            Else
                If _UserControlMetric Is Nothing Then _UserControlMetric = New UCUserInput(Me, "Parameters", "Description", "Value", "Units")
                Return _UserControlMetric
            End If
        End Get
    End Property

    ''' <summary>
    ''' Runs the checks only while frames are in effect: at least 3 frames and a ratio within 0 to
    ''' 1.
    ''' </summary>
    Protected Sub TransversFramesValidate()
        If Transverse_Frames Then
            Num_Frames.All.ValueMeets(">=", 3, "")
            Solidity_Ratio.Places3.AcceptableRange(0, 1, 0, 1)
        End If
    End Sub

    ''' <summary>
    ''' Lists the flag, then the count, then the ratio.
    ''' </summary>
    Protected ReadOnly Property UIEntriesTransFrames As IEnumerable(Of IEntry)
        Get
            Return New IEntry() {Transverse_Frames, Num_Frames, Solidity_Ratio}
        End Get
    End Property

    ''' <summary>
    ''' Keys are prefix plus "TransverseFrames." plus the field name. For example, prefix "Roof."
    ''' gives "Roof.TransverseFrames.n".
    ''' </summary>
    Public Sub FileIOTransverseFrames(prefix As String)
        prefix &= "TransverseFrames."
        Transverse_Frames.All.LineIO(prefix & "Transverse_Frames")
        Num_Frames.All.LineIO(prefix & "n", 3)
        Solidity_Ratio.Places3.LineIO(prefix & "e", 0.35)
    End Sub

End Class
