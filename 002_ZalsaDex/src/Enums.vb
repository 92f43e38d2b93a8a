''' <summary>
''' Shared constants for the wider program: numbered enums for input kinds, message severity,
''' tuned-mass-damper screens and unity-check types, plus structures and modules of string constants
''' used as named text values. The string constants carry their display or storage text as the value
''' itself, so they compare directly with strings read elsewhere. Some modules nest these structures
''' only to group names; nothing here holds state or runs code.
''' </summary>
Public Enum NumericInputType
    IntegerSignInput = 1
    IntegerNoSignInput = 2
    DoubleSignInput = 3
    DoubleNoSignInput = 4
    ScientificSignInput = 5
    ScientificNoSignInput = 6
End Enum

''' <summary>
''' The constants are the text values themselves, so a stored or displayed string compares directly
''' against them.
''' </summary>
Public Structure PlateWasherTypes
    Public Const None As String = "None"
    Public Const Rectangular As String = "Rectangular"
    Public Const Round As String = "Round"
End Structure
Public Module SettingsModule
    ''' <summary>
    ''' Category names for stored settings; BatchTool has the same text as the category literal in
    ''' BatchPost's private settings structure, so both refer to the same group.
    ''' </summary>
    Public Structure SettingsCategory
        Public Const General As String = "ValretroLibraryGeneral"
        Public Const BackgroundColors As String = "BackgroundColors"
        Public Const LayerColors As String = "StructureLayerColors"
        Public Const MWFRSLayerColors As String = "MWFRSLayerColors"
        Public Const LicenseInformation As String = "LicenseInformation"
        Public Const BatchTool As String = "BatchTool"
        Public Const ValretroStack As String = "ValretroStack"
        Public Const CompanyInformation As String = "CompanyInformation"
        Public Const UserInformation As String = "UserInformation"
        Public Const PreviousFiles As String = "PreviousFiles"
        Public Const PreviousFilesLug As String = "PreviousFilesLug"
        Public Const WindowsSizes As String = "WindowSizes"
    End Structure
End Module
''' <summary>
''' Red, VeryHigh, Fatal and Undefined are aliases with value 0, so code cannot tell them apart from
''' Error; None sits far above at 99.
''' </summary>
Public Enum Severity
    [Error] = 0
    Warning = 1
    None = 99
    Red = [Error]
    VeryHigh = [Error]
    Fatal = [Error]
    Undefined = [Error]
End Enum
Public Module StackAttach
    Public Structure StackAttachLoadTypes
        Public Const Uniform As String = "Uniform"
        Public Const Point As String = "Point"
    End Structure
End Module
''' <summary>
''' Fields declared with Dim in a Structure are public, so every value here is readable and writable
''' by any caller.
''' </summary>
Public Structure StandardChairStruc
    Dim A1 As Double
    Dim B1 As Double
    Dim D1 As Double
    Dim E1 As Double
    Dim G1 As Double
    Dim H1 As Double
    Dim J1 As Double
    Dim K1 As Double
    Dim L1 As Double
End Structure
Public Structure StandardSingleStruc
    Dim I2 As Double
    Dim I3 As Double
End Structure
''' <summary>
''' Each constant holds the label text itself rather than a number, so it can be shown or compared
''' as it stands.
''' </summary>
Public Structure StandardTypes
    Public Const ASCE705 As String = "ASCE 7-05"
    Public Const ASCE710 As String = "ASCE 7-10"
    Public Const ASCE716 As String = "ASCE 7-16"
    Public Const ASCE722 As String = "ASCE 7-22"
    Public Const FBC17 As String = "FBC 2017"
    Public Const FBC20 As String = "FBC 2020"
    Public Const FBC23 As String = "FBC 2023"
End Structure
Public Module StiffenerModule
    Public Structure StiffTypes
        Public Const None As String = "None"
        Public Const Flat As String = "Flat Bar(s)"
        Public Const Shape As String = "Structural Shape"
        Public Const Custom As String = "Custom"
    End Structure
    Public Structure StiffenerApplications
        Public Const Ring As String = "Stiffening Ring"
        Public Const Vertical As String = "Vertical Stiffener"
        Public Const BreachCircumferential As String = "Breach Circumferential Stiffener"
        Public Const BreachVertical As String = "Breach Vertical Stiffener"
        Public Const LugAttachment As String = "LugAttachment"
        Public Const Gusset As String = "Gusset"
    End Structure
End Module
Public Structure SupportChairTypes
    Public Const None As String = "None"
    Public Const SupportLugChair As String = "Support Lug Chair"
End Structure
Public Module TunedMassDamper
    ''' <summary>
    ''' Numbered from 0 in order; code that stores or compares these as integers depends on those
    ''' values.
    ''' </summary>
    Public Enum TMDUIselection
        CustomerUI = 0
        ValretroInputUI = 1
        ValretroOutputUI = 2
    End Enum

    Public Const Tag_Mass As String = "Moving Mass"
    Public Const Tag_Pend As String = "Pendula"
    Public Const Tag_Struc As String = "Supports"
    Public Const Tag_Spring As String = "Springs"
    Public Const Tag_Chain As String = "Chain"
    Public Const Tag_AngleStack As String = "AngleStack"
    Public Const Tag_BlockStack As String = "BlockStack"
End Module
''' <summary>
''' Explicit values from 0 to 3, so a stored integer maps back to the same member.
''' </summary>
Public Enum UnityTypes
    Standard = 0
    PlusMinus05 = 1
    PlusMinus10 = 2
    Difference = 3
End Enum
