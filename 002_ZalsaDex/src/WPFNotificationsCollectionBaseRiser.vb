' Provides the base for collections of drawable items that belong to a riser. It offers the same
' riser lookups and RiserHt behavior as the single-item base. Here, though, the riser comes only
' from the parent chain, and several members dereference it without a null check. Entities merges
' the geometry of every item into one list, and ButtonText shows the item count.
Imports devDept.Eyeshot

<Serializable>
Public MustInherit Class WPFNotificationsCollectionBaseRiser(Of T As IEyeshotEntity)
    Inherits WPFNotificationsCollectionBase(Of T)
    Implements IEyeshotEntity

    ''' <summary>
    ''' Height used only while no parent riser exists.
    ''' </summary>
    Private _RiserHt As Double

#Region "Properties - Ht, StackHt, Codes, Parents"
    Public Function Riser() As ClsRiser
        ' Only the nearest ClsRiser ancestor counts; there is no explicit or stack-system fallback
        ' here.
        Return FindParent(Of ClsRiser)(Me)
    End Function

    Protected Function RiserName() As String
        ' Requires a parent riser; there is no null guard.
        Return Riser.Name
    End Function

    Protected Function RisElems() As ClsRisElem_Collection
        Return Riser.RisElems
    End Function

    <Extensions.NoClone>
    Public Property RiserHt As Double
        Get
            ' Unlike the setter alone, reads also return Demo_Stack_Ht under the "Demo" license,
            ' whatever was stored.
            Return If(SecurityLibrary.LicenseLevel <> "Demo", If(Riser Is Nothing, _RiserHt, Riser.Ht), SecurityLibrary.Demo_Stack_Ht())
        End Get
        Set(value As Double)
            If SecurityLibrary.LicenseLevel = "Demo" Then value = SecurityLibrary.Demo_Stack_Ht()
            If Riser IsNot Nothing Then
                Riser.Ht = value
            Else
                _RiserHt = value
            End If

            ' Revalidates because contained elevations depend on this height.
            Validate()
        End Set
    End Property
    Public Function IsRiser() As Boolean
        Dim riserItem As ClsRiser = Riser()
        If riserItem Is Nothing Then Return False
        ' Both the riser's Include flag and a nonzero height are required.
        Return riserItem.Include And IsNotZero(RiserHt)
    End Function
    Protected Function Liner() As ClsLiner
        Return FindParent(Of ClsLiner)(Me)
    End Function

    Protected Function IsLiner() As Boolean
        Return Riser IsNot Nothing AndAlso Extensions.[In](Riser.RiserType, {"Liner "})
    End Function
    Protected Function LinerInputs() As ClsLinerInputs
        Return Liner()?.LinerInputs
    End Function

    Public Function StackHt() As Double
        ' Yields 0 when there is no stack system.
        Return If(StackSys IsNot Nothing, StackSys.StackHt(), 0)
    End Function
    ''' <summary>
    ''' A plain stored value here, not read from StackSys as in the single-item base.
    ''' </summary>
    Property Codes As ClsCodes

    Protected Function IsMainStack() As Boolean
        Return Riser Is Nothing OrElse Extensions.[In](Riser.RiserType, {"Stack "})
    End Function

    Protected Overridable Function FindOD(Elev As Double, Optional DefaultValueFeet As Double = 0) As Units.Length
        ' Returns Nothing when there is no riser.
        Return Riser?.Dims.FindOD(Elev, DefaultValueFeet)
    End Function

    Public Overridable Function FindID(Elev As Double, Optional DefaultValueFeet As Double = 0) As Units.Length
        Return Riser?.Dims.FindID(Elev, DefaultValueFeet)
    End Function

    Protected Overridable Function FindThk(Elev As Double, IsCorroded As Boolean, Optional DefaultValueInches As Double = 0) As Units.Length
        ' Requires a parent riser; there is no null guard.
        Return Riser.Dims.FindThk(Elev, IsCorroded, DefaultValueInches)
    End Function

    Protected Overridable Function FindCor(Elev As Double, Optional DefaultValueInches As Double = 0) As Units.Length
        ' Requires a parent riser; there is no null guard.
        Return Riser.Dims.FindCor(Elev, DefaultValueInches)
    End Function

    Public Overridable Function FindMaterial(Elev As Double) As ClsRisMatl
        If Riser Is Nothing Then Return New ClsRisMatl
        Dim tempRisMatl As ClsRisMatl = ElevationFinder.FindAtElevation(Of ClsRisMatl)(Riser.RisMatls, Elev)
        ' An empty material stands in for "no match", so callers never get Nothing.
        Return If(tempRisMatl, New ClsRisMatl)
    End Function
#End Region

    Public Overridable ReadOnly Property ButtonText As String
        Get
            ' For example, a collection of 3 items shows "Quantity = 3".
            Return $"Quantity = {Count}"
        End Get
    End Property
    Property EntitiesChanged As Boolean = False Implements IEyeshotEntity.EntitiesChanged
    Property Visible As Boolean = True Implements IEyeshotEntity.Visible
    Property Layer As String = Nothing Implements IEyeshotEntity.Layer
    Property LayerElevations As String = Nothing Implements IEyeshotEntity.LayerElevations
    Public Overridable Function Entities(Optional Adjust As ClsEntitiesAdjust = Nothing) As EntityList Implements IEyeshotEntity.Entities
        Dim newentities As New EntityList
        For Each item As T In Me
            Dim enties As EntityList = item.Entities(Adjust)
            ' Adds only non-empty item lists, so the result is the concatenation of all item
            ' geometry in collection order.
            If enties.HasItems Then newentities.AddRange(enties)
        Next
        Return newentities
    End Function

#Region " Other Static or Conditional Properties "
    Protected Function IsDetailedOutputFunc() As Boolean
        ' Reads the detailed-output flag of the current stress code via the stack system.
        Return StackSys?.Codes?.CurrentStress?.IsDetailedOutput
    End Function
#End Region
End Class
