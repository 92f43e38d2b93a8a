' Answers the geometric questions about an enclosed building and its roof: plan dimensions in
' feet, key elevations, unit wind vectors and roof extents including overhangs. Wind directions
' arrive as name strings, which either select between L and W or map to a unit vector. Roof
' extents come back as Length objects whose getter computes inches from the building dimension
' plus overhang widths. Every method reads state such as L, W, Helev, Parapet and Overhangs from
' the rest of the class.
Imports devDept.Geometry
Imports ZalsaDex
Imports ZalsaDex.Units

Partial Public MustInherit Class EnclosedRoofTypeBase : Inherits RoofTypeBase : Implements IRoofTypeBase, IUserInput
#Region "Variables"
    Public Overridable Function B_WidthNormToWind(Wind_Direction As String) As Parameter Implements IRoofTypeBase.B_WidthNormToWind
        ' The ridge-normal names take the ridge length L as B; every other direction name,
        ' including unknown ones, takes W.
        Dim bWndToWind = If(Wind_Direction.In("Normal to Ridge", "Normal to Eave", "Transverse", "Wind Dir +Y", "Wind Dir -Y"), L.Feet.Value, W.Feet.Value)
        Return New Parameter(bWndToWind, "B", "Building Dimension Normal to Wind", PublicUnits.Unit.Length.Ft_m_3places)
    End Function
    Public Overridable Function Length_Of_Ridge() As Double Implements IRoofTypeBase.Length_Of_Ridge
        Return CDbl(L.Feet)
    End Function
    Public Overridable Function WidthNorm_To_Ridge() As Double Implements IRoofTypeBase.WidthNorm_To_Ridge
        Return CDbl(W.Feet)
    End Function
    ''' <summary>
    ''' Adds the windward and leeward overhang widths to the wind-parallel dimension, skipping a
    ''' side that has no overhang; for example 40 with overhangs of 2 and 1.5 gives 43.5.
    ''' </summary>
    Protected Function L_ParWind(WindDirection As String) As Double
        Dim xyint = L_WidthParToWind(WindDirection)
        If OH_WindWard(WindDirection) IsNot Nothing Then xyint.Value += OH_WindWard(WindDirection).Width
        If OH_Leeward(WindDirection) IsNot Nothing Then xyint.Value += OH_Leeward(WindDirection).Width
        Return CDbl(xyint)
    End Function
    Public Overridable ReadOnly Property ArchRiseToSpan As Double Implements IRoofTypeBase.ArchRiseToSpan
        Get
            Return 0
        End Get
    End Property
    Public Overridable ReadOnly Property ArchElevated As Boolean Implements IRoofTypeBase.ArchElevated
        Get
            Return False
        End Get
    End Property
    Public Overridable Function Struc_Elev_List() As IEnumerable(Of Double) Implements IRoofTypeBase.Struc_Elev_List
        ' Each elevation is raised by Helev. A parapet adds a fourth value, eave height plus
        ' parapet height: Eht 12, parapet 3 and Helev 2 give 17.
        If Not Parapet.IsParapet Then Return {RHt + Helev.Feet, Ht + Helev.Feet, Eht + Helev.Feet}
        Return {RHt + Helev.Feet, Ht + Helev.Feet, Eht + Helev.Feet, Eht + Parapet.Parapet_Ht + Helev.Feet}
    End Function
    Protected Overridable Function GetLayers() As String()
        Return {"Dimensions", "Wall", "Roof", "Overhang", "Soffit", "Parapet", "Floor", "Stilts", "Substructure", "Other"}
    End Function
    ''' <summary>
    ''' Interface calls go through the overridable GetLayers, so a subclass's layer list is also
    ''' what the interface returns.
    ''' </summary>
    Private Function GetLayers1() As String() Implements IRoofTypeBase.GetLayers
        Return GetLayers()
    End Function
    ''' <summary>
    ''' Transverse and any other unlisted name return Nothing, so callers must handle a missing
    ''' vector.
    ''' </summary>
    Public Function WindVector(WindDirection As String) As Vector3D
        Select Case WindDirection
            Case "Normal to Ridge", "Wind Dir +Y"
                Return New Vector3D(0, 1, 0)
            Case "Normal to Eave", "Wind Dir -Y"
                Return New Vector3D(0, -1, 0)
            Case "Parallel to Ridge", "Wind Dir +X"
                Return New Vector3D(1, 0, 0)
            Case "Parallel to Ridge -X", "Wind Dir -X"
                Return New Vector3D(-1, 0, 0)
            Case Else
                Return Nothing
        End Select
    End Function
    Public Overridable Function Yroof() As Length Implements IRoofTypeBase.Yroof
        ' Multi-span types use the module width Wmodule rather than W. Overhang widths are
        ' multiplied by 12 to add them in inches: 360 in plus two 2 ft overhangs gives 408 in.
        Return New Length(Me, Html.Subscript("W", "roof"), "Width of Roof Normal to Ridge") With {.SetDefaultFeetMeters = True, .BaseOverrideGet = Function(x As EnclosedRoofTypeBase) (If(IsMultiSpan(), x.Wmodule.Inches, x.W.Inches) + (x.Overhangs.PosY.Width + x.Overhangs.NegY.Width) * 12)}
    End Function
    Public Overridable Function Xroof() As Length Implements IRoofTypeBase.Xroof
        Return New Length(Me, Html.Subscript("L", "roof"), "Length of Roof Along Ridge") With {.SetDefaultFeetMeters = True, .BaseOverrideGet = Function(x As EnclosedRoofTypeBase) (x.L.Inches + (x.Overhangs.PosX.Width + x.Overhangs.NegX.Width) * 12)}
    End Function
    Public Overridable Function RoofCenter() As Point2D Implements IRoofTypeBase.RoofCenter
        ' Equal +X and -X overhangs leave the X centre at 0; overhangs of 3 and 1 shift it to 1.
        Return New Point2D((Overhangs.PosX.Width - Overhangs.NegX.Width) / 2, RidgeOffset.Feet)
    End Function
#End Region
#Region "Properties"
    Private Function IsMultiSpan() As Boolean
        Return RoofTypeName.In("MultiGabled", "Sawtooth")
    End Function
#End Region
End Class
