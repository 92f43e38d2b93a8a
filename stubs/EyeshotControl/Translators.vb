' Stand-in for devDept Eyeshot (CAD control and renderer, not to be had here): namespace
' devDept.Eyeshot.Translators. The writers keep their parameters and file name; they export nothing.
Option Strict Off
Imports devDept.Eyeshot
Imports devDept.Eyeshot.Control

Namespace devDept.Eyeshot.Translators

    ''' <summary>Entities and layers to write.</summary>
    Public Class WriteParams
        Public Property Entities As EntityList
        Public Property Layers As LayerKeyedCollection

        Public Sub New(entities As EntityList, layers As LayerKeyedCollection)
            Me.Entities = entities : Me.Layers = layers
        End Sub

        Public Sub New(design As Design)
            Me.New(design.Entities, design.Layers)
        End Sub
    End Class

    Public Class WriteParamsWithUnits
        Inherits WriteParams

        Public Property Units As linearUnitsType

        ''' <summary>
        ''' The blocks argument and flag are dropped; Eyeshot's write parameters also carry the
        ''' blocks to write, but this one keeps only entities, layers and units.
        ''' </summary>
        Public Sub New(entities As EntityList, layers As LayerKeyedCollection, blocks As Object, units As linearUnitsType, flag As Boolean)
            MyBase.New(entities, layers)
            Me.Units = units
        End Sub

        Public Sub New(design As Design)
            MyBase.New(design)
        End Sub
    End Class

    Public Class WriteParamsWithMaterials
        Inherits WriteParamsWithUnits

        Public Sub New(design As Design, flag1 As Boolean, flag2 As Boolean)
            MyBase.New(design)
        End Sub

        Public Sub New(entities As EntityList, layers As LayerKeyedCollection, blocks As Object, materials As Object, units As linearUnitsType, flag As Boolean)
            MyBase.New(entities, layers, blocks, units, flag)
        End Sub
    End Class

    ''' <summary>Base of the file writers: nothing is written.</summary>
    Public MustInherit Class WriteFileAsync
        Inherits WorkUnit

        Public Property Parameters As WriteParams
        Public Property FileName As String

        Protected Sub New(parameters As WriteParams, fileName As String)
            Me.Parameters = parameters : Me.FileName = fileName
        End Sub
    End Class

    Public Class WriteOBJ
        Inherits WriteFileAsync
        Public Sub New(parameters As WriteParamsWithMaterials, fileName As String)
            MyBase.New(parameters, fileName)
        End Sub
    End Class

    Public Class WriteSTL
        Inherits WriteFileAsync
        ''' <summary>
        ''' The ascii argument is ignored, so the choice between ASCII and binary STL has no effect
        ''' here.
        ''' </summary>
        Public Sub New(parameters As WriteParamsWithUnits, fileName As String, Optional ascii As Boolean = False)
            MyBase.New(parameters, fileName)
        End Sub
    End Class

    Public Class WriteWebGL
        Inherits WriteFileAsync
        Public Sub New(parameters As WriteParamsWithMaterials, fileName As String, flag As Boolean, Optional arg1 As Object = Nothing, Optional arg2 As Object = Nothing)
            MyBase.New(parameters, fileName)
        End Sub
    End Class

    Public Class WriteSTEP
        Inherits WriteFileAsync
        Public Sub New(parameters As WriteParamsWithUnits, fileName As String)
            MyBase.New(parameters, fileName)
        End Sub
    End Class

    Public Class WriteIGES
        Inherits WriteFileAsync
        Public Sub New(parameters As WriteParamsWithUnits, fileName As String)
            MyBase.New(parameters, fileName)
        End Sub
    End Class

End Namespace
