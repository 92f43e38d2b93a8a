''' <summary>
''' Shared instances of the Ch 30 components and cladding methods
''' </summary>
Public Module CC716

    ''' <summary>
    ''' These are single shared instances, and ClsA716_CC_Anal hands out these same objects, so any
    ''' state on them is shared by every analysis.
    ''' </summary>
    Public Property A716Ch30Pt1() As New A716_CC_Ch30Pt1
    Public Property A716Ch30Pt2() As New A716_CC_Ch30Pt2
    Public Property A716Ch30Pt3() As New A716_CC_Ch30Pt3
    Public Property A716Ch30Pt3A() As New A716_CC_Ch30Pt3a
    Public Property A716Ch30Pt4() As New A716_CC_Ch30Pt4
    Public Property A716Ch30Pt5() As New A716_CC_Ch30Pt5
    Public Property A716Ch30Pt6() As New A716_CC_Ch30Pt6
    Public Property A716Ch30Pt7() As New A716_CC_Ch30Pt7


End Module
