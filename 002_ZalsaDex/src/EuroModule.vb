''' <summary>
''' Builds one row per riser element and records which correlation length, or which span between
''' nodes, contains that element's top elevation. From those rows it sums the φ·ds values as |φ| or
''' φ² and produces display labels. EuroVortexLoads is separate: it turns a uniform weight, a
''' frequency, a mode-shape value and Yf into a per-length force and a total force.
''' </summary>
<Serializable>
Public Class EuroPhiDataCollection
    ''' <summary>
    ''' One entry per distinct top elevation, matched within 0.01, kept in insertion order. Only the
    ''' full constructor creates it.
    ''' </summary>
    Public ReadOnly Data As GenericCollection(Of EuroPhiData)
    Private ReadOnly IsPhiSquared As Boolean
    Private ReadOnly UseAntiNodes As Boolean
    Private ReadOnly Nodes As List(Of Double)
    Private ReadOnly CorrelationLengths As CorrelationLengthCollection

    ''' <summary>
    ''' In node mode the length is the gap between consecutive Nodes entries, so index j needs entry
    ''' j+1 to exist. For example, Nodes {30, 20, 5} gives Lj(0)=10 and Lj(1)=15.
    ''' </summary>
    Default Public ReadOnly Property Lj(CorrelationIndex As Integer) As Parameter
        Get
            If UseAntiNodes Then
                Return New Parameter(Html.Subscript("ℓ", "j"), "Length between nodes", Nodes(CorrelationIndex) - Nodes(CorrelationIndex + 1), PublicUnits.Unit.Length.Ft_m_3places, "METRIC")
            Else
                Return New Parameter(Html.Subscript("L", "j"), "Correlation Length", CorrelationLengths(CorrelationIndex).Lj(False).Value, PublicUnits.Unit.Length.Ft_m_3places, "METRIC")
            End If
        End Get
    End Property

    Public Function Ljtop(CorrelationIndex As Integer) As Parameter
        If UseAntiNodes Then
            Return New Parameter(Html.Subscript("ℓ", "jt"), "Top Node Elevation", Nodes(CorrelationIndex), PublicUnits.Unit.Elevation.Places3, "METRIC")
        Else
            Return New Parameter(Html.Subscript("L", "jt"), "Correlation Length Top Elevation", CorrelationLengths(CorrelationIndex).Lj_Top.Value, PublicUnits.Unit.Elevation.Places3, "METRIC")
        End If
    End Function

    ''' <summary>
    ''' Uses the same j+1 node as the length above, so the span reported by Ljtop/Ljbot matches Lj.
    ''' </summary>
    Public Function Ljbot(CorrelationIndex As Integer) As Parameter
        If UseAntiNodes Then
            Return New Parameter(Html.Subscript("ℓ", "jb"), "Bottom Node Elevation", Nodes(CorrelationIndex + 1), PublicUnits.Unit.Elevation.Places3, "METRIC")
        Else
            Return New Parameter(Html.Subscript("L", "jb"), "Correlation Length Bottom Elevation", CorrelationLengths(CorrelationIndex).Lj_Bot.Value, PublicUnits.Unit.Elevation.Places3, "METRIC")
        End If
    End Function

    ''' <summary>
    ''' Sets no fields, so Data, Nodes and CorrelationLengths stay Nothing.
    ''' </summary>
    Public Sub New()

    End Sub

    ''' <summary>
    ''' Calls Add for every pair of riser element i and correlation index j. The j loop runs over
    ''' CorrelationLengths.Count even in node mode, so Nodes then needs at least Count+1 entries.
    ''' The mode shape list is read at i and i+1, so it needs at least RisElems.Count+1 values.
    ''' </summary>
    Public Sub New(_IsPhiSquared As Boolean, RisElems As ClsRisElem_Collection, _Nodes As List(Of Double), _CorrelationLengths As CorrelationLengthCollection, DynMode As ClsDynMode, _UseAntiNodes As Boolean)
        UseAntiNodes = _UseAntiNodes
        IsPhiSquared = _IsPhiSquared
        CorrelationLengths = _CorrelationLengths
        Nodes = _Nodes

        Data = New GenericCollection(Of EuroPhiData)

        For i As Integer = 0 To RisElems.Count - 1
            Dim RisElem As ClsRisElem = RisElems.Item(i)

            ' Both element ends are multiplied by the same 0.304801 factor before they are
            ' compared with the Ljtop/Ljbot values.
            Dim RisElTop As Double = RisElem.Elevation * 0.304801
            Dim RisElBot As Double = RisElems.ElBot(RisElem) * 0.304801
            For j As Integer = 0 To CorrelationLengths.Count - 1
                Add(RisElTop,
                    RisElBot,
                    CType(Ljtop(j), Double),
                    CType(Ljbot(j), Double),
                    DynMode.NormalizedModeShapeList(i),
                    DynMode.NormalizedModeShapeList(i + 1),
                    j + 1)
            Next
        Next
    End Sub

    ''' <summary>
    ''' An element belongs to range j when its top is at or below LjTop (within 0.01) and strictly
    ''' above LjBot. For example, with range 20..10, a top of 20.005 is in the range and a top of 10
    ''' is not. A row first seen outside every range is stored with index 0. A later range that does
    ''' contain it overwrites the index. A later range that does not contain it leaves an earlier
    ''' assignment as it is.
    ''' </summary>
    Public Sub Add(RisElTop As Double,
                   RisElBot As Double,
                   LjTop As Double,
                   LjBot As Double,
                   PhiTop As Double,
                   PhiBot As Double,
                   CorLenIndex As Integer)

        Dim AlreadyExists As Boolean = Data.Items.Any(Function(Item) Extensions.IsEqual(Item.TopEl, RisElTop, 0.01))

        If RisElTop.IsLessThanOrEqual(LjTop, 0.01) AndAlso RisElTop > LjBot Then
            If AlreadyExists Then
                For Each Item In Data.Items
                    If Item.TopEl.IsEqual(RisElTop, 0.01) Then
                        ' Only the first row that matches is updated; because the match is within
                        ' 0.01, rows added earlier are distinct anyway.
                        Item.CorLenIndex = CorLenIndex
                        Exit For
                    End If
                Next
            Else
                Data.Add(New EuroPhiData(RisElTop, RisElBot, PhiTop, PhiBot, CorLenIndex))
            End If
        Else
            If Not AlreadyExists Then
                Data.Add(New EuroPhiData(RisElTop, RisElBot, PhiTop, PhiBot, 0))
            End If
        End If
    End Sub

    ''' <summary>
    ''' Returns one φ·ds per row in Data order, followed by their total, so the list has
    ''' Data.Items.Count+1 entries.
    ''' </summary>
    Public Function CalculatedValueList() As List(Of Double)
        Dim ListOfPhiDs As New List(Of Double)
        For Each Item In Data.Items
            ListOfPhiDs.Add(Item.PhiDs(IsPhiSquared))
        Next
        ListOfPhiDs.Add(ListOfPhiDs.Sum)
        Return ListOfPhiDs
    End Function

    ''' <summary>
    ''' Starts with Count+1 blanks so that it lines up one-for-one with CalculatedValueList,
    ''' including its total row. Rows with index 0 keep their blank label.
    ''' </summary>
    Public Function LjList() As List(Of Object)
        Dim ListOfLj As New List(Of Object)
        For i As Integer = 0 To Data.Items.Count
            ListOfLj.Add("")
        Next

        For i As Integer = 0 To CorrelationLengths.Count - 1
            For Each Item In Data.Items
                Dim ItemIndex As Integer = Data.Items.IndexOf(Item)

                If Item.CorLenIndex = i + 1 Then
                    ' The label is the first character of the symbol of correlation length i,
                    ' subscripted with the 1-based index that Add stored.
                    ListOfLj(ItemIndex) = Html.Subscript(Left(Me(i).Parameter, 1), CStr(i + 1))
                End If
            Next
        Next

        Return ListOfLj
    End Function

    ''' <summary>
    ''' The value is the same sum that CalculatedValueList appends last. The subscript and the
    ''' description text come from the first correlation length, Me(0).
    ''' </summary>
    Public Function Parameter(Optional AddSigmaPrefix As Boolean = False) As Parameter
        Dim parameterStr As String = If(IsPhiSquared, String.Format("[{0}•ds]", Html.Superscript("φ", "2")), "[|φ|•ds]")
        If AddSigmaPrefix Then
            parameterStr = parameterStr.Prefix("Σ")
        End If
        Parameter = New Parameter(Html.Subscript(parameterStr,
                                                 CStr(Me(0))),
                                  $"{parameterStr} values for range {Me(0)}",
                                  Data.GetListOfDouble(Function(x) x.PhiDs(IsPhiSquared), False).Sum,
                                  PublicUnits.Unit.Length.Ft_m_3places,
                                  "METRIC")
    End Function
