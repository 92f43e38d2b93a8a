' Holds the user-entered liner layout (count, optional center liner, radial distance and
' first-liner angle) and turns it into liner positions and nozzle angles. Each input lives in a
' Units entry built in the constructor, and the visibility of each entry except the quantity
' depends on Quantity. A change to the quantity entry is pushed to the nozzles of the enclosing
' ClsLiner. CenterPoints and Orientations both put an optional liner at the origin and spread the
' rest evenly around a circle starting at Orientation. Validate checks RadialDist against a
' minimum derived from the riser's maximum outside diameter, and FileIO stores the four values
' under a shared prefix.
Imports System.ComponentModel
Imports devDept.Eyeshot.Translators
Imports MigraDoc.DocumentObjectModel
<Serializable()>
Public Class ClsLinerInputs
    Inherits WPFNotificationsBaseRiser
    Implements IUserInput

    'Properties and UIEntries
    ''' <summary>
    ''' Constructor
    ''' </summary>
    Public Sub New()
        ' Set up quantity backing field and UIEntry
        _QuantityUI = New Units.Integer(Me, "N", "Quantity of Liners",
                    "Enter the quantity of liners where each liner will be the same diameter and thickness. " &
                    "If one (1) is entered, the center line of the liner is assumed to coincide with the center line of the main stack. " &
                    "If two (2) or more are entered, then the liners are assumed to be in a symmetrical pattern." _
                    , PublicConst.Sign.UnSigned, "QuantityUI") With {
       .BaseOverrideSet = Sub(X As ClsLinerInputs, Y As Double)
                              ' Setting the quantity runs UpdateQuantity, so the nozzle
                              ' orientation counts follow the liner count.
                              X.UpdateQuantity()
                          End Sub}

        ' Set up Radial Distance backing field and UIEntry
        _RadialDist = New Units.Length(Me, "R",
                    "Radial distance to center line of liner",
                    "Enter the radial distance from the center line of the main stack to the center line of the liner.",
                    PublicConst.Sign.UnSigned, "RadialDist") With {
        .SetVisibility = Function(X As ClsLinerInputs) New Boolean?(X.Quantity > 1)}

        ' Set up is center backing field and UIEntry
        _IsCenter = New Units.Boolean(Me, "IsCenter",
                    "Is there a center liner",
                    "Check if there will be a single liner at the center-line of the main stack. This option is only visible when there are 3 or more liners specified.",
                    "IsCenter") With {
       .SetVisibility = Function(X As ClsLinerInputs) New Boolean?(X.Quantity > 2)}

        ' Set up Orientation backing field and UIEntry
        _Orientation = New Units.Angular(Me, "Orientation",
                                         "Orientation of First Liner",
                                         "Enter the orientation of the first liner. Please note that this is only used for the graphical representation, it doesn't have any impact on the actual calculations.",
                                         PublicConst.Sign.UnSigned, "Orientation") With {
            .SetVisibility = Function(X As ClsLinerInputs) New Boolean?(X.Quantity > 1)}

        ' Defaults must run after every entry is built, because it writes through QuantityUI and
        ' IsCenter.
        Defaults()
    End Sub
    ''' <summary>
    ''' Set defaults
    ''' </summary>
    Private Sub Defaults()
        Quantity = 1
        IsCenter.Value = False
        ' Clears the re-entry guard that Validate checks first.
        DisableValidation = False
    End Sub
    Private Function QuantityArray() As Integer
        ' Counts the liners on the ring, leaving out the center liner when there are three or
        ' more. For example, Quantity 4 with IsCenter gives 3.
        Return If((Quantity > 2 And IsCenter.Value) = True, Quantity - 1, Quantity)
    End Function
    Public Property Quantity As Integer
        Get
            ' Quantity has no field of its own. It reads and writes the entry's value, and CInt
            ' rounds any fractional value.
            Return CInt(QuantityUI.Value)
        End Get
        Set(value As Integer)
            QuantityUI.Value = value
        End Set
    End Property
    Public Property QuantityUI As Units.Integer
    ''' <summary>
    ''' Update nozzle information depending on Quantity of liners option
    ''' </summary>
    Public Sub UpdateQuantity()
        ' Update nozzles to matcht number of liners if changed
        Dim myliner As ClsLiner = Parents.FindParent(Of ClsLiner)(Me)
        ' Without an enclosing ClsLiner there are no nozzles to update.
        If myliner Is Nothing Then
            Return
        End If

        ' Now update orientation 
        myliner.NozzleCol.ForEach(Sub(X) X.Orientations.Quantity = Quantity)
    End Sub
    ''' <summary>
    ''' Radial distance from centerline of stack to centerline of liner.
    ''' </summary>
    Public Property RadialDist As Units.Length
    ''' <summary>
    ''' Is there a liner at the center line of the stack
    ''' </summary>
    Public Property IsCenter As Units.Boolean
    ''' <summary>
    ''' Angle to orient first nozzle
    ''' </summary>
    Public Property Orientation As Units.Angular
    Public Overrides ReadOnly Property ButtonText As String
        Get
            Dim S1, S2, S3 As String
            ' Each part appears only when its entry is visible: the center flag from three liners,
            ' and the radius and orientation from two.
            S1 = If(Quantity >= 3, String.Format(",Center = {0}", IsCenter.Value), "")
            S2 = If(Quantity >= 2, String.Format(",Radial = {0}", RadialDist.DisplayUnit), "")
            S3 = If(Quantity >= 2, String.Format(",Orientation = {0}", Orientation.Degrees), "")
            Return String.Format("Qty = {0}{1}{2}{3}", Quantity, S1, S2, S3)
        End Get
    End Property
    Public Overridable ReadOnly Property UserInput As IEnumerable(Of IEntry) Implements IUserInput.UserInput
        Get
            Return {QuantityUI, IsCenter, RadialDist, Orientation}
        End Get
    End Property
    Public ReadOnly Property Help(Optional TOCLevel As Integer = 0, Optional HeaderTextHorizontalAlignment As System.Windows.HorizontalAlignment = System.Windows.HorizontalAlignment.Center) As ClsOutput_Collection Implements IUserInput.Help
        Get
            Return New ClsOutput_Collection
        End Get
    End Property

    Public Overrides Sub FileIO(ByVal prefix As String)
        ' Extends the caller's prefix so the keys are grouped. For example, "A_" gives
        ' "A_LinerInputs_Quantity".
        prefix = prefix & "LinerInputs_"
        QuantityUI.All.LineIO(prefix & "Quantity", 0.0)
        IsCenter.All.LineIO(prefix & "IsCenter", False)
        ' RadialDist is stored through its inch value and Orientation through degrees, whatever
        ' unit is displayed.
        RadialDist.Inches.LineIO(prefix & "RadialDist", 0.0)
        Orientation.Degrees.LineIO(prefix & "Orientation", 0.0)
    End Sub
    Public Overrides Sub Validate()
        ' Re-entry guard: raising PropertyChanged below may lead back into Validate, which then
        ' returns at once instead of looping.
        If DisableValidation Then Return
        DisableValidation = True
        ClearErrorsAll()
        ' Errors were cleared first, so only this check can flag RadialDist: it must be at least
        ' MinimumRadialDistance.
        RadialDist.ValueMeets(">=", MinimumRadialDistance(), "", True, False, 0.01)
        RaisePropertyChanged("IsCenter")
        RaisePropertyChanged("RadialDist")
        RaisePropertyChanged("Orientation")
        RaisePropertyChanged("QuantityUI")
        DisableValidation = False
    End Sub
    Public Overrides Function Edit() As Boolean
        Return WPFUserInput.Edit(Me, "Liner(s) Quantity and Configuration", "Parameters", "Description", "Value", "Units", True, True, True, True, 10, True, Nothing)
    End Function
    ''' <summary>
    ''' Returns an array containing liner center points.
    ''' </summary>
    Public Function CenterPoints() As List(Of devDept.Geometry.Vector3D)
        Dim Result As New List(Of devDept.Geometry.Vector3D)
        ' A center point at the origin is added for a single liner, or for three or more liners
        ' with IsCenter set. With two liners IsCenter is ignored.
        If Quantity = 1 Or (Quantity > 2 AndAlso IsCenter.Value) Then
            ' If the center liner is required then set that point
            Result.Add(New devDept.Geometry.Vector3D(0, 0, 0))
        End If
        If Quantity > 1 Then
            Dim QtyArray As integer = If((Quantity > 2 And IsCenter.Value) = True, Quantity - 1, Quantity)
            For i = 0 To QtyArray - 1
                ' Ring angles are evenly spaced and offset by Orientation. With Quantity 4 and no
                ' center liner the angles are 0, 90, 180 and 270 degrees. With Quantity 4 and a
                ' center liner, QtyArray is 3, giving 0, 120 and 240 degrees plus the origin
                ' point.
                Dim tempOrientation As Units.Angular = Units.Angular.From.Radians(i * 2 * Math.PI / QtyArray + Orientation.Radians)
                ' Points lie in the X-Z plane with Y zero, in feet: X is R·cos θ and Z is −R·sin
                ' θ.
                Result.Add(New devDept.Geometry.Vector3D(RadialDist.Feet * Math.Cos(tempOrientation.Radians),
                                                         0,
                                                           -RadialDist.Feet * Math.Sin(tempOrientation.Radians)))
            Next
        End If
        Return Result
    End Function
    ''' <summary>
    ''' List of orientations for liner nozzles 
    ''' </summary>
    Public Function Orientations() As List(Of Double)
        Dim Result As New List(Of Double)
        If Quantity = 1 Or (Quantity > 2 AndAlso IsCenter.Value) Then
            ' If the center liner is required then set that point
            Result.Add(0)
        End If
        If Quantity > 1 Then
            Dim QtyArray As integer = If((Quantity > 2 And IsCenter.Value) = True, Quantity - 1, Quantity)
            For i = 0 To QtyArray - 1
                ' Gives the same angles as CenterPoints, in degrees and in the same order (center
                ' first). They are not wrapped, so two liners at Orientation 300 give 300 and 480.
                Result.Add(360 * i / QtyArray + Orientation.Degrees)
            Next
        End If
        Return Result
    End Function

    Private Function MinimumRadialDistance() As Units.Length
        ' With no riser there is no diameter to keep clear of, so any distance passes.
        If Riser Is Nothing Then Return Units.Length.From.Feet(0)
        ' Half the riser's maximum outside diameter, so OD is a radius in feet (r below).
        Dim OD As Double = Riser.Dims.MaximumOD.Feet / 2
        If Quantity <= 1 Then
            Return Units.Length.From.Feet(0)
        ElseIf Quantity = 2 Then
            ' Two opposite liners sit 2R apart, so R ≥ r keeps them from overlapping.
            Return Units.Length.From.Feet(OD)
        ElseIf Quantity = 3 And IsCenter.Value Then
            ' The diameter of the main stack and liner must touch
            Return Units.Length.From.Feet(OD * 2)
        Else
            ' For n ring liners, neighbours are 2R·sin(π/n) apart, so R ≥ r/sin(π/n). For example,
            ' r = 1 ft and n = 4 gives R ≥ 1.414 ft. With a center liner, R ≥ 2r also applies, so
            ' n = 3 gives max(2, 1.155) = 2 ft.
            If IsCenter.Value Then
                'Liner touches main stack and next liner
                Return Units.Length.From.Feet(Math.Max(OD * 2, (OD / Math.Sin((2 * Math.PI) / (2 * QuantityArray)))))
            Else
                'Liners touch
                Return Units.Length.From.Feet((OD / Math.Sin((2 * Math.PI) / (2 * QuantityArray))))
            End If
        End If
    End Function

End Class
