' Gives the CC figure classes one static access point to geometry and roof data. Some accessors
' forward to the shared CCFig figure. The others read the active building through
' MainMenuGlobal.ASCE with null-conditional access. The stepped-roof values are combined further
' into centre points and a capped dimension.
Imports devDept.Geometry
Imports System.Runtime.InteropServices
Imports ZalsaDex

<Serializable()>
Public Class A7CCBase
    'Make this shared so all the children will use this.  When changes are made to ZalsaFen this will alow you to change the base, but the values computed or called in here 
    'Are not changed
    Protected Shared CCFig As CCFigureBase

    ''' <summary>
    ''' CCFig is dereferenced directly here and in every accessor through a, so it must be assigned
    ''' before any of them runs. Because it is Shared, one assignment serves every derived class.
    ''' </summary>
    Public Shared Function H() As Double
        Return CCFig.H()
    End Function

    Public Shared Function Xroof() As Double
        Return CCFig.Xroof()
    End Function

    Public Shared Function Yroof() As Double
        Return CCFig.Yroof()
    End Function

    Public Shared Function HipLength() As Double
        Return CCFig.HipLength
    End Function

    Public Shared Function RoofCenter() As Point2D
        Return CCFig.RoofCenter()
    End Function

    Public Shared Function a() As Double
        Return CCFig.a("1").Feet.Value
    End Function

    ''' <summary>
    ''' If any link of the chain is missing, the null-conditional operators make this return Nothing
    ''' instead of throwing.
    ''' </summary>
    Public Shared Function RoofType() As String
        Return MainMenuGlobal.ASCE?.Standard?.ActiveBuilding?.CurrentRoofType?.RoofTypeName
    End Function

    Public Shared Function Slope() As Double
        Return MainMenuGlobal.ASCE?.Standard?.ActiveBuilding?.Slope_Deg
    End Function

    Public Shared Function RidgeOffset() As Double
        Return MainMenuGlobal.ASCE?.Standard?.ActiveBuilding?.CurrentRoofType?.RidgeOffset.Feet.Value
    End Function

    Public Shared Function Building() As ClsBuilding
        Return MainMenuGlobal.ASCE?.Standard?.ActiveBuilding
    End Function

    Public Shared Function F_W() As Double
        Return MainMenuGlobal.ASCE?.Standard?.ActiveBuilding?.Mansard.F_W.Feet
    End Function

    ''' <summary>
    ''' Half of what remains after taking F_W from Yroof. Yroof 40 and F_W 20 give (40 - 20) / 2 =
    ''' 10.
    ''' </summary>
    Public Shared Function MansardWidth() As Double
        Return (Yroof() - F_W()) / 2
    End Function

    Public Shared Function Stepped() As ClsStepped
        Return MainMenuGlobal.ASCE?.Standard?.ActiveBuilding?.Stepped
    End Function

    Public Shared Function W1() As Double
        Return CType(Stepped()?.W1.Feet, Double)
    End Function

    Public Shared Function W2() As Double
        Return CType(Stepped()?.W2.Feet, Double)
    End Function

    Public Shared Function W3() As Double
        Return CType(Stepped()?.W3.Feet, Double)
    End Function

    Public Shared Function Hs1() As Double
        Return CType(Stepped()?.Hs1.Feet, Double)
    End Function

    Public Shared Function Hs2() As Double
        Return CType(Stepped()?.Hs2.Feet, Double)
    End Function

    Public Shared Function Nhi() As String
        Return CType(Stepped()?.Nhi, String)
    End Function

    Public Shared Function L() As Double
        Return CType(Stepped()?.L.Feet, Double)
    End Function

    Public Shared Function RoofCenter1() As Point2D
        Return New Point2D(0, 0)
    End Function

    ''' <summary>
    ''' Centres lie along Y with the W1 part at the origin, each offset by the half widths in
    ''' between. Example: W1 20, W2 30 and W3 10 give 25 here (10 + 15) and 45 for RoofCenter3 (10 +
    ''' 30 + 5).
    ''' </summary>
    Public Shared Function RoofCenter2() As Point2D
        Return New Point2D(0, W1() / 2 + W2() / 2)
    End Function

    Public Shared Function RoofCenter3() As Point2D
        Return New Point2D(0, W1() / 2 + W2() + W3() / 2)
    End Function

    ''' <summary>
    ''' Returns the smallest of 100, 1.5 × Hs1 and half of W2. Hs1 10 and W2 40 give min(100, 15,
    ''' 20) = 15.
    ''' </summary>
    Public Shared Function b() As Double
        Return {100, 1.5 * Hs1(), W2() / 2}.Min()
    End Function

End Class
