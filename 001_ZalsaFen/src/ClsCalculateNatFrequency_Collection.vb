Imports ZalsaDex
''' <summary>
''' Holds the natural-frequency input rows plus method and height, all persisted by FileIO.
''' </summary>
<Serializable()> Public Class ClsCalculateNatFrequency_Collection : Inherits List(Of ClsCalculateNatFrequency)

#Region "Private Variables"
    Private _FlagNatFreqnNew As Boolean
    Private _NatMethod As Integer
    Private _NatFreq As Single
    Private _TotalRowsNat As Single
    Private _Height As Double
#End Region

#Region "Constructors"
    Public Sub New()
        FlagNatFreqnNew = False
    End Sub
#End Region

#Region "Properties"
    Private Property FlagNatFreqnNew As Boolean
        Get
            Return _FlagNatFreqnNew
        End Get
        Set(value As Boolean)
            _FlagNatFreqnNew = value
        End Set
    End Property

    Public Property NatMethod As Integer
        Get
            Return _NatMethod
        End Get
        Set(value As Integer)
            _NatMethod = value
        End Set
    End Property
    Public Property NatFreq As Single
        Get
            Return _NatFreq
        End Get
        Set(value As Single)
            _NatFreq = value
        End Set
    End Property
    Private Property TotalRowsNat As Single
        Get
            Return _TotalRowsNat
        End Get
        Set(value As Single)
            _TotalRowsNat = value
        End Set
    End Property
    Public Overloads Sub Add(_N_Height As Double, _N_Length As Double, _N_Section As Double)
        ' CInt rounds half to even, so a section of 2.5 is stored as 2 and 3.5 as 4.
        MyBase.Add(New ClsCalculateNatFrequency(_N_Height, _N_Length, CInt(_N_Section)))
    End Sub
    Public Property Height As Double
        Get
            Return _Height
        End Get
        Set(value As Double)
            _Height = value
        End Set
    End Property
#End Region
    ''' <summary>
    ''' One routine both reads and writes, chosen by ReadOrWrite, so key order here is the file
    ''' order.
    ''' </summary>
    Public Sub FileIO(ByVal Variable As String)


        ' Make sure you clear the lists - otherwise you'll wind up with duplicates
        If ValretroFileIO.ReadOrWrite = "READ" Then Clear()

        ' This is a List subclass - there's not a set number of entries
        Dim currentAccessString As String = Variable & "." & "CalculateNatFrequency" & "." & "Num"
        Dim NumItems As Integer = Me.Count
        Dim OldNew As New List(Of Object)
        ' The count goes before the sets so reading knows how many sets follow.
        ValretroFileIO.LineIO(currentAccessString, NumItems, 0)

        ' On write NumItems is still Me.Count, so every set read or written is marked.
        For i As Integer = 0 To NumItems - 1
            OldNew.Add(True)
        Next

        ' This is a subobject and it is persistant, so it gets it's own special name
        Dim NumNewItems As Integer = -1
        If ValretroFileIO.ReadOrWrite = "WRITE" And LiftExtraction.Extract = True Then NumItems = Me.Count
        For i As Integer = 0 To NumItems - 1
            Dim Item As New ClsCalculateNatFrequency

            If ValretroFileIO.ReadOrWrite = "WRITE" Then
                Item = Me.Item(i)
            End If
            With Item
                ' New File Format (First number is now just the number of sets). 
                ' Second tag is for identifying the set of data. 
                ' Then each set has it's specific data.
                If CBool(OldNew(i)) Then
                    ' Starts at -1, so the first set is numbered 0, giving keys like
                    ' "Variable.CalculateNatFrequency.0.N_Height".
                    NumNewItems += 1
                    currentAccessString = Variable & "." & "CalculateNatFrequency" & "." & NumNewItems.ToString & "."
                    ValretroFileIO.LineIO(currentAccessString & "N_Height", .N_Height, 0.0)
                    ValretroFileIO.LineIO(currentAccessString & "N_Length", .N_Length, 0.0)
                    ValretroFileIO.LineIO(currentAccessString & "N_Section", .N_Section, 0)
                End If
            End With

            ' Only reading adds items; writing reuses the existing ones.
            If ValretroFileIO.ReadOrWrite = "READ" Then MyBase.Add(Item)
        Next
        ' After the loop this prefix is the last set's ("Variable.CalculateNatFrequency.N."), or
        ' the count key when there are no sets, so these three keys move with the item count.
        ValretroFileIO.LineIO(currentAccessString & "FlagNatFreqnNew", FlagNatFreqnNew, False)
        ValretroFileIO.LineIO(currentAccessString & "NatMethod", NatMethod, 0)
        ValretroFileIO.LineIO(currentAccessString & "Height", Height, 0.0)

    End Sub

End Class
