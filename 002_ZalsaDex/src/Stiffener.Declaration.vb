Imports ZalsaDex.Extensions
''' <summary>
''' Adds no members, so all stored data comes from ShapeProperties.
''' </summary>
Partial Public Class Stiffener : Inherits Module_StrucShapes.ShapeProperties : Implements IUserInput

End Class
