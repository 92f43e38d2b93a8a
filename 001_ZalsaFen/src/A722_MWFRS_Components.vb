' Makes the open-building monoslope, pitched and troughed roof shapes, and their along-ridge case,
' route every P call through P_A722 with the given Cn.
Imports ZalsaDex

<Serializable>
Public Class A722_MWFRSOpenMonoslope
    Inherits ClsMWFRSOpenMonoslope


    Public Sub New()
        MyBase.New()

        ' Replaces the inherited along-ridge helper, so along-ridge pressures for this roof shape
        ' also go through the P_A722 override.
        MWFRSOpenAlongRidge = New A722_MWFRSOpenAlongRidge

    End Sub

    Public Overrides Function P(ByVal Cn As Parameter) As Parameter
        Return P_A722(Cn)
    End Function

End Class


<Serializable>
Public Class A722_MWFRSOpenPitched
    Inherits ClsMWFRSOpenPitched


    Public Sub New()
        MyBase.New()

        MWFRSOpenAlongRidge = New A722_MWFRSOpenAlongRidge

    End Sub

    Public Overrides Function P(ByVal Cn As Parameter) As Parameter
        Return P_A722(Cn)
    End Function

End Class


<Serializable>
Public Class A722_MWFRSOpenTroughed
    Inherits ClsMWFRSOpenTroughed


    Public Sub New()
        MyBase.New()

        MWFRSOpenAlongRidge = New A722_MWFRSOpenAlongRidge

    End Sub

    Public Overrides Function P(ByVal Cn As Parameter) As Parameter
        Return P_A722(Cn)
    End Function

End Class


<Serializable>
Public Class A722_MWFRSOpenAlongRidge
    Inherits ClsMWFRSOpenAlongRidge


    Public Sub New()
        MyBase.New()

    End Sub

    Public Overrides Function P(ByVal Cn As Parameter) As Parameter
        Return P_A722(Cn)
    End Function

End Class
