' Checks the weld around a lug's reinforcing pad and produces a unity ratio from the weld stress.
' The loads come from a ClsWeldStressLug built on the same lug and load, so the repad weld sees
' the same corrected moments as the lug weld. The weld line is the outline of the pad. Apart from
' those loads nothing is cached, so each UnityRatio read builds a new weld stress.
Option Explicit On

Imports System.CodeDom.Compiler
Imports ZalsaDex
Imports ZalsaDex.ClsFactoryOfSafety
Imports ZalsaDex.ClsGroupe
Imports ZalsaDex.ClsSubSection
Imports ZalsaDex.PublicUnits
Imports ZalsaDex.Units

<Serializable>
Public Class ClsWeldStressRepad
    Inherits QualaTia.ClsStressCheckBase
    Private Const DescriptionLong As String = "Repad Weld Stress"
    Private Const DescriptionShort As String = "Repad Weld"

    ''' <summary>
    ''' WorstCaseCol is used at once, so it must not be Nothing. The entry is tagged with
    ''' WeldLoad.Num, while the stress itself uses the corrected loads.
    ''' </summary>
    Public Sub New(ByVal _Lug As ILugBase, ByVal _Load As ClsPtLoad, ByVal WorstCaseCol As ClsWorstCase_Collection)
        TitleBase = DescriptionLong

        Lug = _Lug
        Load = _Load
        WorstCaseCol.AddMaxStress(DescriptionShort, WeldStress.StressTot.KSI.Value, WeldStress.StressAllow.KSI.Value, Unit.Stress.Ksi_Mpa.Places2, WeldLoad.Num, False)
    End Sub

    ''' <summary>
    ''' PltPer treats the pad as a rectangle of its width and length. Pipes use a circle of diameter
    ''' Dt+2·RadialWidth; e.g. Dt=10 and a width of 2 give 14 in. Other types get a default modulus.
    ''' </summary>
    Private Function LineModulus() As ClsLineModulus
        Select Case LugAnalysisType
            Case LugAnalysisTypes.PltPer
                Return New ClsLineModulus("Rectangle", Lug.AttachCylinder.Rw, Lug.AttachCylinder.Rl, Lug.AttachCylinder.Rwld, Axes.Z, Axes.Y, Axes.X)

            Case LugAnalysisTypes.Pipe
                Return New ClsLineModulus("Circle", New Length(Me, Html.Subscript("D", "r"), $"OD of Repad: {Lug.Dt}+2•{Lug.AttachCylinder.RadialWidth}") With {.SetDefaultValue = Length.From.Inches(Lug.Dt.Inches + 2 * Lug.AttachCylinder.RadialWidth.Inches)}, Lug.AttachCylinder.Rwld, Axes.Z, Axes.Y, Axes.X)

            Case Else
                Return New ClsLineModulus
        End Select
    End Function

    ''' <summary>
    ''' A new length with no value assigned is returned on each call.
    ''' </summary>
    Private Function eWeld() As Length
        Return New Length(Me, Html.Subscript("e", "weld"), "Dist hole to weld")
    End Function

    Private ReadOnly Property CorrectedWeldLoad() As ClsPtLoad
        Get
            If _CorrectedWeldLoad Is Nothing Then
                ' Passing Nothing keeps the helper from adding a lug-weld entry to the worst-case
                ' list.
                Dim LugStress = New ClsWeldStressLug(Lug, Load, Nothing)
                _CorrectedWeldLoad = LugStress.WeldLoadsCorrected
            End If

            Return _CorrectedWeldLoad
        End Get
    End Property
    Private _CorrectedWeldLoad As ClsPtLoad

    Private Function WeldStress() As ClsWeldStress
        ' Built fresh on each call, so a TOCLevel change from Output needs no reset here.
        Return New ClsWeldStress(TOCLevel, CorrectedWeldLoad.LugLoadShort & DescriptionShort, "Weld Stress for Repad " & CorrectedWeldLoad.LoadLugLong, Fexx.PSI.Value, CorrectedWeldLoad, LineModulus, Tattach.Inches.Value, T.Inches.Value, Nd.Value, eWeld)
    End Function

    Public Overrides ReadOnly Property UnityRatio() As Unity
        Get
            Return WeldStress.UnityRatio
        End Get
    End Property

    Protected Overrides Function ParameterCol() As Entries
        Return New Entries From {eWeld(), UnityRatio}
    End Function

    Public Overrides Function Output(ByVal zTOCLevel As Integer) As ClsOutput_Collection
        TOCLevel = zTOCLevel

        Dim Outputs As New ClsOutput_Collection From {
            UnityRatio}

        Outputs.AddBlank()

        Return Outputs.With
    End Function

End Class
