' Gathers the components-and-cladding (C&C) analysis methods for this standard. A module holds one
' shared instance per chapter-30 part. The analysis class registers each part's Method, plus a
' "None" choice, in MethodsCC. Each interface property hands back one of those shared instances,
' so every analysis object reads and changes the same part objects. Overhang and parapet tables
' are delegated to part 4.
Imports ZalsaDex

''' <summary>
''' These properties are initialised once, so every ClsA722_CC_Anal shares the same part instances.
''' </summary>
Public Module CC722
    Public Property A722Ch30Pt1 As New A722_CC_Ch30Pt1
    Public Property A722Ch30Pt2 As New A722_CC_Ch30Pt2
    Public Property A722Ch30Pt2A As New A722_CC_Ch30Pt2a
    Public Property A722Ch30Pt3 As New A722_CC_Ch30Pt3
    Public Property A722Ch30Pt4 As New A722_CC_Ch30Pt4
    Public Property A722Ch30Pt4a As New A722_CC_Ch30Pt4a
    Public Property A722Ch30Pt5 As New A722_CC_Ch30Pt5
End Module

<Serializable>
Public Class ClsA722_CC_Anal : Inherits CC_Anal_Base

    Public Sub New()
        ' Clearing first stops entries from the base class from staying next to the ones added
        ' below.
        MethodsCC.Clear()
        ' The "None" entry has an empty criteria collection, so it sets no conditions for
        ' selection.
        MethodsCC.Add(New ClsMethod With {.Name = "None", .ToolTip = "No analysis of the Components and Cladding (C&C) will be performed", .MethodCriteriaCol = New ClsMethodCriteriaCollection})
        MethodsCC.Add(CC722.A722Ch30Pt1.Method)
        MethodsCC.Add(CC722.A722Ch30Pt2.Method)
        MethodsCC.Add(CC722.A722Ch30Pt2A.Method)
        MethodsCC.Add(CC722.A722Ch30Pt3.Method)
        MethodsCC.Add(CC722.A722Ch30Pt4.Method)
        MethodsCC.Add(CC722.A722Ch30Pt4a.Method)
        MethodsCC.Add(CC722.A722Ch30Pt5.Method)
        ' A new analysis starts with no C&C method chosen. The value matches the Name of the first
        ' entry.
        CCType = "None"
    End Sub

    Public Overrides Function ListZonesAll() As IEnumerable(Of String)
        ' Lists every zone label any chapter-30 part may emit, with a single-space label first.
        ' Some labels appear more than once, and the array is returned as it stands.
        Return {" ", "1", "2", "3", "4", "5", "2'", "3'", "1W", "1C", "1L", "2'_OH", "3'_OH", "2'_OHS", "3'_OHS", "1W", "1C", "1L",
            "0 To 60 Deg", "61 To 90 Deg", "3A", "3BCD", "1_OH", "1_OHS", "2_OHS", "3_OHS", "1'", "2e", "2n", "2r", "3e", "3r", "2e_OH", "2r_OH", "2n_OH", "3e_OH", "3r_OH", "4_OH", "5_OH", "4_OHS", "5_OHS", "4_P", "5_P",
            "2_OH", "3_OH", "3a", "3b", "5a", "5b", "8", "9", "Upper Surface", "Lower Surface", "Upr & Lwr Surf"}
    End Function

    ''' <summary>
    ''' Overhang tables are built by part 4 whatever part number is passed, and _CCPartNo goes to it
    ''' unchanged.
    ''' </summary>
    Public Overrides Function TableOverhang(Incl_Background_Calcs As Boolean, RoofLoc As String, _CCPartNo As Integer) As ClsOutput_Collection
        Return CC722.A722Ch30Pt4.TableOverhang(Incl_Background_Calcs, RoofLoc, _CCPartNo)
    End Function

    ''' <summary>
    ''' Parapet tables also come from part 4, with the simplified-method flag passed through.
    ''' </summary>
    Public Overrides Function BuildTableParapet(UseSimplifiedMethod As Boolean) As ClsOutput_Collection
        Return CC722.A722Ch30Pt4.TableParapet(UseSimplifiedMethod)
    End Function

    Public Overrides ReadOnly Property CCLowRise As ICC_LowRise
        Get
            Return CC722.A722Ch30Pt1
        End Get
    End Property

    ''' <summary>
    ''' Returns Nothing because no low-rise simplified part is registered here. Callers must allow
    ''' for Nothing.
    ''' </summary>
    Public Overrides ReadOnly Property CCLowRiseSimplified As ICC_LowRiseSimplified
        Get
            Return Nothing
        End Get
    End Property

    Public Overrides ReadOnly Property CCHiRise As ICC_HiRise
        Get
            Return CC722.A722Ch30Pt2
        End Get
    End Property

    Public Overrides ReadOnly Property CCHiRiseSpecial As ICC_HiRiseSpecial
        Get
            Return CC722.A722Ch30Pt2A
        End Get
    End Property

    Public Overrides ReadOnly Property CCHiRiseSimplified As ICC_HiRiseSimplified
        Get
            ' Returns Nothing because this standard has no high-rise simplified part.
            Return Nothing
        End Get
    End Property

    Public Overrides ReadOnly Property CCOpen As ICC_Open
        Get
            Return CC722.A722Ch30Pt3
        End Get
    End Property

    Public Overrides ReadOnly Property CCAppurtenance As ICC_Appurtenance
        Get
            Return CC722.A722Ch30Pt4
        End Get
    End Property

    ''' <summary>
    ''' The canopy alternate is part 4a, exposed through the same appurtenance interface as part 4.
    ''' </summary>
    Public Overrides ReadOnly Property CCCanopyAlternate As ICC_Appurtenance
        Get
            Return CC722.A722Ch30Pt4a
        End Get
    End Property

    Public Overrides ReadOnly Property CCOther As ICC_Other
        Get
            Return CC722.A722Ch30Pt5
        End Get
    End Property
End Class
