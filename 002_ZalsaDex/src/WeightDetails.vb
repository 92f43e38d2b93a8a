' Records one stack component's weight result: its load type, name, weight, COG elevation, joint
' loads and output tables, usually filled in together by the full constructor. VerticalLoad is
' recomputed from MemberJointLoads on every read rather than stored.
Imports System.ComponentModel

<Serializable>
Public Class WeightDetails
    Inherits WPFNotificationsBaseRiser

#Region "Properties"
    'Individual Properties
    Public Property StackComponent As String
    Property StackComponentUI As UIString = New UIString(Me, NameOf(StackComponent), "Stack Component", "", NameOf(StackComponentUI))

    Public Property Weight As Double
    Property WeightUI As UIEntry = New UIEntry(Me, NameOf(Weight), PublicConst.UITypes.DoubleU, PublicUnits.Unit.Weight.Lb_Kg.Places0, NameOf(Weight), "", NameOf(WeightUI))

    Public Property COG As Double
    Property COGUI As UIEntry = New UIEntry(Me, NameOf(COG), PublicConst.UITypes.DoubleU, PublicUnits.Unit.Elevation.Flex3, "COG Elevation", "", NameOf(COGUI))

    'Vertical Load
    Public MemberJointLoads As ClsRisMembJointLoad_Collection = New ClsRisMembJointLoad_Collection
    Public ReadOnly Property VerticalLoad As Double
        'Multiplies any list loads by length, and adds jt loads
        Get
            Dim retVal As Double = 0.0

            ' Items of type "Member Uniform Load" add load per length times their span. Every
            ' other item adds its joint load. Example: a uniform load of 10 from elevation 30 to
            ' 50 adds 10 × 20 = 200.
            For Each Item In MemberJointLoads
                Select Case Item.LoadingType
                    Case "Member Uniform Load"
                        retVal += Item.UniformLoad * (Item.ElevTop - Item.ElevBot)
                    Case Else
                        retVal += Item.JtLoad
                End Select
            Next

            Return retVal
        End Get
    End Property
    Property VerticalLoadUI As UIEntry = New UIEntry(Me, NameOf(VerticalLoad), PublicConst.UITypes.DoubleU, PublicUnits.Unit.Weight.Lb_Kg.Places0, "Vertical Load", "", NameOf(VerticalLoadUI))

    ''' <summary>
    ''' When the constructor gets no dynamic collection, this field refers to the same collection
    ''' object as MemberJointLoads.
    ''' </summary>
    Public MemberJointLoadsDynamic As ClsRisMembJointLoad_Collection = New ClsRisMembJointLoad_Collection

    Public Property LoadType As String = "Dead"

    Public WeightTable As ClsOutput_Collection = New ClsOutput_Collection
    ''' <summary>
    ''' No constructor sets WeightTableLive, so it stays an empty collection unless it is assigned
    ''' from outside.
    ''' </summary>
    Public WeightTableLive As ClsOutput_Collection = New ClsOutput_Collection
#End Region

#Region "Constructors"
    ''' <summary>
    ''' The parameterless constructor keeps the field defaults: LoadType "Dead" and new empty
    ''' collections.
    ''' </summary>
    Public Sub New()
    End Sub

    Public Sub New(_LoadType As String, _StackComponent As String, _Weight As Double, _COG As Double, _MemberJointLoads As ClsRisMembJointLoad_Collection, _WeightTable As ClsOutput_Collection, Optional _MemberJointLoadsDynamic As ClsRisMembJointLoad_Collection = Nothing)
        LoadType = _LoadType
        StackComponent = _StackComponent
        Weight = _Weight
        COG = _COG
        MemberJointLoads = _MemberJointLoads
        ' The two-argument If returns the dynamic collection when it is not Nothing, and the
        ' static one otherwise.
        MemberJointLoadsDynamic = If(_MemberJointLoadsDynamic, _MemberJointLoads)
        WeightTable = _WeightTable
    End Sub

#End Region

End Class
