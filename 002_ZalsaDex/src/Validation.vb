Imports System.Reflection

Public Module Validation

    ''' <summary>
    ''' Turns off BaseBindinngClass inherited IDataErrorInfo.this validation run on all properties. Must separately click on the specific validation rule on any property requiring validation
    ''' </summary>
    Public Property ValidationGlobal As Boolean = False
    ''' <summary>
    ''' This is a marker attribute with no data, and it is valid only on properties.
    ''' </summary>
    <AttributeUsage(AttributeTargets.Property)>
    Public Class NoGlobalValidate
        Inherits Attribute
    End Class


End Module
