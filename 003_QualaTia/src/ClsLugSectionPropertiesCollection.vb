' Builds and reports a lug's combined stress check as a list of section-property rows, one row per
' distance from the hole. The constructor picks the distances and creates one
' ClsLugSectionProperties per distance from the lug and load. When rows exist, it also posts the
' governing unity ratio to the worst-case collection. UnityRatio takes the largest per-row ratio
' of the kind named by StressType, and Output and BuildTable render the rows as report tables.
' Report headings read Load, so a load must be set through the constructor or SetLoad before
' output is built.
Imports System.Collections.ObjectModel
Imports ZalsaDex
Imports ZalsaDex.Extensions

''' <summary>
'''     Helper Class for easily worksing with a Collection of ClsLugSectionProperties Class
''' </summary>
''' <remarks></remarks>
<Serializable()>
Partial Public Class ClsLugSectionPropertiesCollection
    Inherits List(Of ClsLugSectionProperties)
    Implements IStressCheck

    Private Property Load As ClsPtLoad Implements IStressCheck.Load
    Private Lug As ILugBase
    ''' <summary>
    ''' Only "Normal &amp; Shear" and "Tensile &amp; Bending" select a ratio and a table; any other
    ''' text gives a new, empty Unity and an empty output collection.
    ''' </summary>
    Private StressType As String
    ''' <summary>
    ''' Set by BuildTable and read by BuildTableSectProps and BuildTableAllowStress, so those two
    ''' builders depend on BuildTable running first.
    ''' </summary>
    Private TOCLevel As Integer
    Private LugDesc As String

    ''' <summary>
    ''' Leaves Lug, Load and StressType unset; StressType then matches no case, so UnityRatio
    ''' returns a new Unity and Output returns an empty collection.
    ''' </summary>
    Public Sub New
    End Sub

    ''' <summary>
    ''' Rows are added in the order ListDistFromHole returns, so they run outward from the hole; the
    ''' extra base row, when added, comes last.
    ''' </summary>
    Public Sub New(ByVal _Lug As ILugBase, Optional ByVal _Load As ClsPtLoad = Nothing, Optional WorstCases As ClsWorstCase_Collection = Nothing, Optional ByVal _StressType As String = "Tensile & Bending")
        Me.Lug = _Lug

        Me.Load = _Load

        Me.StressType = _StressType

        For Each DistFromHole In ListDistFromHole()
            Add(New ClsLugSectionProperties(Lug, DistFromHole, Load))
        Next

        ' Adds one more row at the lug base when the base lies beyond L2 and the lug asks for
        ' stiffener stress; for example, L2 = 4 in and DistHoleToBase = 10 in adds a row at 10 in.
        If (Lug.L2.Inches > 0 AndAlso Lug.DistHoleToBase > Lug.L2.Inches AndAlso Lug.CalculateStressInStiffener) Then ' 14-1268 changes, calculated stress inside the stiffener
            Add(New ClsLugSectionProperties(Lug, Lug.DistHoleToBase, Load))
        End If

        ' With no rows, UnityRatio.Value is never read and nothing is posted; WorstCases may
        ' itself be Nothing, in which case the call is skipped.
        If Me.HasItems Then
            WorstCases?.AddRatio($"Combined {StressType} Stress", UnityRatio.Value, 1, Load.Num)
        End If

    End Sub
    ''' <summary>
    ''' Both TOC and Title dereference Load, so they need a load set before Output is called.
    ''' </summary>
    Private ReadOnly Property TOC As String Implements IStressCheck.TOC
        Get
            Return $"{Load.LugLoadShort}Combined {StressType} Stress"
        End Get
    End Property

    Private ReadOnly Property Title As String Implements IStressCheck.Title
        Get
            Return $"Combined {StressType} Stress {Load.LoadLugLong}"
        End Get
    End Property

    ''' <summary>
    ''' Returns the distances from the hole where sections are taken; an empty result means the
    ''' collection gets rows only from the base check in the constructor.
    ''' </summary>
    Private Function ListDistFromHole() As List(Of Double)
        Const SectionCount As Double = 8.0# ' The preference was to use the same number of sections as the other beam property formulas use.
        Dim result As New List(Of Double)
        If Lug.IsLugSloped Then
            ' Uses the lug's element count when it has one, else 8; for example, a 16 in
            ' cantilever with 8 sections gives a step of 2 and the values 0, 2, 4, ... 16, nine in
            ' all, both ends included.
            Dim NumSections As Double = If(Lug?.NumElements?.All.Value, SectionCount)
            Dim CantileverLength As Double = Lug.CantileverLength()
            Dim DistBetweenSections As Double = CantileverLength / NumSections
            ' A cantilever length of zero or less gives no sloped sections.
            If CantileverLength > 0 Then
                ' Math.Floor trims a fractional count: 8.5 sections gives indices 0 to 8, so the
                ' last section falls at 8 steps, short of the cantilever end.
                For SectionIndex As Integer = 0 To CInt(Math.Floor(NumSections))
                    ' With 0 elements the step is infinite, so the hole section is added as 0, not 0•∞.
                    result.Add(If(SectionIndex = 0, 0.0#, SectionIndex * DistBetweenSections))
                Next
            End If
        ElseIf Lug.L2.Inches > 0 Then ' If no stiffener exists then keep the default section calcs at hole and cheek plate.  no additional calc sections.
            ' These are fixed stations: the hole centre, the hole edge at Dh/2, the cheek plate
            ' edge when present, and L2. For example, Dh 2, Dc 4 and L2 6 give 0, 1, 2, 6.
            result.Add(0.0#)
            result.Add(Lug.Dh.Inches / 2)
            If Lug.IsCheek Then
                result.Add(Lug.CheekPlate.Dc.Inches / 2)
            End If
            result.Add(Lug.L2.Inches)
        End If
        Return result
    End Function

#Region "Output"
    ''' <summary>
    ''' Stores the level and description in fields first because both table builders read them, then
    ''' returns the section properties table followed by the allowable stress table.
    ''' </summary>
    Public Function BuildTable(_TOCLevel As Integer, _LugDesc As String) As ZalsaDex.ClsOutput_Collection
        TOCLevel = _TOCLevel
        LugDesc = _LugDesc

        Dim output As New ZalsaDex.ClsOutput_Collection

        output.Add(BuildTableSectProps)
        output.Add(BuildTableAllowStress)
        Return output
    End Function
    Private Function BuildTableSectProps() As ZalsaDex.ClsOutput_Collection
        Dim Table As New ZalsaDex.Reports.Add.ClsTableData(Me, TOCLevel, $"{LugDesc}Section Properties", $"{LugDesc}Section Properties")

        'Table Data - Cols
        With Table.Cols
            .Add({Me.Props.DistFromHole, ColumnDivider, Me.Props.WidthLeft, Me.Props.WidthRight, Me.Props.WidthHole, Me.Props.WidthCheek, ColumnDivider,
                 Me.Props.Area, Me.Props.Istrong, Me.Props.Iweak, Me.Props.Sstrong, Me.Props.Sweak, ColumnDivider, Me.Props.Rmin, Me.Props.Dxc})
        End With

        'Table Data - Notes
        Table.Notes.Add2Col({Me.Props.DistFromHole, Me.Props.WidthLeft, Me.Props.WidthRight, Me.Props.WidthCheek, Me.Props.WidthHole, Me.Props.Area, Me.Props.Istrong, Me.Props.Iweak, Me.Props.Sstrong, Me.Props.Sweak, Me.Props.Rmin, Me.Props.Dxc})


        'Table Data - Output
        Return Table.Output()
    End Function
    Private Function BuildTableAllowStress() As ZalsaDex.ClsOutput_Collection
        Dim Table As New ZalsaDex.Reports.Add.ClsTableData(Me, TOCLevel, $"{LugDesc}Allowable Stress")

        'Table Data - Cols
        With Table.Cols
            .Add({Me.Props.DistFromHole, ColumnDivider, Me.Props.IsStiffener,
                                     ColumnDivider, Me.Props.Lb, Me.Props.D, Me.Props.Thk,
                                     ColumnDivider, Me.Props.Cb, Me.Props.Ratio,
                                     Me.Props.LimitLwr, Me.Props.LimitUpr})
            ' The equation column is shown only when rows use different Fbs equations; when all
            ' rows share one, only Fbs_Allow is listed.
            If FbsEqnDifferent Then
                .Add(Me.Props.Fbs_Eqn)
            End If
            .Add({Me.Props.Fbs_Allow,
                                     ColumnDivider, Me.Props.Ft_Allow, Me.Props.Fbw_Allow})
        End With
        With Table.Notes
            Dim Params As New List(Of IEntry) From {Me.Props.DistFromHole, Me.Props.IsStiffener, Me.Props.Lb, Me.Props.D, Me.Props.Thk, Me.Props.Cb, Me.Props.Ratio, Me.Props.LimitLwr, Me.Props.LimitUpr, Me.Props.Ft_Allow, Me.Props.Fbw_Allow}
            If Me.FbsEqnDifferent Then
                .Add2Col({Params, Me.Props.Fbs_Eqn})
                ' Each equation description is printed once if any row's EqnValue contains its
                ' number, so a row naming several equations adds each of them.
                If FbsEqnContains("3-20") Then
                    .AddLine({Me.Props.Eqn3_20.Description})
                End If
                If FbsEqnContains("3-22") Then
                    .AddLine({Me.Props.Eqn3_22.Description})
                End If
                If FbsEqnContains("3-24") Then
                    .AddLine({Me.Props.Eqn3_24.Description})
                End If
            Else
                .Add2Col({Params, Me.Props.Fbs_Allow})
            End If
        End With
        Return Table.Output()
    End Function
    Private Function FbsEqnDifferent() As Boolean
        ' Counts distinct equation texts across rows; an empty list gives 0 and a single row gives
        ' 1, both False.
        Dim Eqns = Me.Select(Function(SectProps) SectProps.EqnValue).Distinct
        Return Eqns.Count > 1
    End Function
    Private Function FbsEqnContains(ContainsString As String) As Boolean
        Return Me.Any(Function(SectProps) SectProps.EqnValue.Contains(ContainsString))
    End Function
    ''' <summary>
    ''' The TOCLevel parameter shadows the field that BuildTable sets.
    ''' </summary>
    Private Function BuildTableTensileAndBending(TOCLevel As Integer) As ZalsaDex.ClsOutput_Collection
        Dim Table As New ZalsaDex.Reports.Add.ClsTableData(Me, TOCLevel, TOC, Title)

        'Table Data - Cols
        With Table.Cols
            .Add({Me.Props.DistFromHole, ColumnDivider, Me.Props.Fa, Me.Props.Fw, Me.Props.Fs,
                 Me.Props.Ms, Me.Props.Mw, Me.Props.Mt, ColumnDivider,
                 Me.Props.Ft, Me.Props.Ft_Allow, ColumnDivider, Me.Props.Fbs, Me.Props.Fbs_Allow, ColumnDivider,
                 Me.Props.Fbw, Me.Props.Fbw_Allow, ColumnDivider, Me.Props.UnityRatioTensileAndBending})
        End With

        'Table Data - Notes
        Table.Notes.Add2Col({Me.Props.DistFromHole, Me.Props.Fa, Me.Props.Fw, Me.Props.Fs, Me.Props.Ms, Me.Props.Mw, Me.Props.Mt, Me.Props.Ft, Me.Props.Ft_Allow, Me.Props.Fbs, Me.Props.Fbs_Allow, Me.Props.Fbw, Me.Props.Fbw_Allow, Me.Props.UnityRatioTensileAndBending})


        'Table Data - Output
        Return Table.Output()
    End Function
    Private Function BuildTableNormalAndShear(TOCLevel As Integer) As ZalsaDex.ClsOutput_Collection
        Dim Table As New ZalsaDex.Reports.Add.ClsTableData(Me, TOCLevel, TOC, Title)

        'Table Data - Cols
        With Table.Cols
            .Add({Me.Props.DistFromHole, ColumnDivider, Me.Props.Fnx, Me.Props.Fny,
                                     Me.Props.a, Me.Props.b, ColumnDivider, Me.Props.Tmax, Me.Props.Fvx, Me.Props.Fvz,
                                     Me.Props.Fv, ColumnDivider, Me.Props.Fcr, Me.Props.Fcr_Allow, ColumnDivider,
                                     Me.Props.UnityRatioNormalAndShear})
        End With


        'Table Data - Notes
        Table.Notes.Add2Col({Me.Props.DistFromHole, Me.Props.Fnx, Me.Props.Fny, Me.Props.a, Me.Props.b, Me.Props.Fvx, Me.Props.Fvz, Me.Props.Fv, Me.Props.Fcr, Me.Props.Fcr_Allow, Me.Props.UnityRatioNormalAndShear})
        Table.Notes.Add(Me.Props.Tmax)


        'Table Data - Output
        Return Table.Output()
    End Function

    ''' <summary>
    ''' The row with the largest ratio of the kind chosen by StressType decides the whole check.
    ''' </summary>
    Public ReadOnly Property UnityRatio As ZalsaDex.Units.Unity Implements IStressCheck.UnityRatio
        Get
            Select Case StressType
                Case "Normal & Shear"
                    Return Me.Max(Function(x) x?.UnityRatioNormalAndShear)
                Case "Tensile & Bending"
                    Return Me.Max(Function(x) x?.UnityRatioTensileAndBending)
                Case Else
                    Return New ZalsaDex.Units.Unity
            End Select
        End Get
    End Property
    ''' <summary>
    ''' Delegates to the governing ratio, so the result follows the same StressType choice.
    ''' </summary>
    Protected Function Result() As String Implements IStressCheck.Result
        Return UnityRatio.Result
    End Function


    ''' <summary>
    ''' Dispatches on StressType exactly as UnityRatio does, so the table shown matches the ratio
    ''' that is reported.
    ''' </summary>
    Public Overridable Function Output(TOCLevel As Integer) As ZalsaDex.ClsOutput_Collection Implements IStressCheck.Output
        Select Case StressType
            Case "Normal & Shear"
                Return BuildTableNormalAndShear(TOCLevel)
            Case "Tensile & Bending"
                Return BuildTableTensileAndBending(TOCLevel)
            Case Else
                Return New ZalsaDex.ClsOutput_Collection
        End Select
    End Function

    ''' <summary>
    ''' Supplies no parameter entries for this check.
    ''' </summary>
    Protected Function ParameterCol() As Entries Implements IStressCheck.ParameterCol
        Return New Entries
    End Function
    ''' <summary>
    ''' Replaces only the load used by the headings; rows built in the constructor keep the load
    ''' that was passed then.
    ''' </summary>
    Private Sub SetLoad(SetLoad As ClsPtLoad) Implements IStressCheck.SetLoad
        Load = SetLoad
    End Sub
    Private Function Edit() As Boolean Implements IStressCheck.Edit
        Return False
    End Function

#End Region

End Class