End Class


''' <summary>
''' Per-element record used to compute an inertial load from mass, mode shape and frequency.
''' </summary>
<Serializable>
Public Class EuroVortexLoads
    Public ElTop As Double
    Public ElBot As Double
    Public UniformWt As Double
    Public Phi As Double
    Public Yf As Double
    Public Frequency As Double
    Public Include As Boolean

    Public Sub New(_ElTop As Double, _ElBot As Double, _UniformWt As Double, _Phi As Double, _Yf As Double, _Frequency As Double, _Include As Boolean)
        ElTop = _ElTop
        ElBot = _ElBot
        UniformWt = _UniformWt
        Phi = _Phi
        Yf = _Yf
        Frequency = _Frequency
        Include = _Include
    End Sub
    Public ReadOnly Property Ht As Double
        Get
            Return ElTop - ElBot
        End Get
    End Property
    Public ReadOnly Property TotalWt As Double
        Get
            Return UniformWt * Ht
        End Get
    End Property
    ''' <summary>
    ''' UniformWt·(2πf)²·φ·Yf, or 0 when the element is excluded. For example, UniformWt 2, f 1, φ
    ''' 0.5 and Yf 1 give 2·39.478·0.5 ≈ 39.48.
    ''' </summary>
    Public ReadOnly Property UniformForce As Double
        Get
            If Include Then
                Return UniformWt * (2 * Math.PI * Frequency) ^ 2 * Phi * Yf
            Else
                Return 0
            End If
        End Get
    End Property
    ''' <summary>
    ''' Scales the per-length force by Ht = ElTop − ElBot, so the result becomes negative if ElBot
    ''' lies above ElTop.
    ''' </summary>
    Public ReadOnly Property TotalForce As Double
        Get
            Return UniformForce * Ht
        End Get
    End Property
End Class
