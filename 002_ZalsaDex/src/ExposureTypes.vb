' Keeps exposure categories B, C and D as a selectable list, each built with the same standard
' string ("ASCE 7-05" unless one is passed in). Both constructors add the items in the order B, C,
' D, so index 1 is C and C starts as the current item. UpdateSelectedItem changes the selection by
' name. The default Help property joins one help block per category into a single output
' collection.
Imports System.ComponentModel
Imports System.Windows
Imports System.Windows.Media
Imports ZalsaDex.General

<Serializable>
Public Class ExposureTypes
    Inherits SelectionBase(Of ExposureType)

    Private ReadOnly StandardType As String = "ASCE 7-05"
    Private ReadOnly ExpB As ExposureType
    Private ReadOnly ExpC As ExposureType
    Private ReadOnly ExpD As ExposureType


    ''' <summary>
    ''' Checks every item, so if two items share a name the last one wins; a name with no match
    ''' leaves CurrentItem as it was.
    ''' </summary>
    Public Overrides Sub UpdateSelectedItem(name As String)
        For Each item As ExposureType In Items
            If item.Name = name Then CurrentItem = item
        Next
    End Sub

    Public Sub New()
        StandardType = "ASCE 7-05"
        ButtonHeaderText = "Exposure"

        ExpB = New ExposureTypeB(StandardType)
        ExpC = New ExposureTypeC(StandardType)
        ExpD = New ExposureTypeD(StandardType)

        Add(ExpB)
        Add(ExpC)
        Add(ExpD)

        'Set the default as ExposureTypeC
        CurrentItem = MyBase.Item(1)
    End Sub

    Public Sub New(_StandardType As String)
        StandardType = _StandardType

        ButtonHeaderText = "Exposure"

        ExpB = New ExposureTypeB(StandardType)
        ExpC = New ExposureTypeC(StandardType)
        ExpD = New ExposureTypeD(StandardType)

        Add(ExpB)
        Add(ExpC)
        Add(ExpD)

        'Set the default as ExposureTypeC
        CurrentItem = MyBase.Item(1)
    End Sub

    ''' <summary>
    ''' Builds one block at the given TOC level: a blue, left-aligned header "Exposure
    ''' &lt;name&gt;", then the item's tooltip as wrapped text, then a blank line.
    ''' </summary>
    Private Function HelpExp(TOCLevel As Integer, Exp As ExposureType) As ClsOutput_Collection
        Dim retVal As New ClsOutput_Collection

        Dim Text = $"Exposure {Exp.Name}"
        retVal.AddHdr(TOCLevel, Text, Text, "", "NEUTRAL", HorizontalAlignment.Left, Colors.Blue, 12, HTMLFontStyle.Regular)
        retVal.AddLineMulti(Exp.ToolTip, Nothing, HorizontalAlignment.Left, 12, HTMLFontStyle.Regular, 105)
        retVal.AddBlank()

        Return retVal
    End Function

    ''' <summary>
    ''' Each read builds a new collection with the blocks in the order B, C, D, whatever item is
    ''' currently selected.
    ''' </summary>
    Default Public ReadOnly Property Help(TOCLevel As Integer, Optional ByVal HeaderTextHorizontalAlignment As HorizontalAlignment = HorizontalAlignment.Center) As ClsOutput_Collection
        Get
            Dim retVal As New ClsOutput_Collection

            retVal.Add(HelpExp(TOCLevel, ExpB))
            retVal.Add(HelpExp(TOCLevel, ExpC))
            retVal.Add(HelpExp(TOCLevel, ExpD))

            Return retVal.[With]()
        End Get
    End Property

End Class
