Option Strict On
Option Explicit On

Imports System

Namespace My.Resources
    
    '''<summary>
    '''  Une classe de ressource fortement typée destinée, entre autres, à la consultation des chaînes localisées.
    '''</summary>
    <Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Resources.Tools.StronglyTypedResourceBuilder", "17.0.0.0"),  _
     Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
     Global.Microsoft.VisualBasic.HideModuleNameAttribute()>  _
    Public Module Resources
        
        Private resourceMan As Global.System.Resources.ResourceManager
        
        Private resourceCulture As Global.System.Globalization.CultureInfo
        
        '''<summary>
        '''  Retourne l'instance ResourceManager mise en cache utilisée par cette classe.
        '''</summary>
        <Global.System.ComponentModel.EditorBrowsableAttribute(Global.System.ComponentModel.EditorBrowsableState.Advanced)>  _
        Public ReadOnly Property ResourceManager() As Global.System.Resources.ResourceManager
            Get
                If Object.ReferenceEquals(resourceMan, Nothing) Then
                    Dim temp As Global.System.Resources.ResourceManager = New Global.System.Resources.ResourceManager("ZalsaDex.Resources", GetType(Resources).Assembly)
                    resourceMan = temp
                End If
                Return resourceMan
            End Get
        End Property
        
        '''<summary>
        '''  Remplace la propriété CurrentUICulture du thread actuel pour toutes
        '''  les recherches de ressources à l'aide de cette classe de ressource fortement typée.
        '''</summary>
        <Global.System.ComponentModel.EditorBrowsableAttribute(Global.System.ComponentModel.EditorBrowsableState.Advanced)>  _
        Public Property Culture() As Global.System.Globalization.CultureInfo
            Get
                Return resourceCulture
            End Get
            Set
                resourceCulture = value
            End Set
        End Property
        
        '''<summary>
        '''  Recherche une chaîne localisée.
        '''</summary>
        Public ReadOnly Property _String() As String
            Get
                Return ResourceManager.GetString("String", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Recherche une ressource localisée de type System.Drawing.Bitmap.
        '''</summary>
        Public ReadOnly Property AISC_360_10_Fatigue_Diagram() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("AISC_360_10_Fatigue_Diagram", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        '''<summary>
        '''  Recherche une chaîne localisée.
        '''</summary>
        Public ReadOnly Property AISC_Angle() As String
            Get
                Return ResourceManager.GetString("AISC_Angle", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Recherche une chaîne localisée.
        '''</summary>
        Public ReadOnly Property AISC_Channel() As String
            Get
                Return ResourceManager.GetString("AISC_Channel", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Recherche une chaîne localisée.
        '''</summary>
        Public ReadOnly Property AISC_Ibeam() As String
            Get
                Return ResourceManager.GetString("AISC_Ibeam", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Recherche une chaîne localisée.
        '''</summary>
        Public ReadOnly Property AISC_Tee() As String
            Get
                Return ResourceManager.GetString("AISC_Tee", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Recherche une chaîne localisée.
        '''</summary>
        Public ReadOnly Property AISC_TubeRect() As String
            Get
                Return ResourceManager.GetString("AISC_TubeRect", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Recherche une chaîne localisée.
        '''</summary>
        Public ReadOnly Property ANSI_B16_4_Series_A_150() As String
            Get
                Return ResourceManager.GetString("ANSI_B16_4_Series_A_150", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Recherche une chaîne localisée.
        '''</summary>
        Public ReadOnly Property ANSI_B16_47_Series_B_150() As String
            Get
                Return ResourceManager.GetString("ANSI_B16_47_Series_B_150", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Recherche une chaîne localisée.
        '''</summary>
        Public ReadOnly Property ANSI_B16_5_150() As String
            Get
                Return ResourceManager.GetString("ANSI_B16_5_150", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Recherche une chaîne localisée.
        '''</summary>
        Public ReadOnly Property API537Loads() As String
            Get
                Return ResourceManager.GetString("API537Loads", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Recherche une chaîne localisée.
        '''</summary>
        Public ReadOnly Property Bolts() As String
            Get
                Return ResourceManager.GetString("Bolts", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Recherche une ressource localisée de type System.Drawing.Bitmap.
        '''</summary>
        Public ReadOnly Property breach_dimensions() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("breach_dimensions", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        '''<summary>
        '''  Recherche une chaîne localisée.
        '''</summary>
        Public ReadOnly Property Cables() As String
            Get
                Return ResourceManager.GetString("Cables", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Recherche une chaîne localisée.
        '''</summary>
        Public ReadOnly Property Cables_Imperial() As String
            Get
                Return ResourceManager.GetString("Cables_Imperial", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Recherche une ressource localisée de type System.Drawing.Bitmap.
        '''</summary>
        Public ReadOnly Property ChairCont1Gus() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("ChairCont1Gus", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        '''<summary>
        '''  Recherche une ressource localisée de type System.Drawing.Bitmap.
        '''</summary>
        Public ReadOnly Property ChairCont1GusHorz() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("ChairCont1GusHorz", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        '''<summary>
        '''  Recherche une ressource localisée de type System.Drawing.Bitmap.
        '''</summary>
        Public ReadOnly Property ChairCont2Gus() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("ChairCont2Gus", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        '''<summary>
        '''  Recherche une ressource localisée de type System.Drawing.Bitmap.
        '''</summary>
        Public ReadOnly Property ChairCont2GusHorz() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("ChairCont2GusHorz", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        '''<summary>
        '''  Recherche une ressource localisée de type System.Drawing.Bitmap.
        '''</summary>
        Public ReadOnly Property ChairSeg() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("ChairSeg", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        '''<summary>
        '''  Recherche une ressource localisée de type System.Drawing.Bitmap.
        '''</summary>
        Public ReadOnly Property ChairSegHorz() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("ChairSegHorz", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        '''<summary>
        '''  Recherche une ressource localisée de type System.Drawing.Bitmap.
        '''</summary>
        Public ReadOnly Property CheckCheck() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("CheckCheck", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        '''<summary>
        '''  Recherche une ressource localisée de type System.Drawing.Bitmap.
        '''</summary>
        Public ReadOnly Property Checked() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("Checked", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        '''<summary>
        '''  Recherche une ressource localisée de type System.Drawing.Bitmap.
        '''</summary>
        Public ReadOnly Property CheckUncheck() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("CheckUncheck", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        '''<summary>
        '''  Recherche une ressource localisée de type System.Drawing.Bitmap.
        '''</summary>
        Public ReadOnly Property ConeElems() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("ConeElems", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        '''<summary>
        '''  Recherche une ressource localisée de type System.Drawing.Bitmap.
        '''</summary>
        Public ReadOnly Property Config_Stub() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("Config_Stub", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        '''<summary>
        '''  Recherche une ressource localisée de type System.Drawing.Bitmap.
        '''</summary>
        Public ReadOnly Property Config_Trun() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("Config_Trun", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        '''<summary>
        '''  Recherche une ressource localisée de type System.Drawing.Bitmap.
        '''</summary>
        Public ReadOnly Property CopyItem_16x() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("CopyItem_16x", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        '''<summary>
        '''  Recherche une ressource localisée de type System.Drawing.Bitmap.
        '''</summary>
        Public ReadOnly Property CordovaMultidevice_16x() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("CordovaMultidevice_16x", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        '''<summary>
        '''  Recherche une ressource localisée de type System.Drawing.Bitmap.
        '''</summary>
        Public ReadOnly Property CustomStiffenerDiagram() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("CustomStiffenerDiagram", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        '''<summary>
        '''  Recherche une ressource localisée de type System.Drawing.Bitmap.
        '''</summary>
        Public ReadOnly Property DampingPad() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("DampingPad", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        '''<summary>
        '''  Recherche une ressource localisée de type System.Drawing.Bitmap.
        '''</summary>
        Public ReadOnly Property Dictionary_16x() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("Dictionary_16x", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        '''<summary>
        '''  Recherche une ressource localisée de type System.Drawing.Bitmap.
        '''</summary>
        Public ReadOnly Property DM_JE_SPELT() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("DM_JE_SPELT", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        '''<summary>
        '''  Recherche une ressource localisée de type System.Drawing.Bitmap.
        '''</summary>
        Public ReadOnly Property DM_JE_SPELT1() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("DM_JE_SPELT1", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        '''<summary>
        '''  Recherche une ressource localisée de type System.Drawing.Bitmap.
        '''</summary>
        Public ReadOnly Property DM_JJ_Clips() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("DM_JJ_Clips", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        '''<summary>
        '''  Recherche une ressource localisée de type System.Drawing.Bitmap.
        '''</summary>
        Public ReadOnly Property DM_JJ_Clips1() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("DM_JJ_Clips1", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        '''<summary>
        '''  Recherche une ressource localisée de type System.Drawing.Bitmap.
        '''</summary>
        Public ReadOnly Property DM_JJ_SPELT() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("DM_JJ_SPELT", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        '''<summary>
        '''  Recherche une ressource localisée de type System.Drawing.Bitmap.
        '''</summary>
        Public ReadOnly Property DM_TakeUp() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("DM_TakeUp", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        '''<summary>
        '''  Recherche une ressource localisée de type System.Drawing.Bitmap.
        '''</summary>
        Public ReadOnly Property ExceptionImage() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("ExceptionImage", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        '''<summary>
        '''  Recherche une ressource localisée de type System.Drawing.Bitmap.
        '''</summary>
        Public ReadOnly Property EyeShotRebuild() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("EyeShotRebuild", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        '''<summary>
        '''  Recherche une ressource localisée de type System.Drawing.Bitmap.
        '''</summary>
        Public ReadOnly Property EyeShotTypeFlat() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("EyeShotTypeFlat", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        '''<summary>
        '''  Recherche une ressource localisée de type System.Drawing.Bitmap.
        '''</summary>
        Public ReadOnly Property EyeShotTypeHiddenLines() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("EyeShotTypeHiddenLines", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        '''<summary>
        '''  Recherche une ressource localisée de type System.Drawing.Bitmap.
        '''</summary>
        Public ReadOnly Property EyeShotTypeRendered() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("EyeShotTypeRendered", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        '''<summary>
        '''  Recherche une ressource localisée de type System.Drawing.Bitmap.
        '''</summary>
        Public ReadOnly Property EyeShotTypeShaded() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("EyeShotTypeShaded", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        '''<summary>
        '''  Recherche une ressource localisée de type System.Drawing.Bitmap.
        '''</summary>
        Public ReadOnly Property EyeShotTypeSolidWireFrame() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("EyeShotTypeSolidWireFrame", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        '''<summary>
        '''  Recherche une chaîne localisée.
        '''</summary>
        Public ReadOnly Property Fatigue() As String
            Get
                Return ResourceManager.GetString("Fatigue", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Recherche une chaîne localisée.
        '''</summary>
        Public ReadOnly Property FatigueAISC36010Categories() As String
            Get
                Return ResourceManager.GetString("FatigueAISC36010Categories", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Recherche une chaîne localisée.
        '''</summary>
        Public ReadOnly Property Fig_1A_Original() As String
            Get
                Return ResourceManager.GetString("Fig_1A_Original", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Recherche une chaîne localisée.
        '''</summary>
        Public ReadOnly Property Fig_1B_1_Extrapolated() As String
            Get
                Return ResourceManager.GetString("Fig_1B_1_Extrapolated", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Recherche une chaîne localisée.
        '''</summary>
        Public ReadOnly Property Fig_1B_Extrapolated() As String
            Get
                Return ResourceManager.GetString("Fig_1B_Extrapolated", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Recherche une chaîne localisée.
        '''</summary>
        Public ReadOnly Property Fig_1C_1_Extrapolated() As String
            Get
                Return ResourceManager.GetString("Fig_1C_1_Extrapolated", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Recherche une chaîne localisée.
        '''</summary>
        Public ReadOnly Property Fig_1C_Extrapolated() As String
            Get
                Return ResourceManager.GetString("Fig_1C_Extrapolated", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Recherche une chaîne localisée.
        '''</summary>
        Public ReadOnly Property Fig_2A_Extrapolated() As String
            Get
                Return ResourceManager.GetString("Fig_2A_Extrapolated", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Recherche une chaîne localisée.
        '''</summary>
        Public ReadOnly Property Fig_2B_1_Extrapolated() As String
            Get
                Return ResourceManager.GetString("Fig_2B_1_Extrapolated", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Recherche une chaîne localisée.
        '''</summary>
        Public ReadOnly Property Fig_2B_Extrapolated() As String
            Get
                Return ResourceManager.GetString("Fig_2B_Extrapolated", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Recherche une chaîne localisée.
        '''</summary>
        Public ReadOnly Property Fig_2C_1_Extrapolated() As String
            Get
                Return ResourceManager.GetString("Fig_2C_1_Extrapolated", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Recherche une chaîne localisée.
        '''</summary>
        Public ReadOnly Property Fig_2C_Extrapolated() As String
            Get
                Return ResourceManager.GetString("Fig_2C_Extrapolated", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Recherche une chaîne localisée.
        '''</summary>
        Public ReadOnly Property Fig_3A_Extrapolated() As String
            Get
                Return ResourceManager.GetString("Fig_3A_Extrapolated", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Recherche une chaîne localisée.
        '''</summary>
        Public ReadOnly Property Fig_3B_Original() As String
            Get
                Return ResourceManager.GetString("Fig_3B_Original", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Recherche une chaîne localisée.
        '''</summary>
        Public ReadOnly Property Fig_3C_Original() As String
            Get
                Return ResourceManager.GetString("Fig_3C_Original", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Recherche une chaîne localisée.
        '''</summary>
        Public ReadOnly Property Fig_4A_Original() As String
            Get
                Return ResourceManager.GetString("Fig_4A_Original", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Recherche une chaîne localisée.
        '''</summary>
        Public ReadOnly Property Fig_4B_Extrapolated() As String
            Get
                Return ResourceManager.GetString("Fig_4B_Extrapolated", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Recherche une chaîne localisée.
        '''</summary>
        Public ReadOnly Property Fig_4C_Extrapolated() As String
            Get
                Return ResourceManager.GetString("Fig_4C_Extrapolated", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Recherche une ressource localisée de type System.Drawing.Bitmap.
        '''</summary>
        Public ReadOnly Property FlareTipMultipoint() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("FlareTipMultipoint", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        '''<summary>
        '''  Recherche une ressource localisée de type System.Drawing.Bitmap.
        '''</summary>
        Public ReadOnly Property FlareTipSingle() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("FlareTipSingle", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        '''<summary>
        '''  Recherche une ressource localisée de type System.Drawing.Bitmap.
        '''</summary>
        Public ReadOnly Property FloorFlat() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("FloorFlat", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        '''<summary>
        '''  Recherche une ressource localisée de type System.Drawing.Bitmap.
        '''</summary>
        Public ReadOnly Property FloorHead() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("FloorHead", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        '''<summary>
        '''  Recherche une ressource localisée de type System.Drawing.Bitmap.
        '''</summary>
        Public ReadOnly Property Graphics3D_16x() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("Graphics3D_16x", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        '''<summary>
        '''  Recherche une ressource localisée de type System.Drawing.Bitmap.
        '''</summary>
        Public ReadOnly Property GuyLug_Double() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("GuyLug_Double", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        '''<summary>
        '''  Recherche une ressource localisée de type System.Drawing.Bitmap.
        '''</summary>
        Public ReadOnly Property GuyLug_Single() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("GuyLug_Single", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        '''<summary>
        '''  Recherche une chaîne localisée.
        '''</summary>
        Public ReadOnly Property GuyLugDouble() As String
            Get
                Return ResourceManager.GetString("GuyLugDouble", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Recherche une chaîne localisée.
        '''</summary>
        Public ReadOnly Property GuyLugSingle() As String
            Get
                Return ResourceManager.GetString("GuyLugSingle", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Recherche une chaîne localisée.
        '''</summary>
        Public ReadOnly Property GuyWireEXIWRC() As String
            Get
                Return ResourceManager.GetString("GuyWireEXIWRC", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Recherche une chaîne localisée.
        '''</summary>
        Public ReadOnly Property GuyWireFIBER() As String
            Get
                Return ResourceManager.GetString("GuyWireFIBER", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Recherche une chaîne localisée.
        '''</summary>
        Public ReadOnly Property GuyWireIWRC() As String
            Get
                Return ResourceManager.GetString("GuyWireIWRC", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Recherche une chaîne localisée.
        '''</summary>
        Public ReadOnly Property GuyWireSS_Strand() As String
            Get
                Return ResourceManager.GetString("GuyWireSS_Strand", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Recherche une chaîne localisée.
        '''</summary>
        Public ReadOnly Property GuyWireSTRAND() As String
            Get
                Return ResourceManager.GetString("GuyWireSTRAND", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Recherche une chaîne localisée.
        '''</summary>
        Public ReadOnly Property HeadWeight() As String
            Get
                Return ResourceManager.GetString("HeadWeight", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Recherche une ressource localisée de type System.Drawing.Bitmap.
        '''</summary>
        Public ReadOnly Property HelpError() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("HelpError", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        '''<summary>
        '''  Recherche une ressource localisée de type System.Drawing.Bitmap.
        '''</summary>
        Public ReadOnly Property HelpNavigate() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("HelpNavigate", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        '''<summary>
        '''  Recherche une ressource localisée de type System.Drawing.Bitmap.
        '''</summary>
        Public ReadOnly Property HelpTooltip() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("HelpTooltip", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        '''<summary>
        '''  Recherche une ressource localisée de type System.Drawing.Bitmap.
        '''</summary>
        Public ReadOnly Property HelpWarning() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("HelpWarning", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        '''<summary>
        '''  Recherche une ressource localisée de type System.Drawing.Bitmap.
        '''</summary>
        Public ReadOnly Property HelpWindow() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("HelpWindow", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        '''<summary>
        '''  Recherche une ressource localisée de type System.Drawing.Bitmap.
        '''</summary>
        Public ReadOnly Property Home_16x() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("Home_16x", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        '''<summary>
        '''  Recherche une ressource localisée de type System.Drawing.Bitmap.
        '''</summary>
        Public ReadOnly Property Key_Shackle_Clearances() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("Key_Shackle_Clearances", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        '''<summary>
        '''  Recherche une chaîne localisée.
        '''</summary>
        Public ReadOnly Property LadderType() As String
            Get
                Return ResourceManager.GetString("LadderType", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Recherche une ressource localisée de type System.Drawing.Bitmap.
        '''</summary>
        Public ReadOnly Property Liner() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("Liner", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        '''<summary>
        '''  Recherche une ressource localisée de type System.Drawing.Bitmap.
        '''</summary>
        Public ReadOnly Property Lug_Cylinder_Longitudinal() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("Lug_Cylinder_Longitudinal", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        '''<summary>
        '''  Recherche une ressource localisée de type System.Drawing.Bitmap.
        '''</summary>
        Public ReadOnly Property Lug_Cylinder_Vertical() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("Lug_Cylinder_Vertical", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        '''<summary>
        '''  Recherche une chaîne localisée.
        '''</summary>
        Public ReadOnly Property masterconfig() As String
            Get
                Return ResourceManager.GetString("masterconfig", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Recherche une ressource localisée de type System.Drawing.Bitmap.
        '''</summary>
        Public ReadOnly Property NewFile_16x() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("NewFile_16x", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        '''<summary>
        '''  Recherche une ressource localisée de type System.Drawing.Bitmap.
        '''</summary>
        Public ReadOnly Property Nozzle_Drawing() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("Nozzle_Drawing", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        '''<summary>
        '''  Recherche une ressource localisée de type System.Drawing.Bitmap.
        '''</summary>
        Public ReadOnly Property Open() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("Open", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        '''<summary>
        '''  Recherche une ressource localisée de type System.Drawing.Bitmap.
        '''</summary>
        Public ReadOnly Property OpenFolder_16x() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("OpenFolder_16x", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        '''<summary>
        '''  Recherche une ressource localisée de type System.Drawing.Bitmap.
        '''</summary>
        Public ReadOnly Property outline_add_black_24dp() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("outline_add_black_24dp", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        '''<summary>
        '''  Recherche une ressource localisée de type System.Drawing.Bitmap.
        '''</summary>
        Public ReadOnly Property outline_content_copy_black_24dp() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("outline_content_copy_black_24dp", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        '''<summary>
        '''  Recherche une ressource localisée de type System.Drawing.Bitmap.
        '''</summary>
        Public ReadOnly Property outline_remove_black_24dp() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("outline_remove_black_24dp", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        '''<summary>
        '''  Recherche une ressource localisée de type System.Drawing.Bitmap.
        '''</summary>
        Public ReadOnly Property PanelStack() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("PanelStack", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        '''<summary>
        '''  Recherche une chaîne localisée.
        '''</summary>
        Public ReadOnly Property PipeData() As String
            Get
                Return ResourceManager.GetString("PipeData", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Recherche une ressource localisée de type System.Drawing.Bitmap.
        '''</summary>
        Public ReadOnly Property Print() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("Print", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        '''<summary>
        '''  Recherche une ressource localisée de type System.Drawing.Bitmap.
        '''</summary>
        Public ReadOnly Property Print_16x() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("Print_16x", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        '''<summary>
        '''  Recherche une ressource localisée de type System.Drawing.Bitmap.
        '''</summary>
        Public ReadOnly Property ReferenceElevations() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("ReferenceElevations", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        '''<summary>
        '''  Recherche une chaîne localisée.
        '''</summary>
        Public ReadOnly Property RopeClips() As String
            Get
                Return ResourceManager.GetString("RopeClips", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Recherche une ressource localisée de type System.Drawing.Bitmap.
        '''</summary>
        Public ReadOnly Property Save() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("Save", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        '''<summary>
        '''  Recherche une ressource localisée de type System.Drawing.Bitmap.
        '''</summary>
        Public ReadOnly Property Save_16x() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("Save_16x", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        '''<summary>
        '''  Recherche une ressource localisée de type System.Drawing.Bitmap.
        '''</summary>
        Public ReadOnly Property Search() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("Search", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        '''<summary>
        '''  Recherche une ressource localisée de type System.Drawing.Bitmap.
        '''</summary>
        Public ReadOnly Property Search1() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("Search1", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        '''<summary>
        '''  Recherche une chaîne localisée.
        '''</summary>
        Public ReadOnly Property Seismic() As String
            Get
                Return ResourceManager.GetString("Seismic", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Recherche une ressource localisée de type System.Drawing.Bitmap.
        '''</summary>
        Public ReadOnly Property SF_Side() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("SF_Side", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        '''<summary>
        '''  Recherche une ressource localisée de type System.Drawing.Bitmap.
        '''</summary>
        Public ReadOnly Property SF_Side_Angle() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("SF_Side_Angle", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        '''<summary>
        '''  Recherche une ressource localisée de type System.Drawing.Bitmap.
        '''</summary>
        Public ReadOnly Property SF_Side_Gus() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("SF_Side_Gus", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        '''<summary>
        '''  Recherche une ressource localisée de type System.Drawing.Bitmap.
        '''</summary>
        Public ReadOnly Property SF_Side_Gus_Angle() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("SF_Side_Gus_Angle", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        '''<summary>
        '''  Recherche une chaîne localisée.
        '''</summary>
        Public ReadOnly Property Shackle() As String
            Get
                Return ResourceManager.GetString("Shackle", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Recherche une ressource localisée de type System.Drawing.Bitmap.
        '''</summary>
        Public ReadOnly Property Single0Gus() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("Single0Gus", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        '''<summary>
        '''  Recherche une ressource localisée de type System.Drawing.Bitmap.
        '''</summary>
        Public ReadOnly Property Single0GusHorz() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("Single0GusHorz", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        '''<summary>
        '''  Recherche une ressource localisée de type System.Drawing.Bitmap.
        '''</summary>
        Public ReadOnly Property Single1Gus() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("Single1Gus", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        '''<summary>
        '''  Recherche une ressource localisée de type System.Drawing.Bitmap.
        '''</summary>
        Public ReadOnly Property Single1GusHorz() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("Single1GusHorz", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        '''<summary>
        '''  Recherche une ressource localisée de type System.Drawing.Bitmap.
        '''</summary>
        Public ReadOnly Property Single2Gus() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("Single2Gus", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        '''<summary>
        '''  Recherche une ressource localisée de type System.Drawing.Bitmap.
        '''</summary>
        Public ReadOnly Property Single2GusHorz() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("Single2GusHorz", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        '''<summary>
        '''  Recherche une chaîne localisée.
        '''</summary>
        Public ReadOnly Property Spelter() As String
            Get
                Return ResourceManager.GetString("Spelter", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Recherche une chaîne localisée.
        '''</summary>
        Public ReadOnly Property Standard() As String
            Get
                Return ResourceManager.GetString("Standard", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Recherche une ressource localisée de type System.Drawing.Bitmap.
        '''</summary>
        Public ReadOnly Property STK_CLIPS() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("STK_CLIPS", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        '''<summary>
        '''  Recherche une ressource localisée de type System.Drawing.Bitmap.
        '''</summary>
        Public ReadOnly Property STK_SPELT() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("STK_SPELT", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        '''<summary>
        '''  Recherche une chaîne localisée.
        '''</summary>
        Public ReadOnly Property Stress() As String
            Get
                Return ResourceManager.GetString("Stress", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Recherche une chaîne localisée.
        '''</summary>
        Public ReadOnly Property String1() As String
            Get
                Return ResourceManager.GetString("String1", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Recherche une chaîne localisée.
        '''</summary>
        Public ReadOnly Property String10() As String
            Get
                Return ResourceManager.GetString("String10", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Recherche une chaîne localisée.
        '''</summary>
        Public ReadOnly Property String11() As String
            Get
                Return ResourceManager.GetString("String11", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Recherche une chaîne localisée.
        '''</summary>
        Public ReadOnly Property String12() As String
            Get
                Return ResourceManager.GetString("String12", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Recherche une chaîne localisée.
        '''</summary>
        Public ReadOnly Property String13() As String
            Get
                Return ResourceManager.GetString("String13", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Recherche une chaîne localisée.
        '''</summary>
        Public ReadOnly Property String14() As String
            Get
                Return ResourceManager.GetString("String14", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Recherche une chaîne localisée.
        '''</summary>
        Public ReadOnly Property String15() As String
            Get
                Return ResourceManager.GetString("String15", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Recherche une chaîne localisée.
        '''</summary>
        Public ReadOnly Property String16() As String
            Get
                Return ResourceManager.GetString("String16", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Recherche une chaîne localisée.
        '''</summary>
        Public ReadOnly Property String17() As String
            Get
                Return ResourceManager.GetString("String17", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Recherche une chaîne localisée.
        '''</summary>
        Public ReadOnly Property String18() As String
            Get
                Return ResourceManager.GetString("String18", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Recherche une chaîne localisée.
        '''</summary>
        Public ReadOnly Property String19() As String
            Get
                Return ResourceManager.GetString("String19", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Recherche une chaîne localisée.
        '''</summary>
        Public ReadOnly Property String2() As String
            Get
                Return ResourceManager.GetString("String2", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Recherche une chaîne localisée.
        '''</summary>
        Public ReadOnly Property String20() As String
            Get
                Return ResourceManager.GetString("String20", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Recherche une chaîne localisée.
        '''</summary>
        Public ReadOnly Property String21() As String
            Get
                Return ResourceManager.GetString("String21", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Recherche une chaîne localisée.
        '''</summary>
        Public ReadOnly Property String22() As String
            Get
                Return ResourceManager.GetString("String22", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Recherche une chaîne localisée.
        '''</summary>
        Public ReadOnly Property String23() As String
            Get
                Return ResourceManager.GetString("String23", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Recherche une chaîne localisée.
        '''</summary>
        Public ReadOnly Property String24() As String
            Get
                Return ResourceManager.GetString("String24", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Recherche une chaîne localisée.
        '''</summary>
        Public ReadOnly Property String25() As String
            Get
                Return ResourceManager.GetString("String25", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Recherche une chaîne localisée.
        '''</summary>
        Public ReadOnly Property String26() As String
            Get
                Return ResourceManager.GetString("String26", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Recherche une chaîne localisée.
        '''</summary>
        Public ReadOnly Property String27() As String
            Get
                Return ResourceManager.GetString("String27", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Recherche une chaîne localisée.
        '''</summary>
        Public ReadOnly Property String28() As String
            Get
                Return ResourceManager.GetString("String28", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Recherche une chaîne localisée.
        '''</summary>
        Public ReadOnly Property String29() As String
            Get
                Return ResourceManager.GetString("String29", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Recherche une chaîne localisée.
        '''</summary>
        Public ReadOnly Property String3() As String
            Get
                Return ResourceManager.GetString("String3", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Recherche une chaîne localisée.
        '''</summary>
        Public ReadOnly Property String30() As String
            Get
                Return ResourceManager.GetString("String30", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Recherche une chaîne localisée.
        '''</summary>
        Public ReadOnly Property String31() As String
            Get
                Return ResourceManager.GetString("String31", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Recherche une chaîne localisée.
        '''</summary>
        Public ReadOnly Property String32() As String
            Get
                Return ResourceManager.GetString("String32", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Recherche une chaîne localisée.
        '''</summary>
        Public ReadOnly Property String4() As String
            Get
                Return ResourceManager.GetString("String4", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Recherche une chaîne localisée.
        '''</summary>
        Public ReadOnly Property String5() As String
            Get
                Return ResourceManager.GetString("String5", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Recherche une chaîne localisée.
        '''</summary>
        Public ReadOnly Property String6() As String
            Get
                Return ResourceManager.GetString("String6", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Recherche une chaîne localisée.
        '''</summary>
        Public ReadOnly Property String7() As String
            Get
                Return ResourceManager.GetString("String7", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Recherche une chaîne localisée.
        '''</summary>
        Public ReadOnly Property String8() As String
            Get
                Return ResourceManager.GetString("String8", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Recherche une chaîne localisée.
        '''</summary>
        Public ReadOnly Property String9() As String
            Get
                Return ResourceManager.GetString("String9", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Recherche une chaîne localisée.
        '''</summary>
        Public ReadOnly Property StrucShape_Simple() As String
            Get
                Return ResourceManager.GetString("StrucShape_Simple", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Recherche une ressource localisée de type System.Drawing.Bitmap.
        '''</summary>
        Public ReadOnly Property SupportLug() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("SupportLug", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        '''<summary>
        '''  Recherche une ressource localisée de type System.Drawing.Bitmap.
        '''</summary>
        Public ReadOnly Property SupportLugHorz() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("SupportLugHorz", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        '''<summary>
        '''  Recherche une chaîne localisée.
        '''</summary>
        Public ReadOnly Property TakeUp() As String
            Get
                Return ResourceManager.GetString("TakeUp", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Recherche une ressource localisée de type System.Drawing.Bitmap.
        '''</summary>
        Public ReadOnly Property Tapered() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("Tapered", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        '''<summary>
        '''  Recherche une ressource localisée de type System.Drawing.Bitmap.
        '''</summary>
        Public ReadOnly Property TbBack_Image() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("TbBack_Image", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        '''<summary>
        '''  Recherche une ressource localisée de type System.Drawing.Bitmap.
        '''</summary>
        Public ReadOnly Property TbBottom_Image() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("TbBottom_Image", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        '''<summary>
        '''  Recherche une ressource localisée de type System.Drawing.Bitmap.
        '''</summary>
        Public ReadOnly Property TbFront_Image() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("TbFront_Image", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        '''<summary>
        '''  Recherche une ressource localisée de type System.Drawing.Bitmap.
        '''</summary>
        Public ReadOnly Property TbIso_Image() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("TbIso_Image", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        '''<summary>
        '''  Recherche une ressource localisée de type System.Drawing.Bitmap.
        '''</summary>
        Public ReadOnly Property TbLeft_Image() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("TbLeft_Image", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        '''<summary>
        '''  Recherche une ressource localisée de type System.Drawing.Bitmap.
        '''</summary>
        Public ReadOnly Property TbParallel_Image() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("TbParallel_Image", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        '''<summary>
        '''  Recherche une ressource localisée de type System.Drawing.Bitmap.
        '''</summary>
        Public ReadOnly Property TbPerspective_Image() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("TbPerspective_Image", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        '''<summary>
        '''  Recherche une ressource localisée de type System.Drawing.Bitmap.
        '''</summary>
        Public ReadOnly Property TbRight_Image() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("TbRight_Image", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        '''<summary>
        '''  Recherche une ressource localisée de type System.Drawing.Bitmap.
        '''</summary>
        Public ReadOnly Property TbTop_Image() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("TbTop_Image", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        '''<summary>
        '''  Recherche une chaîne localisée.
        '''</summary>
        Public ReadOnly Property Thimble() As String
            Get
                Return ResourceManager.GetString("Thimble", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Recherche une ressource localisée de type System.Drawing.Bitmap.
        '''</summary>
        Public ReadOnly Property ThreeDScene_16x() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("ThreeDScene_16x", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        '''<summary>
        '''  Recherche une ressource localisée de type System.Drawing.Bitmap.
        '''</summary>
        Public ReadOnly Property TMD() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("TMD", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        '''<summary>
        '''  Recherche une ressource localisée de type System.Drawing.Bitmap.
        '''</summary>
        Public ReadOnly Property ToolBar() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("ToolBar", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        '''<summary>
        '''  Recherche une ressource localisée de type System.Drawing.Bitmap.
        '''</summary>
        Public ReadOnly Property ToolBarFile() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("ToolBarFile", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        '''<summary>
        '''  Recherche une ressource localisée de type System.Drawing.Bitmap.
        '''</summary>
        Public ReadOnly Property ToolBarGraphics() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("ToolBarGraphics", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        '''<summary>
        '''  Recherche une ressource localisée de type System.Drawing.Bitmap.
        '''</summary>
        Public ReadOnly Property ToolBarPrint() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("ToolBarPrint", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        '''<summary>
        '''  Recherche une ressource localisée de type System.Drawing.Bitmap.
        '''</summary>
        Public ReadOnly Property ToolBarViewProjection() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("ToolBarViewProjection", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        '''<summary>
        '''  Recherche une ressource localisée de type System.Drawing.Bitmap.
        '''</summary>
        Public ReadOnly Property ToolBarViews() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("ToolBarViews", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        '''<summary>
        '''  Recherche une ressource localisée de type System.Drawing.Bitmap.
        '''</summary>
        Public ReadOnly Property ToolBarViewType() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("ToolBarViewType", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        '''<summary>
        '''  Recherche une chaîne localisée.
        '''</summary>
        Public ReadOnly Property Turnbuckle() As String
            Get
                Return ResourceManager.GetString("Turnbuckle", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Recherche une ressource localisée de type System.Drawing.Bitmap.
        '''</summary>
        Public ReadOnly Property Unchecked() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("Unchecked", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        '''<summary>
        '''  Recherche une ressource localisée de type System.Drawing.Bitmap.
        '''</summary>
        Public ReadOnly Property UncheckUncheck() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("UncheckUncheck", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        '''<summary>
        '''  Recherche une chaîne localisée.
        '''</summary>
        Public ReadOnly Property Vortex() As String
            Get
                Return ResourceManager.GetString("Vortex", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Recherche une chaîne localisée.
        '''</summary>
        Public ReadOnly Property Wind() As String
            Get
                Return ResourceManager.GetString("Wind", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Recherche une chaîne localisée.
        '''</summary>
        Public ReadOnly Property WindEuroBS() As String
            Get
                Return ResourceManager.GetString("WindEuroBS", resourceCulture)
            End Get
        End Property
    End Module
End Namespace
