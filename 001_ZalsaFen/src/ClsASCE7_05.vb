' Sets up the wind-load standard object for this code edition: the constructor fills in display
' text, default design inputs, the MWFRS methods with the criteria a structure must meet to use
' each, and the tables and analysis objects for each method. Structure output is sent through
' delegates, so "Building" structures go to Generate_Output_Building and every other type goes to
' Generate_Output_MWFRS_Ch29. The other members override base-class hooks with values for this
' edition: importance factor, load factor, minimum pressure, and the mapping between method names
' and MWFRSBases. Several output hooks return empty collections.
Imports System.Windows
Imports System.Windows.Media
Imports ZalsaDex

'''---------------------------------------------------------------------
''' <summary>
''' Class holding methods from ASCE 7 for Main Wind Force Resisting Systems
''' for ASCE 7-05.
''' </summary>
'''---------------------------------------------------------------------
<Serializable>
Public Class ClsASCE7_05 : Inherits ASCE7StandardsBase

    Public Sub New()
        CodeNameDigits = "05"
        CodeNameShort = "ASCE 7-05"
        CodeNameLong = "ASCE 7-05"
        CodeDesc = "Minimum Design Loads for Buildings and Other Structures published in 2005.  Very Old, not used much anymore"
        TTip = ValretroFunctions.MultiLine(New String() {"The ASCE 7 'Minimum Design Loads for Buildings and Other Structures' published in 2005."})
        GridSelectItem = New GridSelectImageSettings() With {.Text = CodeNameShort, .ToolTip = TTip, .ImageSource = "/Resources/General/Wizard/Standards/ASCE705.png"}

        ' The default delegate handles every structure type that has no entry of its own in
        ' GenerateLoadOutputList, so the "Building" entry on the next line must be added after
        ' Structures exists.
        Structures = New ClsStructureTypesA705() With {.GenerateLoadOutputDefault = New StructureList.GenerateLoadOutputFunction(AddressOf Generate_Output_MWFRS_Ch29)}
        Structures.GenerateLoadOutputList("Building") = New StructureList.GenerateLoadOutputFunction(AddressOf Generate_Output_Building)

#Region "Default Values"
        ' These defaults feed the calculations below: with V = 120 and Category "III", Calc_I
        ' takes its V > 100 branch and returns 1.15.
        V = 120
        Exposure = "C"
        Category = "III"
        Ch29UseKH = False
        Ch29specialExposureBCriteria = True
#End Region

#Region "MWFRS"
        'Methods
        Dim A As New ClsMethodCriteria With {.ValidStructureTypes = {"Building"}, .ValidBuildingTypes = {"Enclosed", "L Shaped"}, .ValidRoofTypes = {"Flat", "Gabled", "Hipped", "L-Shaped"}, .MustBeSimpleDiaphragm = True, .HtCriteria = New ClsValueCriteriaCollection From {New ClsValueCriteria("<=", 60), New ClsValueCriteria("<= Least Horizontal Dimension", 0)}, .SlopeCriteria = New ClsValueCriteriaCollection From {New ClsValueCriteria("<=", 45)}, .MustNotBeCustomRoof = True}
        ' The "Simplified" method requires an enclosed or L-shaped building with a simple
        ' diaphragm and no custom roof, a height of at most 60 and no more than the least
        ' horizontal dimension, and a slope of at most 45.
        Dim B As New ClsMethodCriteriaCollection From {A}
        MethodsMWFRS.Add(New ClsMethod With {.Name = "Simplified", .ToolTip = "Applies to a special class of low-rise buildings designated as enclosed simple diaphragm buildings.", .MethodCriteriaCol = B})

        ' "Analytical" limits only the structure type, so any Building qualifies for it.
        Dim C As New ClsMethodCriteria With {.ValidStructureTypes = {"Building"}}
        Dim D As New ClsMethodCriteriaCollection From {C}
        MethodsMWFRS.Add(New ClsMethod With {.Name = "Analytical", .ToolTip = "Applies to buildings of all heights, where it is necessary to separate applied wind loads onto the windward, leeward , and side walls of the building to properly assess the internal forces in the MWFRS members.", .MethodCriteriaCol = D})

        ' Unlike "Simplified", this method also accepts partially enclosed buildings and has no
        ' slope or diaphragm criteria.
        Dim E As New ClsMethodCriteria With {.ValidStructureTypes = {"Building"}, .ValidBuildingTypes = {"Enclosed", "L Shaped", "Partially Enclosed"}, .HtCriteria = New ClsValueCriteriaCollection From {New ClsValueCriteria("<=", 60)}, .MustNotBeCustomRoof = True}
        Dim F As New ClsMethodCriteriaCollection From {E}
        MethodsMWFRS.Add(New ClsMethod With {.Name = "Analytical Low-Rise", .ToolTip = "Applies to a special class of low-rise buildings designated as enclosed simple diaphragm buildings.", .MethodCriteriaCol = F})

        ' This method covers only the non-building structure types listed here.
        Dim G As New ClsMethodCriteria With {.ValidStructureTypes = {"Chimney", "Open Sign", "Rooftop Equipment", "Single Plane Open Frame", "Solid Sign", "Trussed Tower", "Freestanding Wall"}}
        Dim H As New ClsMethodCriteriaCollection From {G}
        MethodsMWFRS.Add(New ClsMethod With {.Name = "Other", .ToolTip = "Applies to a special Other Structure.", .MethodCriteriaCol = H})

        ' The lookup is by name, so it must stay after the Add calls, and the string must match
        ' one of the method names added above.
        MethodMWFRSDefault = MethodsMWFRS.Item("Analytical")

        'Tables and Figures         
        MWFRSCh27Pt1Col = New ClsMWFRSCh27Pt1Col()
        ' The same ten labels are passed for both label lists.
        MWFRSCh28Pt1 = New ClsMWFRSCh28Pt1(My.Resources.A705_Fig6_101, "LoadCaseA", "LoadCaseA", New List(Of String) From {"1", "2", "3", "4", "5", "6", "1E", "2E", "3E", "4E"}, New List(Of String) From {"1", "2", "3", "4", "5", "6", "1E", "2E", "3E", "4E"})
        ' The figure resource is paired with this fixed list of numeric values.
        MWFRSCh28Pt2 = New ClsMWFRSCh28Pt2(My.Resources.A705_Fig6_21, New List(Of Double) From {85, 90, 100, 105, 110, 120, 125, 130, 140, 145, 150, 170})
        MWFRSSolidSign = New A705_MWFRS_SolidSign()
        CCAnalysis = New ClsA705_CC_Anal()

