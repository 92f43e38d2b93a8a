''' <summary>
''' Holds one shared instance of each A710_CC_Ch30 part class, created with the module and
''' replaceable through the property setters.
''' </summary>
Public Module CC710

    Public Property A710Ch30Pt1 As New A710_CC_Ch30Pt1
    Public Property A710Ch30Pt2 As New A710_CC_Ch30Pt2
    Public Property A710Ch30Pt3 As New A710_CC_Ch30Pt3
    Public Property A710Ch30Pt3A As New A710_CC_Ch30Pt3a
    Public Property A710Ch30Pt4 As New A710_CC_Ch30Pt4
    Public Property A710Ch30Pt5 As New A710_CC_Ch30Pt5
    Public Property A710Ch30Pt6 As New A710_CC_Ch30Pt6

End Module
