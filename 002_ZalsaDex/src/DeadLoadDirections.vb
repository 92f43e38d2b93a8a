' Dead-load direction labels: the three axes plus a seismic option stored as "SEISMIC".
Partial Module PublicConst

    Structure DeadLoadDirections
        Public Const X As String = "X"
        Public Const Y As String = "Y"
        Public Const Z As String = "Z"
        Public Const Seis As String = "SEISMIC"
    End Structure


End Module
