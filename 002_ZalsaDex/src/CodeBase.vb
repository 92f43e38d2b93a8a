''' <summary>
''' Base for riser code checks: it looks up the selected riser by RiserName in the global stack and
''' exposes its elements, stiffening rings, FEA model, configuration and load collections to derived
''' classes. The lookups use null-conditional chains, so a missing stack, riser, FEA or config
''' yields Nothing or a default rather than an exception. CloneCodeBase copies this state into a new
''' instance that a derived class supplies.
''' </summary>
<Serializable>
Public Class CodeBase : Inherits WPFNotificationsBaseRiser

    Sub New()
        ' The riser lookup is by this exact name, trailing space included.
        RiserName = "Stack "
    End Sub

#Region "Base References"

    Public Property RiserName As String
    Protected ReadOnly Property RiserSelected As ClsRiser
        Get
            ' Re-resolved on each access, so changing RiserName switches the riser that every
            ' derived property uses.
            Return GlobalValretroStack.StackSys?.GetRiser(RiserName)
        End Get
    End Property
    Protected ReadOnly Property RisElems As ClsRisElem_Collection
        Get
            Return RiserSelected?.RisElems
        End Get
    End Property
    Protected ReadOnly Property RiserType As String
        Get
            Return Riser?.RiserType
        End Get
    End Property
    Protected ReadOnly Property RiserStiffRings As RiserStiffeningRingCol
        Get
            Return RiserSelected?.RiserStiffRings
        End Get
    End Property
    Public Overridable Property FEA As ClsRisFEA
    Protected ReadOnly Property Config As ClsConfig
        Get
            Return FEA?.Config
        End Get
    End Property

    Protected ReadOnly Property IsPressure As Boolean
        Get
            ' When FEA is Nothing the null-conditional result is Nothing, which converts to False
            ' in a Boolean property; IsCorroded behaves the same when Config is missing.
            Return FEA?.IsPressure()
        End Get
    End Property
    Protected ReadOnly Property IsHot As Boolean
        Get
            ' With no config the riser is taken as hot.
            Return If(Config?.IsHot, True)
        End Get
    End Property
    Protected ReadOnly Property IsCorroded As Boolean
        Get
            Return Config?.Corroded
        End Get
    End Property

    Public Function Member(RisElem As ClsRisElem) As ClsMemb
        ' Matches the element's member number against the FEA members; a missing FEA or member
        ' list gives Nothing, which then also flows through JointStart and JointEnd.
        Return FEA?.Members?.FindInst(RisElem.MembNum)
    End Function
    Public Function JointStart(RisElem As ClsRisElem) As ClsJoint
        Return Member(RisElem)?.JointStart
    End Function
    Public Function JointEnd(RisElem As ClsRisElem) As ClsJoint
        Return Member(RisElem)?.JointEnd
    End Function

    Protected Property PrimaryLoads As ClsLoadPrimary_Collection
    Protected Property ComboLoads As ClsLoadCombo_Collection
    Public ReadOnly Property ASD As Boolean
        Get
            ' With no combination loads the check defaults to ASD.
            Return If(ComboLoads?.ASD, True)
        End Get
    End Property
    Public Property IsLiftAnal As Boolean
    Protected Property WindPress As List(Of Double)

    Protected Property TreatConesAsStiffeners As Boolean = False

#End Region

#Region "Base Properties"
    Public Property WorstRisStresses As ClsWorstRisStress_Collection
    Protected Property DynMode_Vortex As ClsDynMode

#End Region

#Region "Base Methods"
    ''' <summary>
    ''' Copies the name and flags and clones the FEA, load, vortex-mode and wind-pressure objects
    ''' into the given instance; members left as Nothing stay Nothing, and properties derived from
    ''' RiserName resolve again in the clone.
    ''' </summary>
    Public Overridable Sub CloneCodeBase(NewClone As CodeBase)
        With NewClone
            .RiserName = RiserName
            .FEA = FEA?.Clone
            .PrimaryLoads = PrimaryLoads?.Clone
            .ComboLoads = ComboLoads?.Clone
            .DynMode_Vortex = DynMode_Vortex?.Clone
            .IsLiftAnal = IsLiftAnal
            .WindPress = WindPress?.Clone
            .TreatConesAsStiffeners = TreatConesAsStiffeners
        End With
    End Sub
#End Region

End Class
