' Defines the shared vocabulary for the WRC code: enums for stress components, attachment shapes,
' load types, location groups, locations and stress types, plus HTML-subscripted labels,
' figure-name constants and attachment-type names. The extension module turns enum values into
' subscripted labels with Html.Subscript and sorts locations into their letter pairs.
Namespace NameSpaceWRC
Public Module WRC

#Region "Component Name"
''' <summary>
''' ToString1 gives Np and Mp a φ subscript. Txp and Tpx both fall to its Else branch, so they share
''' one shear label.
''' </summary>
Public Enum Components
Np
Nx
Mp
Mx
Txp
Tpx
End Enum
#End Region

#Region "Attachment Type"
''' <summary>
''' Explicit values fix the integers 0 and 1 for each shape.
''' </summary>
Public Enum AttachmentType
rectangular = 0
round = 1
End Enum
#End Region

#Region "Load Types"

''' <summary>
''' ToString1 checks these in a different order from this declaration, and Ml is reached only
''' through its Else branch.
''' </summary>
Public Enum LoadTypes
P
Mc
Ml
Vc
Vl
Mt
End Enum
''' <summary>
''' Load_P is a true constant. Load_Mt and the Loc_ fields below are module fields typed Object,
''' filled when the module initializes, and can be reassigned.
''' </summary>
Public Const Load_P As String = "P"
Public Load_Mt As Object = Html.Subscript("M", "t")
#End Region

#Region "Location Groups"

Public Enum LocationGroups
AB
CD
All
End Enum

#End Region

#Region "Locations"
''' <summary>
''' Each name is a letter A–D plus u or l. IsA through IsD pair the two members of each letter.
''' </summary>
Public Enum Locations
Au
Al
Bu
Bl
Cu
Cl
Du
Dl
End Enum
''' <note>Try to remove reliance on these.  Value switches from upper and lower, and will cause problems in the future</note>
Public Loc_Au As Object = Html.Subscript("A", "u")
''' <summary>
''' These hold the same strings that ToString1 for Locations builds on each call.
''' </summary>
Public Loc_Al As Object = Html.Subscript("A", "l")
Public Loc_Bu As Object = Html.Subscript("B", "u")
Public Loc_Bl As Object = Html.Subscript("B", "l")
Public Loc_Cu As Object = Html.Subscript("C", "u")
Public Loc_Cl As Object = Html.Subscript("C", "l")
Public Loc_Du As Object = Html.Subscript("D", "u")
Public Loc_Dl As Object = Html.Subscript("D", "l")

#End Region

#Region "Stress Types"
''' <summary>
''' StressType1 returns the member's name, with Shear reached through Else.
''' </summary>
Public Enum StressTypes
Circumferential
Longitudinal
Shear
End Enum
#End Region

#Region "Legacy Figure Names"
''' <summary>
''' Each value equals its identifier, including the _1 variants.
''' </summary>
Public Const Fig_1A As String = "Fig_1A"  ' solutions dictionary and collection names.
Public Const Fig_1B_1 As String = "Fig_1B_1"
Public Const Fig_1B As String = "Fig_1B"
Public Const Fig_1C_1 As String = "Fig_1C_1"
Public Const Fig_1C As String = "Fig_1C"
Public Const Fig_2A As String = "Fig_2A"
Public Const Fig_2B_1 As String = "Fig_2B_1"
Public Const Fig_2B As String = "Fig_2B"
Public Const Fig_2C_1 As String = "Fig_2C_1"
Public Const Fig_2C As String = "Fig_2C"
Public Const Fig_3A As String = "Fig_3A"
Public Const Fig_3B As String = "Fig_3B"
Public Const Fig_3C As String = "Fig_3C"
Public Const Fig_4A As String = "Fig_4A"
Public Const Fig_4B As String = "Fig_4B"
Public Const Fig_4C As String = "Fig_4C"

#End Region

#Region "Attachment Types"
''' <summary>
''' Holds only constants, read as AttachTypes.Lug and so on without creating an instance.
''' </summary>
Public Structure AttachTypes
    Public Const General As String = "Attachment"
    Public Const Lug As String = "Lug"
    Public Const Nozzle As String = "Nozzle"
    Public Const SupportTube As String = "Support Tube"
    Public Const Pipe As String = "Pipe"
End Structure
#End Region

End Module

#Region "Module Extensions"
Public Module WRCExtensions

    ''' <summary>
    ''' Else also catches any integer cast to Components that is not a defined member.
    ''' </summary>
    <Runtime.CompilerServices.Extension()> Public Function ToString1(Value As Components) As String
        Select Case Value
            Case Components.Np : Return Html.Subscript("N", "φ")
            Case Components.Nx : Return Html.Subscript("N", "x")
            Case Components.Mp : Return Html.Subscript("M", "φ")
            Case Components.Mx : Return Html.Subscript("M", "x")
            Case Else : Return Html.Subscript("τ", "xφ")
        End Select
    End Function

    ''' <summary>
    ''' Else covers Dl and any undefined value.
    ''' </summary>
    <Runtime.CompilerServices.Extension()> Public Function ToString1(Value As Locations) As String
        Select Case Value
            Case Locations.Au : Return Html.Subscript("A", "u")
            Case Locations.Al : Return Html.Subscript("A", "l")
            Case Locations.Bu : Return Html.Subscript("B", "u")
            Case Locations.Bl : Return Html.Subscript("B", "l")
            Case Locations.Cu : Return Html.Subscript("C", "u")
            Case Locations.Cl : Return Html.Subscript("C", "l")
            Case Locations.Du : Return Html.Subscript("D", "u")
            Case Else : Return Html.Subscript("D", "l")
        End Select
    End Function

    ''' <summary>
    ''' LoadTypes.P returns the plain Load_P string, with no subscript.
    ''' </summary>
    <Runtime.CompilerServices.Extension()> Public Function ToString1(Value As LoadTypes) As String
        Select Case Value
            Case LoadTypes.P : Return Load_P
            Case LoadTypes.Mc : Return Html.Subscript("M", "c")
            Case LoadTypes.Vl : Return Html.Subscript("V", "l")
            Case LoadTypes.Vc : Return Html.Subscript("V", "c")
            Case LoadTypes.Mt : Return Html.Subscript("M", "t")
            Case Else : Return Html.Subscript("M", "l")
        End Select
    End Function

    <Runtime.CompilerServices.Extension()> Public Function StressType1(Value As StressTypes) As String
        Select Case Value
            Case StressTypes.Circumferential : Return "Circumferential"
            Case StressTypes.Longitudinal : Return "Longitudinal"
            Case Else : Return "Shear"
        End Select
    End Function

    ''' <summary>
    ''' Each of the eight locations satisfies exactly one of IsA, IsB, IsC and IsD.
    ''' </summary>
    <Runtime.CompilerServices.Extension()> Public Function IsA(Value As Locations) As Boolean
        Return Value.In(Locations.Au, Locations.Al)
    End Function

    <Runtime.CompilerServices.Extension()> Public Function IsB(Value As Locations) As Boolean
        Return Value.In(Locations.Bu, Locations.Bl)
    End Function

    <Runtime.CompilerServices.Extension()> Public Function IsC(Value As Locations) As Boolean
        Return Value.In(Locations.Cu, Locations.Cl)
    End Function

    <Runtime.CompilerServices.Extension()> Public Function IsD(Value As Locations) As Boolean
        Return Value.In(Locations.Du, Locations.Dl)
    End Function

End Module
#End Region

End Namespace
