Imports System.ComponentModel
Imports System.Windows.Media.Media3D
Imports System.Xml.Serialization

''' <summary>
''' Define the User Input Data to define an individual Guy Lug. 
'''</summary>
Partial Public Class ClsGuyLug : Inherits StackAttachDiscrete : Implements IUserInput

    Private Sub Defaults()
        Material = "A-36"
        ModelUpdateOnAllPropertyChanges = True
        GuyLugType = "None"
        DisableValidation = False
    End Sub

#Region "Properties & Fields - Non-Serialized"

    Public Overrides Sub FileIO(prefix As String)
        ' The suffix keeps these keys apart from those of other attachments sharing the same
        ' prefix.
        prefix &= "_GUYLUG_"

        LineIO(prefix & "Type", GuyLugType, "")
        LineIO(prefix & "Elevation", Elevation, 100)
        LineIO(prefix & "GuyLugDescription", GuyLugDescription, "")

        HardwareOverride.All.LineIO(prefix & "HardwareOverride", False)

        PinDia.Inches.LineIO(prefix & "PinDia", 0)            'Pin Dia
        JawWidth.Inches.LineIO(prefix & "JawWidth", 0)             'Jaw Width
        JawDepth.Inches.LineIO(prefix & "JawDepth", 0)            'Jaw Depth
        LineIO(prefix & "IsDisableGyLug", IsDisableGuyLug, False)
        ' Type is read and written before this test, so on load GuyLugType is already set when the
        ' branch chooses which fields to read. The test ignores case.
        If GuyLugType.ToString.ToLower.Equals("Single".ToLower) Then
            ' Single and Double store LugThk_Bt, HoleDia_Hd, CheekThk_Tp, CheekOD_Pd and Weld_Tw
            ' under different keys. Renaming a key stops existing files from loading that value.
            LineIO(prefix & "DistFromODOfRepadToHole", RadialDistToHole_A, 0)
            Radius_R.Inches.LineIO(prefix & "RadiusOfLug", 0)
            DistTopToHole_D.Inches.LineIO(prefix & "DistFromTopOfLugToHole", 0)
            LineIO(prefix & "SingleLugThickness", LugThk_Bt, 0)
            LineIO(prefix & "SingleHoleDiameter", HoleDia_Hd, 0)
            LineIO(prefix & "StiffeningRingThickness", StiffThkRt, 0)
            LineIO(prefix & "RepadBandThickness", BandThk_Rt1, 0)
            LineIO(prefix & "CheekPlateThickness", CheekThk_Tp, 0)
            LineIO(prefix & "RepadBandExtensionAboveOrBelowLug", BandExt_Rs, 0)
            LineIO(prefix & "CheekPlateOD", CheekOD_Pd, 0)
            LineIO(prefix & "SingleFilletWeldLegSize", Weld_Tw, 0)
        ElseIf GuyLugType.ToString.ToLower.Equals("Double".ToLower) Then
            LugHt_H.Inches.LineIO(prefix & "LugHeight", 0)
            DistStiffToHole_Hl.Inches.LineIO(prefix & "DistFromEdgeOfStiffenerToHole", 0)
            Radius_R.Inches.LineIO(prefix & "RadiusOfLug", 0)
            LineIO(prefix & "LugThickness", LugThk_Bt, 0)
            LineIO(prefix & "HoleDiameter", HoleDia_Hd, 0)
            LineIO(prefix & "ThicknessOfCheekPlate", CheekThk_Tp, 0)
            LineIO(prefix & "ODOfCheckPlate", CheekOD_Pd, 0)
            LineIO(prefix & "DepthOfStiffeners", StiffDepth_Hs, 0)
            LineIO(prefix & "ThicknessOfStiffeners", StiffThk_Ts, 0)
            LineIO(prefix & "FilletWeldLegSize", Weld_Tw, 0)
        End If
        LineIO(prefix & "GuyLugMaterial", Material, "A-36")
        Fuw.KSI.LineIO(prefix & "Fuw", 70)

        ' The distinct sub-prefixes keep the two viewport change sets from overwriting each
        ' other's keys.
        Chg_Viewport.FileIO(prefix & "ENTITYCHG_")
        Chg_Viewport_DrawPart.FileIO(prefix & "ENTITYCHG_DRAWPART_")
    End Sub

    <XmlIgnore>
    <Browsable(False)>
    Private Shared Property dtGuyLug_Single As DataTable = XMLResources.GetDataSet(My.Resources.GuyLugSingle).Tables("GuyLugSingle")

    <DynamicPropertyWithCollection("GuyLug_Double", "DataBase_Key", "DataBase_Key")>
    <XmlIgnore>
    <Browsable(False)>
    Private Shared Property dtGuyLug_Double As DataTable = XMLResources.GetDataSet(My.Resources.GuyLugDouble).Tables("GuyLugDouble")

#End Region

#Region "Functions & Subs"
    ' A Guy Lug is considered "Empty" if one or more of the required inputs for its selected type is 0.
    ' This keeps a lug with zero inputs, for instance the last item in a stack of other components,
    ' from being treated as present and failing with a divide by zero on its line loads.
    Private Function IsEmpty() As Boolean
        ' Select Case compares exact text, so "single" in lower case matches neither branch.
        Select Case GuyLugType
            Case "Double"
                Return {LugHt_H.Inches, DistStiffToHole_Hl.Inches, StiffDepth_Hs, Radius_R.Inches, HoleDia_Hd, LugThk_Bt}.HasAZero
            Case "Single"
                Return {RadialDistToHole_A, Radius_R.Inches, DistTopToHole_D.Inches, LugThk_Bt}.HasAZero
        End Select

        ' Any other type, including "None", counts as not empty here. EffGuyLugType maps those to
        ' "None" on its own.
        Return False


    End Function

    Public Function EffGuyLugType() As String
        'Effective Guy Lug Type - Will return Single or Double based on the user selected type, or None if the
        'inputs for that type are empty. This can otherwise cause error in the report generation. 
        Select Case GuyLugType
            Case "Double" : Return If(IsEmpty, "None", "Double")
            Case "Single" : Return If(IsEmpty, "None", "Single")
            Case "None" : Return "None"

            ' Unrecognised type text, including a different letter case, reports as "None".
            Case Else : Return "None"
        End Select

    End Function

#End Region


#Region "Commands"

#End Region


#Region "3Dviewport"

#End Region


End Class
