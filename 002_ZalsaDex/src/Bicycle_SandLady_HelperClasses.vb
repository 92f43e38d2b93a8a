' Declares a discrete stack attachment that implements IUserInput, plus a collection of them set
' up for point loads.
Imports Devdept.Eyeshot.Entities

Partial Public Class ClsGuyLug
    Inherits ZalsaDex.StackAttachDiscrete
    Implements IUserInput

End Class

Public Class ClsGuyLug_Collection
    Inherits ZalsaDex.StackAttachDiscreteCollection(Of ZalsaDex.ClsGuyLug)

    ''' <summary>
    ''' The base constructor runs first, then these settings are applied to each new collection.
    ''' </summary>
    Public Sub New()
        MyBase.New()
        Header = "Guy Lug(s)"
        StackAttachLoadType = "Point"
        FileIOKey = "_GUYLUG_"
    End Sub

End Class
