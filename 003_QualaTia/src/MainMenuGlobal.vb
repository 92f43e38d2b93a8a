' Holds one lift system that the whole application shares. Lugs, LiftPts and RotationAxis pass
' straight through to it, so assigning a new LiftSys changes what they return.
Imports ZalsaDex

Public Module MainMenuGlobal
    Public Property LiftSys As New ClsLiftSys
    Public Property Lugs As ClsLug_Collection
        Get
            Return LiftSys.Lugs
        End Get
        Set(value As ClsLug_Collection)
            LiftSys.Lugs = value
        End Set
    End Property
    Public Property LiftPts As ClsLiftPtCollection
        Get
            Return LiftSys.LiftPts
        End Get
        Set(value As ClsLiftPtCollection)
            LiftSys.LiftPts = value
        End Set
    End Property
    Public ReadOnly Property RotationAxis As Devdept.Geometry.Vector3D
        Get
            Return LiftSys.RotationAxis
        End Get
    End Property
End Module
