''' <summary>
''' Configures components-and-cladding analysis for this standard. The constructor sets CCType and
''' registers the analysis methods. The overridden properties expose the A710 part instances from
''' the CC710 module and return Nothing for the canopy-alternate and other cases. ListZonesAll
''' supplies the full list of zone labels.
''' </summary>
<Serializable>
Public Class ClsA710_CC_Anal
    Inherits CC_Anal_Base

    Public Sub New()
        CCType = "Ch 30 Pt 1"
        ' Parts 1, 2, 3, 3A and 5 register A716 methods, while parts 4 and 6 register A710 ones;
        ' the CC properties below return A710 instances for every part.
        MethodsCC.Add(A716Ch30Pt1.Method)
        MethodsCC.Add(A716Ch30Pt2.Method)
        MethodsCC.Add(A716Ch30Pt3.Method)
        MethodsCC.Add(A716Ch30Pt3A.Method)
        MethodsCC.Add(A710Ch30Pt4.Method)
        MethodsCC.Add(A716Ch30Pt5.Method)
        MethodsCC.Add(A710Ch30Pt6.Method)
    End Sub

    Public Overrides Function ListZonesAll() As IEnumerable(Of String)
        ' Returned as written: a single-space entry comes first, and 1W, 1C and 1L each appear
        ' three times, so callers see the repeats.
        Return {" ", "1", "2", "3", "4", "5", "2'", "3'", "1W", "1C", "1L", "1W", "1C", "1L", "1W", "1C", "1L", "3A", "3BCD", "1_OH", "2_OH", "3_OH", "2'_OH", "3'_OH", "1_OHS", "2_OHS", "3_OHS", "2'_OHS", "3'_OHS", "4_P", "5_P"}
    End Function

    Public Overrides ReadOnly Property CCLowRise As ICC_LowRise
        Get
            Return A710Ch30Pt1
        End Get
    End Property

    Public Overrides ReadOnly Property CCLowRiseSimplified As ICC_LowRiseSimplified
        Get
            Return A710Ch30Pt2
        End Get
    End Property

    Public Overrides ReadOnly Property CCHiRise As ICC_HiRise
        Get
            Return A710Ch30Pt3
        End Get
    End Property

    Public Overrides ReadOnly Property CCHiRiseSpecial As ICC_HiRiseSpecial
        Get
            Return A710Ch30Pt3A
        End Get
    End Property

    Public Overrides ReadOnly Property CCHiRiseSimplified As ICC_HiRiseSimplified
        Get
            Return A710Ch30Pt4
        End Get
    End Property

    Public Overrides ReadOnly Property CCOpen As ICC_Open
        Get
            Return A710Ch30Pt5
        End Get
    End Property

    Public Overrides ReadOnly Property CCAppurtenance As ICC_Appurtenance
        Get
            Return A710Ch30Pt6
        End Get
    End Property

    Public Overrides ReadOnly Property CCCanopyAlternate As ICC_Appurtenance
        Get
            ' Callers must handle Nothing here and from CCOther.
            Return Nothing

        End Get
    End Property

    Public Overrides ReadOnly Property CCOther As ICC_Other
        Get
            Return Nothing
        End Get
    End Property

End Class
