''' <summary>
''' Bundles one arrangement's name with its header and output collections, dynamic-mode results and
''' three load collections, and is marked serializable. Every field starts as a new empty object.
''' The four-argument constructor replaces the name, header, output and DynMode but leaves the three
''' load collections empty.
''' </summary>
<Serializable>
Public Class StackArrangement
    Public Arrangement As String
    Public Header As ClsOutput_Collection = New ClsOutput_Collection
    Public Output As ClsOutput_Collection = New ClsOutput_Collection
    Public DynMode As ClsDynMode = New ClsDynMode
    Public StaticLoads As ClsMembJointLoad_Collection = New ClsMembJointLoad_Collection
    Public FatigueLoads As ClsMembJointLoad_Collection = New ClsMembJointLoad_Collection
    Public AlongLoads As ClsMembJointLoad_Collection = New ClsMembJointLoad_Collection

    Public Sub New()
    End Sub
    Public Sub New(_Arrangement As String, _Header As ClsOutput_Collection, _Output As ClsOutput_Collection, _DynMode As ClsDynMode)
        Arrangement = _Arrangement
        Header = _Header
        Output = _Output
        DynMode = _DynMode
    End Sub

    ''' <summary>
    ''' Labels the tip deflection with the arrangement name, so a grouped report can show one
    ''' deflection row for each arrangement.
    ''' </summary>
    Public Function Deflection() As Parameter
        ' Reads DynMode.Deflection in inches, so a DynMode of Nothing passed to the constructor
        ' would make this call fail.
        Return New Parameter(Arrangement,
                             "Maximum Tip Deflection",
                             DynMode.Deflection.Inches,
                             PublicUnits.Unit.Length.In_mm)
    End Function

End Class
