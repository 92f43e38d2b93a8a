' Keeps one orientation record per liner, numbered from 1, and every constructor seeds record 1 at
' 0 degrees. The Quantity setter grows or trims the list and copies each parent angle from
' LinerInputs when it is set. FileIO and ButtonText run over the records in list order.
Imports System.Windows.Controls
Imports MathNet.Numerics

<Serializable> Partial Public Class ClsOrientationCollection
    Inherits WPFNotificationsCollectionBaseRiser(Of ClsOrientation)
    Implements IUserInputs, IFileIO

    ''' <summary>
    ''' These descriptions are copied into each record at creation, so later changes would not
    ''' relabel records already in the list.
    ''' </summary>
    Private ChildDescription = "Nozzle"
    Private ParentDescription = "Liner"

#Region " Constructors "

    Public Sub New()

        MyBase.New()

        Me.Add(New ClsOrientation(1,
                          ParentDescription,
                          ChildDescription,
                          0, 0))

    End Sub

    Public Sub New(_ParentDescription As String, _ChildDescription As String)

        MyBase.New()

        ParentDescription = _ParentDescription
        ChildDescription = _ChildDescription

        Me.Add(New ClsOrientation(1,
                          ParentDescription,
                          ChildDescription,
                          0, 0))


    End Sub

#End Region

#Region " Others "

    Public Overrides ReadOnly Property ButtonText As String
        Get

            ' Records at 0, 90 and 180 degrees give "0, 90, 180".
            Return String.Join(", ", Me.Select(Function(x) x.ChildOrientation.Degrees.Value))

        End Get
    End Property

#End Region

#Region " IFileIO "
    ''' <summary>
    ''' Every record writes with the same prefix, and the record number inside each key keeps the
    ''' entries apart.
    ''' </summary>
    Public Sub FileIO(Prefix As String) Implements IFileIO.FileIO

        For Each temp In Me
            temp.FileIO(Prefix)
        Next

    End Sub
#End Region

#Region " Properties "
    Private _quantity As Integer = 1
    Public Property Quantity As Integer
        Get
            Return _quantity
        End Get
        Set(value As Integer)

            _quantity = value

            If Me.Count() < _quantity Then

                ' New records are numbered from Count+1 up to the new quantity, so going from 2 to
                ' 4 adds records 3 and 4 and reads liner angles at indices 2 and 3.
                For i = Me.Count + 1 To _quantity

                    Me.Add(New ClsOrientation(i,
                                 ParentDescription,
                                 ChildDescription,
                                 If(LinerInputs IsNot Nothing, LinerInputs.Orientations()(i - 1), 0),
                                 0))

                Next
            ElseIf Me.Count > _quantity Then
                ' Removes from the end, so going from 4 to 2 drops indices 3 and then 2, keeping
                ' records 1 and 2.
                For i = Me.Count To _quantity + 1 Step -1
                    Me.RemoveAt(i - 1)
                Next
            End If

            For i = 0 To _quantity - 1
                ' Reads index Quantity-1, so Orientations must hold at least Quantity values
                ' whenever LinerInputs is set.
                If LinerInputs IsNot Nothing Then Me(i).ParentOrientation.Degrees.Value = LinerInputs.Orientations()(i)
            Next

        End Set
    End Property

#End Region

End Class
