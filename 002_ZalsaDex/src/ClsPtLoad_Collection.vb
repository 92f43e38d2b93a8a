Imports devDept.Geometry

''' <summary>
''' The point loads of one lug. Loads are numbered 1, 2, 3… in list order.
''' </summary>
<Serializable>
Public Class ClsPtLoad_Collection
    Inherits WPFNotificationsCollectionBase(Of ClsPtLoad)
    Implements IUserInputs

    ''' <summary>
    ''' Forces in kips, moments in kip-inch. Name is the load description and Description the lug's.
    ''' </summary>
    Public Overloads Sub Add(Name As String, Description As String, Fx As Double, Fy As Double, Fz As Double,
                             Mx As Double, My As Double, Mz As Double, InPlane As Plane, OutPlaneFac As Double)
        Add(New ClsPtLoad(Count + 1, Name, Description, Fx, Fy, Fz, Mx, My, Mz, InPlane, OutPlaneFac))
    End Sub

    ''' <summary>
    ''' True when at least one load has a force.
    ''' </summary>
    Public ReadOnly Property IsLoad As Boolean
        Get
            Return Me.Any(Function(x) x.IsLoad)
        End Get
    End Property

    Public ReadOnly Property Description As String
        Get
            Return If(Count = 1, "1 Load", $"{Count} Loads")
        End Get
    End Property

    Public Sub UpdateOutPlaneFactor(OutPlaneFactor As Units.Dimensionless)
        For Each Load In Me
            Load.OutPlaneFactor.Value = OutPlaneFactor.Value
        Next
    End Sub

    Public Sub ApplyFactor(Factor As Double)
        For Each Load In Me
            Load.ApplyFactor(Factor)
        Next
    End Sub

    ''' <summary>
    ''' True when an earlier load has the same forces and moments; OutputPre then names it.
    ''' </summary>
    Public Function IsPreviousMatchingLoad(Index As Integer) As Units.Boolean
        Dim rtn As New Units.Boolean(Me, "Dup", "Matches an Earlier Load", Nothing, "IsPreviousMatchingLoad")
        Dim Load = Me(Index)
        For j = 0 To Index - 1
            Dim Prev = Me(j)
            If Prev.Fx.Kips.Value = Load.Fx.Kips.Value AndAlso Prev.Fy.Kips.Value = Load.Fy.Kips.Value AndAlso Prev.Fz.Kips.Value = Load.Fz.Kips.Value AndAlso
               Prev.Mx.KipInch.Value = Load.Mx.KipInch.Value AndAlso Prev.My.KipInch.Value = Load.My.KipInch.Value AndAlso Prev.Mz.KipInch.Value = Load.Mz.KipInch.Value Then
                rtn.NativeValue = True
                rtn.OutputPre = New ClsOutput_Collection
                rtn.OutputPre.AddLine($"Load # {Load.Num} is the same as Load # {Prev.Num}; see Load # {Prev.Num} for its stress checks.")
                Exit For
            End If
        Next
        Return rtn
    End Function

    ''' <summary>
    ''' Keys: prefix & "LOADS.Count", then prefix & "LOADS.{i}." for each load, counted from 0.
    ''' </summary>
    Public Sub FileIO(prefix As String)
        Dim N As Integer = Count
        ValretroFileIO.LineIO(prefix & "LOADS.Count", N, 0)
        If ValretroFileIO.ReadOrWrite = "READ" Then Clear()
        For i = 0 To N - 1
            Dim Load As ClsPtLoad = If(ValretroFileIO.ReadOrWrite = "READ", New ClsPtLoad, Me(i))
            Load.FileIO(prefix & $"LOADS.{i}.")
            If ValretroFileIO.ReadOrWrite = "READ" Then Add(Load)
        Next
    End Sub

    ''' <summary>
    ''' Lists each load's forces under its case heading; with several load points the lug is named too.
    ''' </summary>
    Public Function BuildTable(TOCLevel As Integer, LugDesc As String, MultipleLoadPoints As Boolean, IncludeHeader As Boolean) As ClsOutput_Collection
        Dim rtn As New ClsOutput_Collection
        If IncludeHeader Then rtn.AddHdr(TOCLevel, $"{LugDesc}Loads", $"{LugDesc}Loads", "", "NEUTRAL", System.Windows.HorizontalAlignment.Left, Nothing, 12, General.HTMLFontStyle.Bold)
        For Each Load In Me
            rtn.AddLine(If(MultipleLoadPoints, Load.LoadCaseDescription(), Load.Hdr()))
            rtn.Add(Load.Load_Output())
        Next
        Return rtn
    End Function

End Class
