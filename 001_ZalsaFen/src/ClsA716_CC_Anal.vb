''' <summary>
''' Sets up the A716 components and cladding analysis by naming its type "Ch 30 Pt 1" and adding the
''' Method of all eight Chapter 30 part instances from CC716 to MethodsCC, in part order. Each
''' overridden property returns the instance that CC716 currently holds for its part, so analysis
''' objects share those module-level parts rather than creating their own. CCCanopyAlternate returns
''' Nothing. ListZonesAll returns a fixed array of zone labels that starts with a blank entry, and
''' "1W", "1C" and "1L" each appear twice in it.
''' </summary>
<Serializable>
Public Class ClsA716_CC_Anal
    Inherits CC_Anal_Base

    Public Sub New()
        CCType = "Ch 30 Pt 1"
        MethodsCC.Add(A716Ch30Pt1.Method)
        MethodsCC.Add(A716Ch30Pt2.Method)
        MethodsCC.Add(A716Ch30Pt3.Method)
        MethodsCC.Add(A716Ch30Pt3A.Method)
        MethodsCC.Add(A716Ch30Pt4.Method)
        MethodsCC.Add(A716Ch30Pt5.Method)
        MethodsCC.Add(A716Ch30Pt6.Method)
        MethodsCC.Add(A716Ch30Pt7.Method)
    End Sub

    Public Overrides Function ListZonesAll() As IEnumerable(Of String)
        Return {" ", "1", "2", "3", "4", "5", "2'", "3'", "1W", "1C", "1L", "2'_OH", "3'_OH", "2'_OHS", "3'_OHS", "1W", "1C", "1L",
                                               "0 To 60 Deg", "61 To 90 Deg", "3A", "3BCD", "1_OH",
                "1_OHS", "2_OHS", "3_OHS", "1'", "2e", "2n", "2r", "3e", "3r",
                "2e_OH", "2r_OH", "2n_OH", "3e_OH", "3r_OH",
                 "4_OH", "5_OH", "4_OHS", "5_OHS", "4_P", "5_P",
                "2_OH", "3_OH", "3a", "3b", "5a", "5b", "8", "9", "Upper Surface", "Lower Surface", "Upr & Lwr Surf"}
    End Function
    Public Overrides ReadOnly Property CCLowRise As ICC_LowRise
        Get
            Return A716Ch30Pt1
        End Get
    End Property
    Public Overrides ReadOnly Property CCLowRiseSimplified As ICC_LowRiseSimplified
        Get
            Return A716Ch30Pt2
        End Get
    End Property
    Public Overrides ReadOnly Property CCHiRise As ICC_HiRise
        Get
            Return A716Ch30Pt3
        End Get
    End Property
    Public Overrides ReadOnly Property CCHiRiseSpecial As ICC_HiRiseSpecial
        Get
            Return A716Ch30Pt3A
        End Get
    End Property
    Public Overrides ReadOnly Property CCHiRiseSimplified As ICC_HiRiseSimplified
        Get
            Return A716Ch30Pt4
        End Get
    End Property
    Public Overrides ReadOnly Property CCOpen As ICC_Open
        Get
            Return A716Ch30Pt5
        End Get
    End Property
    Public Overrides ReadOnly Property CCAppurtenance As ICC_Appurtenance
        Get
            Return A716Ch30Pt6
        End Get
    End Property
    Public Overrides ReadOnly Property CCCanopyAlternate As ICC_Appurtenance
        Get
            Return Nothing
        End Get
    End Property
    Public Overrides ReadOnly Property CCOther As ICC_Other
        Get
            Return A716Ch30Pt7
        End Get
    End Property

End Class
