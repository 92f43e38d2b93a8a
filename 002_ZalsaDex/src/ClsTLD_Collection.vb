' Holds the tuned liquid damper inputs as a collection seeded with one damper, which Edit opens
' directly. Weights and the input echo pass through to the base collection only when the global
' device setting is a tuned liquid damper.
Imports ZalsaDex.Reports.Add
Imports System.Windows
Imports ZalsaDex.General

<Serializable> Public Class ClsTLD_Collection
    Inherits StackAttachRangeDoubleCollection(Of ClsTLD)
    Implements IStackWeight, IInputEcho


    Public Function IsTLD() As Boolean
        Return GlobalValretroStack.StackSys.DampCriteria.Vortex_Device = "Tuned Liquid Damper"
    End Function

    Public Sub New()
        Header = "Tuned Liquid Damper"

        ' Seeding one damper gives Edit a First item to open.
        Add(New ClsTLD)
        StackAttachLoadType = "Point"
        Layer = "Dampers & Strakes"
        FileIOKey = "_TLD_"
    End Sub

    Public Overrides Function Edit() As Boolean
        Return WPFUserInput.Edit(First, Header, "Parameters", "Description", "Value", "Units", False, True, True, True, 10, True, Nothing)
    End Function

    Public Overrides Function Weights(TOCLevel As Integer) As Dictionary(Of String, WeightDetails)
        ' Returns Nothing, not an empty dictionary, when no TLD is selected.
        Return If(IsTLD(), MyBase.Weights(TOCLevel), Nothing)
    End Function

    Public Overrides Function InputEcho(TOCLevel As Integer) As ClsOutput_Collection
        Return If(IsTLD(), MyBase.InputEcho(TOCLevel), New ClsOutput_Collection)
    End Function

End Class
