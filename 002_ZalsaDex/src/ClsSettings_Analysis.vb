' Holds one model's analysis settings: element length, installation temperature, wind direction
' increment, linear or non-linear choice, load step count, and a flag for leaving behind an extra
' input file. The constructor seeds defaults, and the Element_Size getter replaces non-positive
' values when it is read. FileIO passes each setting, with a fixed key and a fallback value, to
' ValretroFileIO.LineIO. The shared help strings need no instance, and the Help property assembles
' them into a ClsOutput_Collection report that explains every setting to the user.
Imports devDept.Eyeshot
Imports System.ComponentModel
Imports System.Windows
Imports System.Runtime.CompilerServices

''' <summary>
''' Marked Serializable so the runtime serializer includes the instance fields, which covers
''' _Element_Size and the hidden backing fields of the auto-implemented properties.
''' </summary>
<Serializable()> Public Class ClsSettings_Analysis
#Region "Properties"
    ''' <summary>
    ''' Stays at zero until something assigns it, and the getter treats zero or less as meaning no
    ''' usable value.
    ''' </summary>
    Private _Element_Size As Double
    Public Property Element_Size As Double
        Get
            ' Reading has a side effect: a stored 0 or a negative value such as -2 is overwritten
            ' with 10.0 and then returned, so a zero size never survives a read. NaN fails the <=
            ' 0 test and is returned unchanged.
            If _Element_Size <= 0 Then _Element_Size = 10.0
            Return _Element_Size
        End Get
        Set(ByVal value As Double)
            ' Accepts any value, including zero or negatives, and leaves the correction to the
            ' next Get.
            _Element_Size = value
        End Set
    End Property
    ''' <summary>
    ''' Defaults to 70 here and in FileIO. Per the help text, it is the base for thermal growth (hot
    ''' minus installation) and contraction (installation minus cold). No unit is enforced in this
    ''' class.
    ''' </summary>
    Public Property InstallationTemperature As Double
    ''' <summary>
    ''' Private, so only the constructor and FileIO in this class can touch it, and outside code
    ''' cannot read or set it.
    ''' </summary>
    Private Property Max_SR As Double
    ''' <summary>
    ''' A step in degrees. The help text describes sweeping 0 to 60 for symmetric deadmen, and 0 to
    ''' 350 in steps of 10 when the value is 10 and the deadmen are asymmetric.
    ''' </summary>
    Public Property DirectionAngleIncrement As Double
    Public Property Nonlinear As Boolean
    Public Property StaadPro As Boolean
    ''' <summary>
    ''' The number of increments for a non-linear run. Per the help text, with 10 steps each
    ''' increment carries one tenth of the load. Nothing here clamps it to a positive value.
    ''' </summary>
    Public Property LoadSteps As Integer
#End Region

#Region "Help"
    ''' <summary>
    ''' Shared, so a help view can show this text before any settings object exists. The Help
    ''' property below reads it as part of its report.
    ''' </summary>
    Public Shared ReadOnly Property HelpAnalysisType As String
        Get
            ' vbCrLf splits the text into lines, and the doubled quotes inside the literal print
            ' as ordinary quote marks.
            Return "Analysis Type to perform on the model that is currently entered into the application:" & vbCrLf & "Standard = Standard Full Analysis." & vbCrLf &
                "Lifting = Alternative Analysis for evaluating the lifting of the stack (You may or may not want to do a ""Lift Extraction"" first)"
        End Get
    End Property
    Public Shared ReadOnly Property HelpElemSize As String
        Get
            Return "The entire stack is broken up into short beams of the length specified here.  If you have a stack that is 100 m tall, and you enter a value of 2 m for the minimum element size, then the stack would be broken up into a minimum of 100/2 = 50 beam elements.  Since you may have other details or attachments at certain specific elements (i.e. nozzles, breach, piping, etc..) then nodes will be created at those points of interest as well, and so the stack may not be even 2 m increments throughout; however, there should be no beam that exceeds the value entered.  As typical value would be about 10 ft [3 m].  Decreasing the minimum size will increase the number of beam elements, which has two effects:  1) Can increase computation time, which is most relevant on a guy wire supported stack.  2) Increase length of output if number of elements is large."
        End Get
    End Property
    Public Shared ReadOnly Property HelpInstallTemp As String
        Get
            ' The paired Environment.NewLine calls leave a blank line between paragraphs.
            Return "Enter the ambient temperature that is expected at the time the stack is installed.  This is not always a known value, and so when in doubt a value of 70 Deg F [20 Deg C] is a reasonable estimate.  This temperature is used as the basis for calculating the thermal expansion of the stack." & Environment.NewLine & Environment.NewLine &
                   "In the cas eof a self supported stack, the thermal expansion is reported but is not really of any significant consequence in the stack stress analysis since nothing is resisting the thermal expansion.  The thermal expansion may be a concern for other aspects of your design, such as equipment which might be attached to the stack (Piping, platforms, etc..).  " & Environment.NewLine & Environment.NewLine &
                   "In the case of a guy wire supported stack, the thermal expansion can be very significant because the growth is resisted by the guy wires.  This growth can cause significant increases in stress in the guy wire, stack and foundation in the 'Hot' thermal case.  The expansion is calculated by considering the Hot Temperature - Installation Temperature.  In the case of a cold temperature, the thermal contraction is calculated by Installation Temperature - Cold Temperature."
        End Get
    End Property
    Public Shared ReadOnly Property HelpLoadSteps As String
        Get
            Return "In the case of a non-linear analysis, the load which is applied to the structure is applied in 'steps'.  For example, if the load steps are 10 then the load is divided by 10 and applied in increments.  After each load step, the deflection of the structure is recalculated.  This is the way in which the non-linear analysis is approximated.  Entering a larger number of load steps will result in a more accurate analysis, but it will increase the computation time.  The computation time becomes most significant when analyzing a guy wire supported stack.  A good value to use for a guyed stack is 10; however, this is generally conservative.  If the model is large and computation time is high, then a lower value could be used such as 3 to 5 to 'fine tune' the details of the stack design.  Then for the final analysis the load steps could be increased back to 10 to make sure it doesn't have any negative impact on the structure.  "
        End Get
    End Property
    Public Shared ReadOnly Property HelpLinear As String
        Get
            Return "A linear analysis of the structure will be performed.  This is to say that the load is applied directly to the stack and then the resulting stresses and deflections are calculated."
        End Get
    End Property
    Public Shared ReadOnly Property HelpNonLinear As String
        Get
            Return "A non-linear/P-Delta analysis of the structure will be performed.  This is accomplished by applying the load in 'steps' and then recalculating the deflection and stress after each incremental load step.  Refer to the help topic on load steps for more detail.  The non-linear analysis must be performed when analyzing a guy wire supported stack, because guyed stacks can be extremely non-linear in nature.  The non-linear analysis can also be performed with a self supported stack; however, it's generally not required unless there are special circumstances.  One such special situation is when a P-Delta analysis is desired.  This is an analysis performed of a flexible structure in which the designer is concerned that the offset of the weight from the center-line of the stack, is inducing secondary moments which must be considered.  The non-linear analysis is how the non-linear analysis would be performed.  The non-linear option can not be selected if lateral guide with gaps is specified."
        End Get
    End Property
    Public Shared ReadOnly Property HelpDirIncrement As String
        Get
            Return "In the case of a guy wire supported stack, the wind must be considered from many different directions in order to ensure that the 'worst' case direction is found.  If the guy wire deadmen are symmetrically located, then typically only a few angles need to be considered.  If the deadmen are symmetrical and 120 Deg apart, then typically 0, 30 and 60 degree angles are checked, and generally this will capture the worst case.  If the deadmen are not symmetric (Asymmetric), then the wind direction must be evaluated at many angles around the entire 360 degree circumference.  Generally it is recommended to check every 5 to 10 degrees to make sure the worst direction is found, and then it may be possible to relax the angles to a greater value.  The more angles that are checked (Smaller the direction increment) the longer the computation time. " & Environment.NewLine & Environment.NewLine &
                "If the deadmen are symmetric, the direction increment is varied from 0 to 60 Deg.  If the deadmen are asymmetric, then the direction increment is varied from 0 to 360.  For example, a direction increment of 10 for a asymmetric deaden would be 0, 10, 20, 30, 40, etc.. to 350."

        End Get
    End Property

    Public Shared ReadOnly Property HelpStaad As String
        Get
            Return "Leave behind the StaadPro input file.  This is intended to provide jsut a basic model of the stack, not a comprehensive model that is 100% accurate and consistent with ValretroStack.  We do try to reflect all loads and data entered in the ValretroStack file; however, there are many variables and it may not match exactly, and the results could have differences also.  The main intent is to allow the user to determine a natural frequency outside of ValretroStack, so that if a more complicated situation exists that can not be modelled directly in ValretroStack then StaadPro can be utilized. "
        End Get
    End Property
    ''' <summary>
    ''' No property in this class corresponds to this help topic. Help still includes it as the last
    ''' section.
    ''' </summary>
    Public Shared ReadOnly Property HelpHideWarnings As String
        Get
            Return "Hide any warnings for this model.  Warnings are 'Recommendations' for best practice, but the user may choose to reject one or more warnings.  Clicking this option will hide them so that only errors (if applicable) would be visible."
        End Get
    End Property
    ''' <summary>
    ''' Builds a new report on every read. The top header uses TOCLevel and each subsection uses
    ''' TOCLevel + 1, so a TOCLevel of 2 puts the subsections at 3. HeaderTextHorizontalAlignment
    ''' affects only the top header, and every subsection header is always centered.
    ''' </summary>
    Public Shared ReadOnly Property Help(Optional ByVal TOCLevel As Integer = 0, Optional ByVal HeaderTextHorizontalAlignment As HorizontalAlignment = HorizontalAlignment.Center) As ClsOutput_Collection
        Get
            Dim ReportInfo As New ClsOutput_Collection
            With ReportInfo
                'Appears first
                .AddHdr(TOCLevel, "Analysis Settings", "Analysis Settings Help", "", "NEUTRAL", HeaderTextHorizontalAlignment, Nothing, 12, General.HTMLFontStyle.Bold)
                ' Each section follows the same pattern of a blank entry, a header, then a
                ' paragraph, so a new topic should keep that order to match the spacing of the
                ' others.
                .AddBlank()
                ' Every paragraph in this report passes the same trailing argument of 105 and left
                ' alignment at size 12.
                .AddLineMulti("These are the settings when are used to control the analysis.", Nothing, HorizontalAlignment.Left, 12, General.HTMLFontStyle.Regular, 105)

                .AddBlank()
                .AddHdr(TOCLevel + 1, "Analysis Type", "Analysis Type", "", "NEUTRAL", HorizontalAlignment.Center, Nothing, 12, General.HTMLFontStyle.Bold)
                .AddLineMulti(ClsSettings_Analysis.HelpAnalysisType, Nothing, HorizontalAlignment.Left, 12, General.HTMLFontStyle.Regular, 105)

                .AddBlank()
                .AddHdr(TOCLevel + 1, "Minimum Element Size", "Minimum Element Size", "", "NEUTRAL", HorizontalAlignment.Center, Nothing, 12, General.HTMLFontStyle.Bold)
                .AddLineMulti(ClsSettings_Analysis.HelpElemSize, Nothing, HorizontalAlignment.Left, 12, General.HTMLFontStyle.Regular, 105)

                .AddBlank()
                .AddHdr(TOCLevel + 1, "Installation Temperature", "Installation Temperature", "", "NEUTRAL", HorizontalAlignment.Center, Nothing, 12, General.HTMLFontStyle.Bold)
                .AddLineMulti(ClsSettings_Analysis.HelpInstallTemp, Nothing, HorizontalAlignment.Left, 12, General.HTMLFontStyle.Regular, 105)

                .AddBlank()
                .AddHdr(TOCLevel + 1, "Load Steps", "Load Steps", "", "NEUTRAL", HorizontalAlignment.Center, Nothing, 12, General.HTMLFontStyle.Bold)
                .AddLineMulti(ClsSettings_Analysis.HelpLoadSteps, Nothing, HorizontalAlignment.Left, 12, General.HTMLFontStyle.Regular, 105)

                .AddBlank()
                .AddHdr(TOCLevel + 1, "Linear Analysis", "Linear Analysis", "", "NEUTRAL", HorizontalAlignment.Center, Nothing, 12, General.HTMLFontStyle.Bold)
                .AddLineMulti(ClsSettings_Analysis.HelpLinear, Nothing, HorizontalAlignment.Left, 12, General.HTMLFontStyle.Regular, 105)

                .AddBlank()
                .AddHdr(TOCLevel + 1, "Non-Linear/P-Delta Analysis", "Non-Linear/P-Delta Analysis", "", "NEUTRAL", HorizontalAlignment.Center, Nothing, 12, General.HTMLFontStyle.Bold)
                .AddLineMulti(ClsSettings_Analysis.HelpNonLinear, Nothing, HorizontalAlignment.Left, 12, General.HTMLFontStyle.Regular, 105)

                .AddBlank()
                ' This link entry has no header of its own. It sits under the non-linear section,
                ' before the direction increment section begins.
                .AddURL("", "https://helpdesk.example/a/solutions/articles/43000492236", "Article about Non-Linear Analysis & P-Delta Effect", Nothing, HorizontalAlignment.Left, 12, General.HTMLFontStyle.Regular)

                .AddBlank()
                .AddHdr(TOCLevel + 1, "Direction Increment", "Direction Increment", "", "NEUTRAL", HorizontalAlignment.Center, Nothing, 12, General.HTMLFontStyle.Bold)
                .AddLineMulti(ClsSettings_Analysis.HelpDirIncrement, Nothing, HorizontalAlignment.Left, 12, General.HTMLFontStyle.Regular, 105)


                .AddBlank()
                .AddHdr(TOCLevel + 1, "Leave Behind StaadPro Input FIles", "Leave Behind StaadPro Input Files", "", "NEUTRAL", HorizontalAlignment.Center, Nothing, 12, General.HTMLFontStyle.Bold)
                .AddLineMulti(ClsSettings_Analysis.HelpStaad, Nothing, HorizontalAlignment.Left, 12, General.HTMLFontStyle.Regular, 105)


                .AddBlank()
                .AddHdr(TOCLevel + 1, "Hide Warnings", "Hide Warnings", "", "NEUTRAL", HorizontalAlignment.Center, Nothing, 12, General.HTMLFontStyle.Bold)
                .AddLineMulti(ClsSettings_Analysis.HelpHideWarnings, Nothing, HorizontalAlignment.Left, 12, General.HTMLFontStyle.Regular, 105)
                ' The trailing blank closes the report after the final section.
                .AddBlank()

            End With

            ' Because a new collection is built per call, a caller may append to or change the
            ' result without affecting later calls.
            Return ReportInfo

        End Get
    End Property

#End Region

    ''' <summary>
    ''' These defaults describe a fresh model: linear analysis, 30 degree increment, 10 load steps,
    ''' and StaadPro set to True. Element_Size is assigned through its property setter.
    ''' </summary>
    Public Sub New()
        Me.Element_Size = 10.0
        Me.InstallationTemperature = 70
        Me.Max_SR = 1.0
        Me.DirectionAngleIncrement = 30
        Me.Nonlinear = False
        Me.StaadPro = True
        Me.LoadSteps = 10
    End Sub
    ''' <summary>
    ''' Each call pairs a key string, the current property value and a third argument of the same
    ''' type. Two third arguments differ from the constructor: DIR_ANGLE uses 0.0 against 30, and
    ''' STAADPRO uses False against True.
    ''' </summary>
    Public Sub FileIO()
        ' The value is read through the Element_Size getter, so a stored zero or negative size
        ' reaches LineIO as 10.0.
        ValretroFileIO.LineIO("SETTINGS.ELEMENT_SIZE", Me.Element_Size, 10.0)
        ValretroFileIO.LineIO("SETTINGS.INSTALL_TEMP", Me.InstallationTemperature, 70.0)
        ' Max_SR is private, but that does not matter here because this call is inside the same
        ' class.
        ValretroFileIO.LineIO("SETTINGS.MAX_SR", Me.Max_SR, 1.0)
        ValretroFileIO.LineIO("SETTINGS.DIR_ANGLE", Me.DirectionAngleIncrement, 0.0)
        ValretroFileIO.LineIO("SETTINGS.NONLINEAR", Me.Nonlinear, False)
        ValretroFileIO.LineIO("SETTINGS.STAADPRO", Me.StaadPro, False)
        ' The integer literal 10 keeps the third argument the same type as LoadSteps, unlike the
        ' Double literals used for the numeric settings above.
        ValretroFileIO.LineIO("SETTINGS.LOADSTEPS", Me.LoadSteps, 10)
    End Sub

End Class
