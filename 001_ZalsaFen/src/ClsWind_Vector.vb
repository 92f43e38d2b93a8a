Imports devDept.Geometry

''' <summary>
''' Vector with Moment Arm and Area for Wind
''' </summary>
''' <remarks></remarks>
<Serializable()> Public Class ClsWind_Vector

#Region "Properties"

    Property MomentArm As Vector3D
    Property Force As Vector3D
    Property Desc As String
    'Pressure on vector
    Property Press As Double
    Property Area As Double
    Property AreaType As String

    'Wind Direction for vector
    Property Wind_Direction As String
    'Pressure type (Positive + Negative)
    Property PressType As String

    ''' <summary>
    ''' True when the upper-cased Desc contains any keyword as a plain substring. "OH" matches
    ''' anywhere in the text, so any description holding those two letters is treated as roof.
    ''' </summary>
    Function Contains_Roof() As Boolean
        Dim vBool As Boolean = False
        Dim vDesc As String = UCase(Desc)
        'If Desc Contains Roof, Overhang, Hip, soffit or floor dont use
        If vDesc.Contains("ROOF") Then vBool = True
        If vDesc.Contains("OVERHANG") Then vBool = True
        If vDesc.Contains("OH") Then vBool = True
        If vDesc.Contains("SOFFIT") Then vBool = True
        If vDesc.Contains("HIP") Then vBool = True
        If vDesc.Contains("FLOOR") Then vBool = True

        Return vBool
    End Function

#End Region

End Class
