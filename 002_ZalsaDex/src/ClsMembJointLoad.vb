''' <summary>
''' Holds one load on a member or joint. AddMembUni and AddJointLd fill the same fields on this
''' instance and record the kind in LoadingType, so whether Number is a member or joint number
''' depends on that label. ApplyFactor returns the Clone result with Load multiplied by the factor.
''' </summary>
<Serializable()> Public Class ClsMembJointLoad

  Public Property Desc As String
  Public Property LoadingType As String 'Member or joint
  Public Property LoadType As String
  Public Property Number As Integer
  Public Property Load As Double

  Sub AddMembUni(_Desc As String, _MemberNumber As Integer, _UniformLoad As Double, _LoadType As String)
    LoadingType = "Member Uniform Load"
    Desc = _Desc
    Number = _MemberNumber
    Load = _UniformLoad
    LoadType = _LoadType

  End Sub

  Sub AddJointLd(_Desc As String, _JointNumber As Integer, _JointLoad As Double, _LoadType As String)
    LoadingType = "Joint Load"
    Desc = _Desc
    Number = _JointNumber
    Load = _JointLoad
    LoadType = _LoadType

  End Sub

  Function ApplyFactor(Factor As Double) As ClsMembJointLoad
    ApplyFactor = Me.Clone()
    ApplyFactor.Load *= Factor
  End Function

End Class
