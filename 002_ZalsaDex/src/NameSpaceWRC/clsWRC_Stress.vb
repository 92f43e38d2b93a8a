' Holds one signed stress value together with the keys that classify it: stress type, load type,
' location, component, figure, Beta and Y. The constructor stores the keys first and then
' multiplies the supplied stress by Sign(). Sign() chooses -1 or 1 from LoadType, then Component
' and Location.
Namespace NameSpaceWRC
<Serializable> Public Class ClsWRC_Stress

    Public StressType As WRC.StressTypes 'tous, Pm, Pm+Pb, Pb
    Public Location As WRC.Locations 'Au, Bu, Cu, Du, Al, Bl, Cl, Dl, All, Tous
    Public LoadType As WRC.LoadTypes 'Tous, P, Mc, Ml, Mt, Vc , Vt
    Public Component As WRC.Components 'Np, Nx (membrane), Mp, Mx (bending), Txp, Tpx (shear)
    Public Stress As Double
    Public Y As Double
    Public Beta As Double
    Public Figure As String

    ''' <summary>
    ''' Only the stress is sign-adjusted. Figure, Beta and Y are stored exactly as passed.
    ''' </summary>
    Public Sub New(ByVal _stressType As WRC.StressTypes, ByVal _LoadType As WRC.LoadTypes, ByVal _location As WRC.Locations, ByVal _component As WRC.Components, ByVal _Figure As String, ByVal _Beta As Double, ByVal _Y As Double, ByVal _Stress As Double)
        StressType = _stressType
        LoadType = _LoadType
        Location = _location
        Component = _component
        Figure = _Figure
        Beta = _Beta
        ' Sign() reads LoadType, Component and Location, so they must be assigned before this
        ' line. For example, with load P, component Mx and location Bu, Sign() gives -1, so a raw
        ' 12.5 is stored as -12.5.
        Stress = _Stress * Sign()
        Y = _Y 'ancienne façon de faire (avec Y(0.5,0.7,...) sans colonne)
    End Sub

    ''' <summary>
    ''' Returns only -1 or 1. The membrane components (Np, Nx) share one rule; every other
    ''' component falls to the bending rule.
    ''' </summary>
    Function Sign() As Double

        ' For load P, Np and Nx are negative at every location. Every other component is negative
        ' only at Au, Bu, Cu and Du.
        Select Case LoadType
            Case WRC.LoadTypes.P
                Select Case Component
                    Case WRC.Components.Np, WRC.Components.Nx
                        Return -1
                    Case Else
                        Select Case Location
                            Case WRC.Locations.Au, WRC.Locations.Bu, WRC.Locations.Cu, WRC.Locations.Du
                                Return -1
                            Case Else : Return 1
                        End Select
                End Select
            ' For load Mc, Np and Nx flip at Cu and Cl, but other components flip at Cu and Dl.
            Case WRC.LoadTypes.Mc
                Select Case Component
                    Case WRC.Components.Np, WRC.Components.Nx
                        Select Case Location
                            Case WRC.Locations.Cu, WRC.Locations.Cl
                                Return -1
                            Case Else : Return 1
                        End Select
                    Case Else
                        Select Case Location
                            Case WRC.Locations.Cu, WRC.Locations.Dl
                                Return -1
                            Case Else : Return 1
                        End Select
                End Select
            ' For load Ml, Np and Nx flip at Au and Al, but other components flip at Au and Bl.
            Case WRC.LoadTypes.Ml
                Select Case Component
                    Case WRC.Components.Np, WRC.Components.Nx
                        Select Case Location
                            Case WRC.Locations.Au, WRC.Locations.Al
                                Return -1
                            Case Else : Return 1
                        End Select
                    Case Else
                        Select Case Location
                            Case WRC.Locations.Au, WRC.Locations.Bl
                                Return -1
                            Case Else : Return 1
                        End Select
                End Select
            ' For load Mt, the sign is 1 whatever the component or location.
            Case WRC.LoadTypes.Mt
                Return 1
            ' For load Vc, the component is ignored and only Bu and Bl are negative.
            Case WRC.LoadTypes.Vc
                Select Case Location
                    Case WRC.Locations.Bu, WRC.Locations.Bl
                        Return -1
                    Case Else : Return 1
                End Select
            ' Any other load type value ignores the component and is negative only at Cu and Cl.
            Case Else
                Select Case Location
                    Case WRC.Locations.Cu, WRC.Locations.Cl
                        Return -1
                    Case Else : Return 1
                End Select
        End Select

    End Function
End Class
End Namespace
