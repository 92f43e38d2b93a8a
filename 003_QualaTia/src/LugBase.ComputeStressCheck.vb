' Builds the stress checks for a lug, one check per load. The Add methods append to a list the
' caller owns. Each appends a collection of weld, keeper or ring checks built from Loads and the
' shared WorstCases, so the order of calls sets the order of collections in that list. The public
' factory functions instead build one fracture, tension or bearing check for a single given load.
' A private helper picks either the computed or the user-supplied allowable local stress.
Imports ZalsaDex
Imports ZalsaDex.PublicConst
Imports ZalsaDex.CustomUnits
Imports QualaTia.LugTypes

Partial Public MustInherit Class LugBase
    Inherits WPFNotificationsBase
    Implements IUserInput, ILugBase, IShackle

#Region "ComputeStressCheck"

    ''' <summary>
    ''' Each Add method appends exactly one collection, holding one check per entry in Loads in
    ''' Loads order, and all of its checks share WorstCases. If Loads is empty, an empty collection
    ''' is still added.
    ''' </summary>
    Protected Sub AddCheckWeldKeeper(_StressChecks As List(Of ClsStressCheckCollection))
        _StressChecks.Add(New ClsStressCheckCollection((From Load In Loads
                                                        Select New ClsWeldStressKeeper(Me, Load, WorstCases)).ToList))
    End Sub

    Protected Sub AddCheckWeldLug(_StressChecks As List(Of ClsStressCheckCollection))
        _StressChecks.Add(New ClsStressCheckCollection((From Load In Loads
                                                        Select New ClsWeldStressLug(Me, Load, WorstCases)).ToList))
    End Sub

    Protected Sub AddCheckKeeper(_StressChecks As List(Of ClsStressCheckCollection))

        _StressChecks.Add(New ClsStressCheckCollection((From Load In Loads
                                                        Select New ClsKeeperStress(Me, Load, WorstCases)).ToList))

    End Sub

    ''' <summary>
    ''' Nothing is added when DisableRingCheck converts to True, so the caller's list gets one fewer
    ''' collection. Each ring check also receives the load's Fres, the rectangles and their
    ''' parameters.
    ''' </summary>
    Protected Overridable Sub AddCheckRing(_StressChecks As List(Of ClsStressCheckCollection), TitleBase As String, Rectangles As ClsRectangle_Collection, ParametersRectangles As ZalsaDex.Entries)
        If Not CBool(DisableRingCheck) Then
            _StressChecks.Add(New ClsStressCheckCollection((From Load In Loads
                                                            Select New ClsRingOneLoadAtBottom(Me, Load, WorstCases, TitleBase, Load.Fres, Rectangles, ParametersRectangles)).ToList))
        End If
    End Sub

    ''' <summary>
    ''' Each factory passes a new, empty worst-case collection, so its check never records into the
    ''' shared WorstCases used by the Add methods.
    ''' </summary>
    Public Function DoublePlaneFracture(Load As ClsPtLoad) As ClsDoublePlaneFracture
        Return New ClsDoublePlaneFracture(Me, Load, New ClsWorstCase_Collection)
    End Function
    Public Function SinglePlaneFracture(Load As ClsPtLoad) As ClsSinglePlaneFracture
        Return New ClsSinglePlaneFracture(Me, Load, New ClsWorstCase_Collection)
    End Function
    Public Function TensionAroundHole(Load As ClsPtLoad) As ClsTensionAroundHole
        Return New ClsTensionAroundHole(Me, Load, New ClsWorstCase_Collection)
    End Function
    Public Function TensionOnNetArea(Load As ClsPtLoad) As ClsTensionOnNetArea
        Return New ClsTensionOnNetArea(Me, Load, New ClsWorstCase_Collection)
    End Function
    Public Function TensionOnGrossArea(Load As ClsPtLoad) As ClsTensionOnGrossArea
        Return New ClsTensionOnGrossArea(Me, Load, New ClsWorstCase_Collection)
    End Function
    Public Function BearingStress(Load As ClsPtLoad) As ClsBearingStress
        Return New ClsBearingStress(Me, Load, New ClsWorstCase_Collection)
    End Function

    ''' <summary>
    ''' Computes the BTH allowable from the material's Fy, Fu and Sa and from Nd, unless
    ''' AllowLocalStressOverride is set, in which case the user's value is returned as it stands.
    ''' </summary>
    Private Function Allow_Local_Stress() As Parameter
        If AllowLocalStressOverride = False Then
            Return AllowLocalStress.AllowLocalStressBTH(Me, Material.Fy, Material.Fu, Material.Sa, Nd)
        Else
            Return AllowLocalStressUser
        End If
    End Function


#End Region
#Region "IShackle"
    ''' <summary>
    ''' Type of analysis between BTH and Clevis
    ''' </summary>
    Public Property AnalysisType As LugAnalysisTypes Implements ILugBase.AnalysisType
#End Region
#Region "Dimensions"
    ''' <summary>
    ''' The body is empty, so a call raises no notification.
    ''' </summary>
    Public Sub RaisePropertyIsLoad() Implements ILugBase.RaisePropertyIsLoad
    End Sub

#End Region


#Region "LUG : SectionProperties"

#End Region
#Region "Lug : Local stress"

#End Region
#Region "Lug : Common"
#End Region

#Region "Loads"

#End Region


End Class
