Imports System.ComponentModel
Imports System.Windows.Media

Public Class TreeViewModel
    Implements INotifyPropertyChanged
    Public Event PropertyChanged As PropertyChangedEventHandler Implements INotifyPropertyChanged.PropertyChanged
    Private Sub NotifyPropertyChanged(info As [String])
        RaiseEvent PropertyChanged(Me, New PropertyChangedEventArgs(info))
    End Sub
    Public Property Name As String
    Public Property Children As List(Of TreeViewModel) = New List(Of TreeViewModel)
    Public Property ReportItem As ReportItem
    Public Property ParentItem As TreeViewModel
    Private _isChecked As Boolean? = True
    Public Property IsChecked As Boolean?
        Get
            Return _isChecked
        End Get
        Set(ByVal value As Boolean?)
            ' When either side is Nothing the comparison is not True, so the assignment goes ahead
            ' and the change is announced.
            If _isChecked = value Then
                Return
            End If

            _isChecked = value
            NotifyPropertyChanged("IsChecked")
        End Set
    End Property

    ''' <summary>
    ''' Nodes are only built through SetTree, which names each node after its trimmed TOC entry.
    ''' </summary>
    Private Sub New(ByVal nodeName As String)
        IsExpanded = False
        IsSelected = False
        Me.Name = nodeName
    End Sub

    ''' <summary>
    ''' Any ReadOrWrite value other than "WRITE" reads, and both directions use the same prefix, so
    ''' the stored key names match.
    ''' </summary>
    Public Shared Sub FileIO()
        If ValretroFileIO.ReadOrWrite = "WRITE" Then
            FileWrite_Items("OutputTOC_")
        Else
            FileRead_Items("OutputTOC_")
        End If
    End Sub

    ''' <summary>
    ''' The count is written first and the pairs follow in dictionary enumeration order with indexes
    ''' 0..Count-1, which is the layout FileRead_Items walks back through.
    ''' </summary>
    Private Shared Sub FileWrite_Items(ByVal Prefix As String)
        ValretroFileIO.LineIO(Prefix + "Count", FileIODictionary.Count, 0)
        Dim Idx As Integer = 0
        For Each kvp As KeyValuePair(Of String, Boolean) In FileIODictionary
            ValretroFileIO.LineIO(String.Format("{0}TOCItem_{1}", Prefix, Idx), kvp.Key, "")
            ValretroFileIO.LineIO(String.Format("{0}ChkVal_{1}", Prefix, Idx), kvp.Value, True)
            Idx += 1
        Next
    End Sub

    Private Shared Sub FileRead_Items(ByVal Prefix As String)
        Dim Count As Integer
        ValretroFileIO.LineIO(Prefix + "Count", Count, 0)
        ' The dictionary is emptied before loading, so a stored count of 0 leaves it empty.
        FileIODictionary.Clear()
        For Idx As Integer = 0 To Count - 1
            Dim Id As String = ""
            Dim ChkVal As Boolean = True
            ValretroFileIO.LineIO(Prefix + "TOCItem_" + Idx.ToString, Id, "")
            ValretroFileIO.LineIO(Prefix + "ChkVal_" + Idx.ToString, ChkVal, True)
            ' Indexer assignment instead of Add lets a repeated id overwrite the earlier value
            ' rather than throw.
            FileIODictionary(Id) = ChkVal
        Next
    End Sub


    ''' <summary>
    ''' The dictionary is shared by every node and keyed by name, so two nodes with the same name
    ''' share one check value.
    ''' </summary>
    Public Shared Property FileIODictionary As New Dictionary(Of String, Boolean)
    Public Sub UpdateFileIODictionary()
        ' IsChecked must hold a value here, because Nullable.Value throws when it is Nothing.
        FileIODictionary(Name) = IsChecked.Value
        For Each child As TreeViewModel In Children
            child.UpdateFileIODictionary()
        Next
    End Sub


    Public Property IsExpanded As Boolean
    Public Property IsSelected As Boolean


    Public ReadOnly Property ResultColor As Brush
        Get
            Return Extensions.ResultToColor(Result)
        End Get
    End Property

    Public ReadOnly Property Result As String
        Get
            ' FAIL outranks WARNING, which outranks PASS, and the result is recomputed recursively
            ' on each read. For example, a child at WARNING under a node whose own item is PASS
            ' gives WARNING. Or evaluates both sides, so ReportItem must be set.
            If Children.Any(Function(x) x.Result = "FAIL") Or ReportItem.Result = "FAIL" Then
                Return "FAIL"
            ElseIf Children.Any(Function(x) x.Result = "WARNING") Or ReportItem.Result = "WARNING" Then
                Return "WARNING"
            ElseIf Children.Any(Function(x) x.Result = "PASS") Or ReportItem.Result = "PASS" Then
                Return "PASS"
            End If
            Return "NEUTRAL"
        End Get
    End Property

    ''' <summary>
    ''' The search is depth-first, visiting a node before its children, and returns the first name
    ''' match or Nothing.
    ''' </summary>
    Default Public ReadOnly Property GetByName(ByVal _Name As String) As Object
        Get
            If Name = _Name Then
                Return Me
            End If
            For Each child As TreeViewModel In Children
                Dim found = child(_Name)
                If found IsNot Nothing Then
                    Return found
                End If
            Next
            Return Nothing
        End Get
    End Property

    Public Shared Function SetTree(ByVal output As ClsOutput_Collection, ByVal eventHandler As PropertyChangedEventHandler) As List(Of TreeViewModel)
        Dim Root As New List(Of TreeViewModel)()
        ' Parents holds the most recent node seen at each level 0..10, so an item at level n
        ' attaches to the last item at level n-1. For example, levels 0,1,1,0,1 build two roots
        ' with two children and one child.
        Dim Parents(10) As TreeViewModel
        For Each rptviewitem As ReportItem In output.Where(Function(x) Not ValretroFunctions.IsBlank(x.TOCentry))
            Dim model As New TreeViewModel(rptviewitem.TOCentry.Trim)
            model.ReportItem = rptviewitem
            With model
                If FileIODictionary.ContainsKey(.Name) Then
                    .IsChecked = FileIODictionary(.Name)
                End If
                ' The handler is attached after the saved check state is restored, so restoring
                ' does not raise it.
                AddHandler .PropertyChanged, eventHandler
                If rptviewitem.TOCLevel = 0 Then
                    Root.Add(model)
                Else
                    Dim ParentItem = Parents(rptviewitem.TOCLevel - 1)
                    .ParentItem = ParentItem
                    ParentItem.Children.Add(model)
                End If
                Parents(rptviewitem.TOCLevel) = model
            End With
        Next
        Return Root
    End Function
    ''' <summary>
    ''' The check state is pushed into each report item's Print flag through the whole subtree.
    ''' </summary>
    Public Sub UpdatePrint()
        ReportItem.Print = IsChecked
        For Each child As TreeViewModel In Children
            child.UpdatePrint()
        Next
    End Sub
End Class