#End Region

    End Sub

    ''' <summary>
    ''' These overrides return an empty collection, so this edition adds no output for these
    ''' sections.
    ''' </summary>
    Public Overrides Function CalcTransverseFrame(Wind_Direction As String) As ClsOutput_Collection
        Dim out As New ClsOutput_Collection
        Return out
    End Function
    Public Overrides Function Generate_Output_CC_Other() As ClsOutput_Collection
        Dim Output As New ClsOutput_Collection

        Return Output
    End Function
    Public Overrides Function Generate_Output_CC() As ClsOutput_Collection
        ' Component and cladding output is whatever CCAnalysis.BuildTables produces, with no
        ' checks on settings.
        Dim Output As New ClsOutput_Collection From {CCAnalysis.BuildTables}
        Return Output
    End Function

    ''' <summary>
    ''' Ke is fixed at 1 so that expressions using it are left unscaled.
    ''' </summary>
    Protected Overrides Function Ke() As Parameter
        Return New Parameter(1, Html.Subscript("K", "e"), "Not applicable in this standard", PublicUnits.Unit.None.Places4)
    End Function

    Public Overrides Sub Calc_IOutput(Output As ClsOutput_Collection)
        Output.AddDescVal2Col("Importance Factor (I)", Calc_I(Nothing), PublicUnits.Unit.None.Places2, "", Nothing, PublicUnits.Unit.None.Places4, Nothing)
    End Sub
    ''' <summary>
    ''' An unrecognised Category leaves impFact at 0. Example: V = 100 is not greater than 100, so
    ''' Category "I" gives 0.87; at V = 101 it gives 0.77.
    ''' </summary>
    Public Overrides Function Calc_I(Optional Output As ClsOutput_Collection = Nothing) As Double
        'Determine Importance Factor. given in Table 1-1
        Dim impFact As Double
        If V > 100 Then
            Select Case Category
                Case "I"
                    impFact = 0.77
                Case "II"
                    impFact = 1
                Case "III"
                    impFact = 1.15
                Case "IV"
                    impFact = 1.15
            End Select
        Else
            Select Case Category
                Case "I"
                    impFact = 0.87
                Case "II"
                    impFact = 1
                Case "III"
                    impFact = 1.15
                Case "IV"
                    impFact = 1.15
            End Select
        End If
        ' A row is written only when a collection is passed; Calc_IOutput passes Nothing and adds
        ' its own two-column row.
        Output?.Add("I", "Importance Factor", impFact, PublicUnits.Unit.None.Places2, "ENGLISH")

        Return impFact
    End Function
    Public Overrides Function Generate_Output_MWFRS_Ch27Pt2() As ClsOutput_Collection
        Dim Output As New ClsOutput_Collection

        Return Output
    End Function


    ''' <summary>
    ''' Any WindBasis other than "ASD" is treated as strength design.
    ''' </summary>
    Protected Overrides Function LoadFactor() As Parameter
        If MainMenuGlobal.ASCE.Settings.WindBasis = "ASD" Then
            Return New Parameter(1, "LF", "ASD Load Factor", PublicUnits.Unit.None.Places2)
        Else
            Return New Parameter(1.6, "LF", "Strength Load Factor", PublicUnits.Unit.None.Places2)
        End If
    End Function
    ''' <summary>
    ''' Unless the global override is set, the minimum is 10 times the load factor: 10 under ASD, 16
    ''' under strength design.
    ''' </summary>
    Public Overrides Function MinimumPressure(Optional IsRoof As Boolean = False) As Double
        If MainMenuGlobal.ASCE.Settings.OverridePmin Then
            Return MainMenuGlobal.ASCE.Settings.Pmin.Psf
        Else
            Return 10 * LoadFactor.Value
        End If
    End Function

    ''' <summary>
    ''' The getter maps the stored method name to a basis and returns Directional for unknown names;
    ''' the setter stores the method name used by MethodsMWFRS.
    ''' </summary>
    Public Overrides Property MWFRSBasis As MWFRSBases
        Get
            Select Case MWFRSType
                Case "Analytical" : Return MWFRSBases.Directional
                Case "Simplified" : Return MWFRSBases.DirectionalSimpleDiaphragm
                Case "Analytical Low-Rise" : Return MWFRSBases.EnvelopeLowRise
                Case "Other" : Return MWFRSBases.Other
                Case Else : Return MWFRSBases.Directional
            End Select
        End Get
        Set
            Select Case Value
                Case MWFRSBases.Directional : MWFRSType = "Analytical"
                Case MWFRSBases.DirectionalSimpleDiaphragm : MWFRSType = "Simplified"
                Case MWFRSBases.EnvelopeLowRise : MWFRSType = "Analytical Low-Rise"
                Case MWFRSBases.Other : MWFRSType = "Other"
                Case Else : MWFRSType = "Analytical Low-Rise"
            End Select
        End Set
    End Property


End Class
