''' <summary>
''' Holds load records (number, long description, direction, combo column index and primary flag) in
''' a serializable list that can build an entry from raw values and find one by its load number.
''' </summary>
Public Module FEA_LoadInfo

#Region "'ClsLoadInfo: Info about load"
    <Serializable()> _
    Public Class ClsLoadInfo
        Property LoadNum As Integer
        Property LoadDesc_Long As String
        Property Direction As Double '---in degrees, usually 0 or 90
        Property ComboColIndex As Integer
        Property PrimaryLoad As Boolean

        Sub New()

        End Sub

        Sub New(_LoadNum As Integer, _LoadDesc_Long As String, _Direction As Double, _ComboColIndex As Integer, _PrimaryLoad As Boolean)
            LoadNum = _LoadNum
            LoadDesc_Long = _LoadDesc_Long
            Direction = _Direction
            ComboColIndex = _ComboColIndex
            PrimaryLoad = _PrimaryLoad
        End Sub

        ''' <summary>
        ''' Prefixes "(P)" for a primary load or "(C)" otherwise; a MaxLength of zero or less keeps
        ''' the whole text, else it is truncated, e.g. primary "Dead" with MaxLength 4 gives "(P)D".
        ''' </summary>
        Function Desc(Optional MaxLength As Integer = 0) As String
            Dim output As String = If(PrimaryLoad, "(P)", "(C)") & LoadDesc_Long
            output = If(MaxLength > 0, Left(output, MaxLength), output)


            Return output
        End Function
    End Class

    <Serializable()> _
    Public Class ClsLoadInfo_Collection
        Inherits List(Of ClsLoadInfo)

        Sub New()

        End Sub

        ' Method to add a new ClsLoadInfo instance with specified values to the collection
        Overloads Sub Add(LoadNum As Integer, LoadDesc_Long As String, Direction As Double, ComboColIndex As Integer, PrimaryLoad As Boolean)
            Dim newModeShape As New ClsLoadInfo(LoadNum, LoadDesc_Long, Direction, ComboColIndex, PrimaryLoad)
            MyBase.Add(newModeShape)
        End Sub

        Public Function FindInstanceOfLoadNum(LoadNum As Integer) As ClsLoadInfo
            ' With duplicate load numbers the first match in list order wins; with no match it
            ' returns Nothing.
            Return Me.FirstOrDefault(Function(x) x.LoadNum = LoadNum)
        End Function
    End Class


#End Region
End Module
