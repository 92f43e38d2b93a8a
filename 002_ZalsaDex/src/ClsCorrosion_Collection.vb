Imports ZalsaDex.RiserDims

''' <summary>
''' Contains the individual corrosion allowances
''' </summary>
<Serializable()>
Public Class ClsCorrosion_Collection : Inherits WPFNotificationsCollectionBaseRiser(Of ClsCorrosion) : Implements IUserInputs, IDisposable

#Region "SUBROUTINES"

    ''' <summary>
    ''' Regularly scheduled initialization
    ''' </summary>
    Public Sub New()

        Defaults()

    End Sub
    ''' <summary>
    ''' Regularly scheduled initialization
    ''' </summary>
    ''' <param name="_Parent">Parent object</param>
    Public Sub New(ByVal _Parent As Object)

        ' Set before Defaults, which adds the first row and checks IsMainStack.
        Parent = _Parent
        Defaults()

    End Sub
    ''' <summary>
    ''' General initialization
    ''' Riser height handler
    ''' </summary>
    Private Sub Defaults()

        ' The collection starts with one row at the top of the stack with zero allowance;
        ' OneItemRequired expects at least one row.
        Add(RiserHt(), 0)

        ' Only the main stack revalidates when the global stack height changes.
        If IsMainStack() Then AddHandler ElevationHelper.GlobalStackHeightChanged, AddressOf Validate

        DisableValidation = False

        Header = "Corrosion"
        OneItemRequired = True

    End Sub
    ''' <summary>
    ''' Dispose objects
    ''' </summary>
    Public Sub Dispose() Implements IDisposable.Dispose

    End Sub
    ''' <summary>
    ''' Add a new item
    ''' </summary>
    ''' <param name="Elevation">Elevation of the top of item</param>
    ''' <param name="Corrosion">Corrosion Allowance</param>
    Public Overloads Sub Add(ByVal Elevation As Double, ByVal Corrosion As Double)

        Dim NewItem As New ClsCorrosion(Elevation, Corrosion, Me)
        Add(NewItem)

    End Sub
    ''' <summary>
    ''' Insert a new item
    ''' </summary>
    ''' <param name="index">Index</param>
    ''' <param name="item">Item to add</param>
    Protected Overrides Sub InsertItem(ByVal index As Integer, ByVal item As ClsCorrosion)

        'A blank item copies the last one
        If Me.Count > 0 AndAlso IsMatch(item.Elevation, 0.0) AndAlso IsMatch(item.Corrosion, 0.0) Then
            ' Example: after a row at 50 ft / 0.125 in, a blank row becomes 0 ft / 0.125 in.
            item = Me.Items.Last.Clone
            item.Elevation = 0.0
        End If

        ' The first row always starts at the riser height, whatever elevation was passed.
        If index = 0 Then item.Elevation = RiserHt()

        ' Each item keeps the delegate current at insertion. Later changes to this property do not
        ' reach items already in the list.
        item.FindThickness = FindThickness
        MyBase.InsertItem(index, item)

    End Sub
    ''' <summary>
    ''' Read or write the parameters from/to file
    ''' </summary>
    ''' <param name="prefix">Designator name</param>
    Public Sub FileIO(ByVal prefix As String)

        FileIOExtractionRangeSingle(Me)
        FileIOCollection(Me, prefix & "Cor_", , "_")
        ' Keeps at least one row after reading a file that had none.
        If ReadOrWrite = "READ" AndAlso Me.Count = 0 Then Add(RiserHt(), 0)

    End Sub
    ''' <summary>
    ''' Validate the parameters
    ''' </summary>
    Public Overrides Sub Validate()

        ClearErrorsAll()

        ' With no Riser the Include test is Nothing, so only an empty list stops validation.
        If Me.Count = 0 Or Not Riser()?.Include Then Exit Sub

        'Validate elevation and overlap
        ElevationHelper.ValidateElevationsDescending(Me, NameOf(ClsCorrosion.Elevation))

        ' These names are passed as strings, so renaming those properties breaks the notification
        ' silently.
        RaisePropertyChanged("SaveEnabled")
        RaisePropertyChanged("SaveToolTips")
        ValidateParent()

    End Sub
#End Region

    ''' <summary>
    ''' Find thickness for given elevation
    ''' </summary>
    Public Property FindThickness As ClsRiserDims.FindThicknessDelegate

End Class
