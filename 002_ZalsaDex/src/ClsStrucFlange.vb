' Declaration of the serializable structural flange, attached to the stack as a discrete item with
' point loading, plus Clone. Clone copies inputs into a fresh instance and clones the owned
' objects. Assigning NboltValue after its backing field runs Validate with the copied values.
Imports ZalsaDex.Extensions
Imports ZalsaDex.General.CollectionExtensions

Imports devDept.Eyeshot
Imports devDept.Eyeshot.Entities
Imports devDept.Graphics
Imports devDept.Geometry
Imports devDept.Serialization

<Serializable()> Partial Public Class ClsStrucFlange
    Inherits StackAttachDiscrete
    Implements IUserInput
    Implements IKeyDiagram
    Implements IModelBuild

    ''' <summary>
    ''' The bolt count goes to the field first and is set again through the setter further down; the
    ''' standard flange is cloned only when present.
    ''' </summary>
    Public Function Clone() As ClsStrucFlange
        Dim Flg As New ClsStrucFlange
        With Flg
            .Parent = Parent
            .Elevation = Elevation
            .IsInsideStack.Value = IsInsideStack.Value
            ._nboltValue = _nboltValue
            If StandardFlange IsNot Nothing Then .StandardFlange = StandardFlange.Clone
            .FlangeOD.Value = FlangeOD.Value
            .FlangeBCD.Value = FlangeBCD.Value
            .Dbolt.Value = Dbolt.Value
            .Tf.Value = Tf.Value
            .Twi.Value = Twi.Value
            .Two.Value = Two.Value
            .Angle.Value = Angle.Value
            .Fw.Value = Fw.Value
            .MaterialSpec = MaterialSpec
            .MatlSpec_Flange = MatlSpec_Flange
            .Matl_Bolt = Matl_Bolt.Clone
            .NboltValue = NboltValue
            .FpValue = FpValue
            .KValue = KValue
            .StraddleCenterlines.Value = StraddleCenterlines.Value
            .Tg.Value = Tg.Value
            .Hg.Value = Hg.Value
            .SFlat.Value = SFlat.Value
            .IsAngle.Value = IsAngle.Value
            .IsGusset.Value = IsGusset.Value
            .RisElem_Above = RisElem_Above.Clone()
            .RisElem_Below = RisElem_Below.Clone()
            .RisMatls = RisMatls.Clone
            .Config = Config.Clone
            .Chg_Viewport = Chg_Viewport.Clone
        End With
        Return Flg
    End Function

    Public Overrides ReadOnly Property StackAttachLoadType As String
        Get
            ' Loads from this attachment are treated as a point load.
            Return "Point"
        End Get
    End Property

End Class
