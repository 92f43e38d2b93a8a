' Shared Type handles for Eyeshot's diametric, radial and linear dimensions, text, solid and line
' entities, giving one place to compare an entity's runtime type against.
Imports devDept.Eyeshot.Entities
<Serializable> Public Class EntityTypes
    Public Shared ReadOnly Diameter As Type = GetType(DiametricDim)
    Public Shared ReadOnly Radius As Type = GetType(RadialDim)
    Public Shared ReadOnly Dimension As Type = GetType(LinearDim)
    Public Shared ReadOnly Text As Type = GetType(devDept.Eyeshot.Entities.Text)
    Public Shared ReadOnly Solid As Type = GetType(devDept.Eyeshot.Entities.Solid)
    Public Shared ReadOnly Line As Type = GetType(devDept.Eyeshot.Entities.Line)
End Class
