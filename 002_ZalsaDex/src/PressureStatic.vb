''' <summary>
''' Serializable holder for an elevation, several plain numbers and the Vz velocity and Pz
''' wind-pressure unit objects, which start as new instances rather than Nothing.
''' </summary>
<Serializable()>
Public Class PressureStatic

    Property Elev As Double

    Property K2 As Double

    Property Vz As New Units.Velocity()

    Property Pz As New Units.WindPress()

    Property H As Double

    Property A As Double

    Property Pst As Double

    Property M As Double

    Property Muni As Double

    Property Mk As Double

End Class
