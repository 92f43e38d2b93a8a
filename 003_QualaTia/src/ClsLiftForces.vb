' Holds one lift point's cable load at one lift angle and derives its force components from it.
' The constructor stores the lift point, angle, tension and cable vector, and every derived unit
' property recomputes its value on each read through a BaseOverrideGet lambda. Global components
' scale the tension by the normalized cable vector. Local components scale it by a direction built
' from the lift point's first cable vector, rotated through the selected lug's stack rotation, the
' lift point's rotation and the lift angle about the lug's weak axis. CraneNo, LiftPtNo and the
' local forces read LiftPoint, so it should be set before they are read.
Imports devDept.Geometry
Imports ZalsaDex
Imports ZalsaDex.Units

<Serializable>
Public Class ClsLiftForces

#Region "Properties"

    Private _LiftPoint As ClsLiftPt

    Public Property LiftPoint As ClsLiftPt
        Get
            Return _LiftPoint
        End Get
        Set
            _LiftPoint = Value
        End Set
    End Property

    Public Property LiftAngle As New Angular(Me, "Lift Angle", "Lift Angle")

    Private _VectorCable As Vector3D

    Public Property VectorCable As Vector3D
        Get
            Return _VectorCable
        End Get
        Set
            _VectorCable = Value
        End Set
    End Property

    Public Property CableTension As New Force(Me, "Cable Tension", "Cable Tension")

    Public ReadOnly Property DescriptionLoad As String
        Get
            Return $"Lift Angle {LiftAngle.DisplayValueFormatted}°"
        End Get
    End Property

    Public ReadOnly Property LoadNum As New [Integer](Me, "Load #", "Load Number") With {.BaseOverrideGet = Function(x As ClsLiftForces) LiftSys.LiftIndex(x.LiftAngle.Degrees.Value)}

    Public ReadOnly Property CraneNo As New [Integer](Me, "Crane Number", "Crane Number") With {.BaseOverrideGet = Function(x As ClsLiftForces) x.LiftPoint.CraneNum}

    Public ReadOnly Property LiftPtNo As New [Integer](Me, "Lift Point Number", "Lift Point Number") With {.BaseOverrideGet = Function(x As ClsLiftForces) x.LiftPoint.LiftPtNum}

    ''' <summary>
    ''' This is the length of the stored, unnormalized cable vector, so it is not affected by the
    ''' normalizing in VectorGlobal.
    ''' </summary>
    Public ReadOnly Property CableLength As New Length(Me, "Cable Length", "Cable Length") With {.BaseOverrideGet = Function(x As ClsLiftForces) x.VectorCable.Length, .SetDefaultFeetMeters = True}

    ''' <summary>
    ''' Each component is the tension in pounds times one component of a unit vector. For example,
    ''' 1000 lb along (0.6, 0, 0.8) gives 600 and 800.
    ''' </summary>
    Public ReadOnly Property FxLocal As New Force(Me, Html.Subscript("F", "lx"), "Local Force in X direction") With {.BaseOverrideGet = Function(x As ClsLiftForces) x.CableTension.Pounds * x.VectorLocalLug.X}

    Public ReadOnly Property FyLocal As New Force(Me, Html.Subscript("F", "ly"), "Local Force in Y direction") With {.BaseOverrideGet = Function(x As ClsLiftForces) x.CableTension.Pounds * x.VectorLocalLug.Y}

    Public ReadOnly Property FzLocal As New Force(Me, Html.Subscript("F", "lz"), "Local Force in Z direction") With {.BaseOverrideGet = Function(x As ClsLiftForces) x.CableTension.Pounds * x.VectorLocalLug.Z}

    Public ReadOnly Property FxGlobal As New Force(Me, Html.Subscript("F", "gx"), "Global Force in X direction") With {.BaseOverrideGet = Function(x As ClsLiftForces) x.CableTension.Pounds * x.VectorGlobal.X}

    Public Property FyGlobal As New Force(Me, Html.Subscript("F", "gy"), "Global Force in Y direction") With {.BaseOverrideGet = Function(x As ClsLiftForces) x.CableTension.Pounds * x.VectorGlobal.Y}

    Public ReadOnly Property FzGlobal As New Force(Me, Html.Subscript("F", "gz"), "Global Force in Z direction") With {.BaseOverrideGet = Function(x As ClsLiftForces) x.CableTension.Pounds * x.VectorGlobal.Z}

    Public ReadOnly Property VectorLocalLug As Vector3D
        Get
            ' Without a lift point this returns a default vector instead of dereferencing null.
            If LiftPoint Is Nothing Then Return New Vector3D
            ' Only the first cable vector of the lift point is used.
            Dim VecLocal = LiftPoint.VectorLiftCable(0)
            Dim LugNum = LiftPoint.LugNum
            ' LugNum is 1-based, so LugNum 3 uses Lugs(2). A value of -99, zero, or anything past
            ' the lug count skips the rotation and leaves the cable vector only normalized.
            If LugNum <> -99 AndAlso Lugs.Count >= LugNum AndAlso LugNum > 0 Then
                Dim Lug = Lugs(LugNum - 1)

                'Added at Lug & LiftPoint Level
                Dim AngleX = Lug.SelectedLug.StackRotation.X.ToRadians + LiftPoint.RotationX.Radians
                Dim AngleY = Lug.SelectedLug.StackRotation.Y.ToRadians + LiftPoint.RotationY.Radians
                Dim AngleZ = Lug.SelectedLug.StackRotation.Z.ToRadians + LiftPoint.RotationZ.Radians

                Dim TranX As New Transformation
                TranX.Rotation(AngleX, Vector3D.AxisX)
                Dim TranY As New Transformation
                TranY.Rotation(AngleY, Vector3D.AxisY)
                Dim TranZ As New Transformation
                TranZ.Rotation(AngleZ, Vector3D.AxisZ)
                ' This composite turns the lug's weak axis into its rotated orientation, which is
                ' the axis the pin rotation uses.
                Dim Rotation As Transformation = TranZ * TranY * TranX
                Dim VectorWeak = CType(Lug.SelectedLug.AxisWeak.Clone, Vector3D)
                VectorWeak.TransformBy(Rotation)

                'Added at Pin Level
                Dim TransPin As New Transformation
                ' The lift angle swings the cable about the rotated weak axis.
                TransPin.Rotation(LiftAngle.Radians, VectorWeak)

                ' The three axis rotations and the pin rotation are combined into one transform
                ' and applied to the cable vector.
                Dim RotationTotal = TranX * TranY * TranZ * TransPin

                VecLocal.TransformBy(RotationTotal)
            End If
            VecLocal.Normalize()
            Return VecLocal

        End Get
    End Property

    Public ReadOnly Property VectorGlobal As Vector3D
        Get
            ' The vector is cloned first so that normalizing leaves VectorCable at full length for
            ' CableLength.
            Dim VecTemp = VectorCable.Clone
            VecTemp.Normalize()
            Return VecTemp
        End Get
    End Property
#End Region

#Region "Methods"
    Public Sub New()

    End Sub

    ''' <summary>
    ''' The angle is given in degrees and the tension in pounds. Both are written through the unit
    ''' objects' Value so the other units can be read from them.
    ''' </summary>
    Public Sub New(_LiftPoint As ClsLiftPt, _LiftAngleDeg As Double, _CableTensionPounds As Double, _CableVector As Vector3D)
        LiftPoint = _LiftPoint
        LiftAngle.Degrees.Value = _LiftAngleDeg
        CableTension.Pounds.Value = _CableTensionPounds
        VectorCable = _CableVector
    End Sub
#End Region

End Class
