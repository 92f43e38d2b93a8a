' Manages the helical strakes on a stack. Weights and the input echo depend on whether the global
' damping criteria select helical strakes, and wind area is reported either as a note saying riser
' shape factors were revised or as a table with one row per strake. The constructor fixes the
' header, the uniform load type, the drawing layer and the file key that the inherited collection
' behaviour uses.
Imports System.Windows
Imports ZalsaDex.General
Imports ZalsaDex.HelpBuilders
Imports ZalsaDex.Reports
Imports ZalsaDex.Reports.Add

<Serializable> Public Class ClsStrake_Collection
    Inherits StackAttachRangeDoubleCollection(Of ClsStrake)
    Implements IStackWeight, IInputEcho


    ''' <summary>
    ''' True only when the global damping criteria name helical strakes as the vortex device.
    ''' Weights and OutputWindArea read it on every call, so a change to the device setting takes
    ''' effect without rebuilding the collection.
    ''' </summary>
    Public Function IsStrake() As Boolean
        Return GlobalValretroStack.StackSys.DampCriteria.Vortex_Device = "Helical Strakes"
    End Function

    ''' <summary>
    ''' True when at least one strake covers the whole span, with its top at or above ElevTop and
    ''' its bottom at or below ElevBot. For example, a strake from 80 to 120 covers ElevTop 110 and
    ''' ElevBot 90, but not ElevTop 125. An empty collection gives False.
    ''' </summary>
    Public Function IsStraked(ElevTop As Double, ElevBot As Double) As Boolean
        Return Me.Any(Function(x) x.TopElev >= ElevTop AndAlso x.ElevBot <= ElevBot)
    End Function

    Public Sub New()
        Header = "Helical Strakes"
        StackAttachLoadType = "Uniform"
        Layer = "Dampers & Strakes"
        FileIOKey = "_Strakes_"
    End Sub

    ''' <summary>
    ''' Returns Nothing rather than an empty dictionary when strakes are not selected, so callers
    ''' must handle Nothing.
    ''' </summary>
    Public Overrides Function Weights(TOCLevel As Integer) As Dictionary(Of String, WeightDetails)
        Return If(IsStrake(), MyBase.Weights(TOCLevel), Nothing)
    End Function

    Public Overrides Function OutputWindArea(TOCLevel As Integer) As ClsOutput_Collection
        ' When strakes are selected under any wind code other than BS 6399, no table is built and
        ' the report only states that the area is covered by revised riser shape factors. In every
        ' other case, including when strakes are not selected, the table branch runs.
        If IsStrake() AndAlso GlobalValretroStack.StackSys?.Codes.Code_Wind <> "Code_Wind_BS6399" Then
            Dim StrakeReport As New ClsOutput_Collection
            StrakeReport.AddHdr(TOCLevel, $"{Riser.RiserType}Wind Area: {Header}", Nothing, "", "NEUTRAL", HorizontalAlignment.Center, Nothing, 12, HTMLFontStyle.Bold)
            StrakeReport.AddLine($"The {Header} Wind Area accounted for by revising Riser Shape Factors.", Nothing, HorizontalAlignment.Center, 12, HTMLFontStyle.Regular)
            StrakeReport.AddBlank()
            Return StrakeReport.[With]()
        Else
            Dim NewTblwData As New ClsTableData(Me, TOCLevel, $"{Riser.RiserType}Wind Area: {Header}", Nothing, "Strakes Criteria for BS 6399", False, True, IsStrake())
            With NewTblwData
                ' Each column projects the same strake sequence, so row n of every column belongs
                ' to the same strake.
                .Cols.AddDouble("Top", "Elevation", Unit.Elevation.Places3, Me.Select(Function(x) x.TopElev))
                .Cols.AddDouble("Bottom", "Elevation", Unit.Elevation.Places3, Me.Select(Function(x) x.ElevBot))
                .Cols.AddDouble("Strake", "Width", Unit.Length.Ft_m_3places, Me.Select(Function(x) x.Width.Feet.Value))
                ' Wind area per unit length is twice the strake width. A 1 ft strake with shape
                ' factor 1.2 over 10 ft gives an area of 2, a factored area of 2.4 and a total of
                ' 24.
                .Cols.AddDouble("Wind", "Area", Unit.WindArea, Me.Select(Function(x) x.Width.Feet.Value * 2))
                .Cols.AddDouble("Shape", "Factor", Unit.None.Places3, Me.Select(Function(x) x.Shape.Places3.Value))
                .Cols.AddDouble("Wind Area", "Factored", Unit.WindArea, Me.Select(Function(x) x.Width.Feet.Value * 2 * x.Shape.Places3.Value))
                .Cols.AddDouble("Wind Area", "Total", Unit.Area.Ft_m_2place, Me.Select(Function(x) x.Width.Feet.Value * 2 * x.Shape.Places3.Value * x.Length.Feet))
                .Notes.AddLine($"The {Header} Wind Area accounted for in the 'Attachment' Category.")
                .AddShieldedNote()

                Return NewTblwData.Output()
            End With
        End If

    End Function

    ''' <summary>
    ''' determines if any of strakes are 'empty' of data
    ''' </summary>
    Public Function IsStrakeEmpty() As Boolean
        ' An empty collection counts as empty. Otherwise the result is True as soon as one strake
        ' has zero width, zero thickness or equal top and bottom elevations.
        Return If(Me.HasItems(), Me.Any(Function(x) x.Width.IsZero Or x.Thick.IsZero Or x.TopElev.IsEqual(x.ElevBot)), True)
    End Function

    Public Overrides ReadOnly Property ButtonText As String
        Get
            ' Only the first strake is summarised, and only when its top is above zero and above
            ' its bottom; otherwise the button reads None.
            Return If(Me.HasItems() AndAlso Me.First.TopElev > 0 AndAlso Me.First.TopElev > Me.First.ElevBot,
                            $"Top Elev = {Unit.Elevation.Flex3.SendStrToForm(Me.First.TopElev, True)}, Bot Elev = {Unit.Elevation.Flex3.SendStrToForm(Me.First.ElevBot, True)}",
                             "None")
        End Get
    End Property

    Public Overrides Function InputEcho(TOCLevel As Integer) As ClsOutput_Collection Implements IInputEcho.InputEcho
        Dim AddTable As New ClsTableData(Me, TOCLevel, $"{Riser.RiserType}{Header}", Nothing, "")
        ' The columns come from the collection's Props entries, giving one column per strake
        ' input.
        AddTable.Cols.Add(New IEntry() {Me.Props.TopElevUI, Me.Props.BotElevUI, Me.Props.Shape, Me.Props.Thick, Me.Props.Width, Me.Props.Pitch, Me.Props.StandOff})
        Return AddTable.Output()
    End Function

End Class
