Option Explicit On
#Region "Intro"
'Pipe Configuration Classes
'This code is used to define pipe configurations, which can be Hot or Cold, Corroded or not corroded, at a certain riser angle to grade.
'Each pipe configuration can be defined with a direction, a riser angle (in degrees), a description, and a GapsEngaged flag indicating whether the gaps are open.

#End Region

<Serializable()> Public Class ClsConfig
            Inherits UniversalParent

#Region "Properties"


    Property [IsHot] As Boolean
    Property [Corroded] As Boolean
    Property [Desc] As String
    Property [Direction] As Double
    Property [RiserAngle] As Double
    ''' <summary>
    ''' True is reported as "Open Gap(s)" by Description.
    ''' </summary>
    Property [GapsEngaged] As Boolean ' Nouvelle propriété pour stocker l'état d'activation

#End Region

#Region "Constructor"

    Sub New()
        MyBase.New()
    End Sub

    Sub New(_Hot As Boolean, _Corroded As Boolean, _Direction As Double, _RiserAngle As Double, _Desc As String, _GapsEngaged As Boolean)
        IsHot = _Hot
        Corroded = _Corroded
        Desc = _Desc
        Direction = _Direction
        RiserAngle = _RiserAngle
        GapsEngaged = _GapsEngaged
    End Sub

    ''' <summary>
    ''' Parts always follow this order: hot/cold, corrosion, riser angle, gaps. With all flags set,
    ''' the output looks like "Hot &amp; Corroded Riser Angle is 30 Deg to Grade &amp; Open Gap(s)".
    ''' </summary>
    Public Function Description(Optional Incl_Ris_Angle As Boolean = False, Optional Include_HotCold As Boolean = False, Optional Include_GapsEngaged As Boolean = False) As String
        Dim _hot As String = If(Include_HotCold = False, "", If(IsHot, "Hot", "Cold"))
        Dim _corr As String = If(Corroded, "Corroded", "UnCorroded")
        ' Format "#" rounds to a whole number, so 22.6 gives "23", and zero gives an empty string.
        Dim _RA As String = "Riser Angle is " & Format(Me.RiserAngle, "#") & " Deg to Grade"
        Description = If(Include_HotCold, _hot & " & " & _corr, _corr)
        If Incl_Ris_Angle Then Description = Description & " " & _RA

        If Include_GapsEngaged Then
            Description = String.Format("{0} & {1}", Description, If(GapsEngaged, "Open Gap(s)", "Closed Gap(s)"))
        End If

    End Function

#End Region

End Class
<Serializable()> Public Class ClsConfig_Collection
    Inherits List(Of ClsConfig)

#Region "Constructor"
    Sub New()
        MyBase.New()
    End Sub

#End Region

    ''' <summary>
    ''' If GapsEngaged is omitted, the case is added with closed gaps.
    ''' </summary>
    Overloads Sub Add(Hot As Boolean, Corroded As Boolean, Direction As Double, RiserAngle As Double, Desc As String, Optional GapsEngaged As Boolean = False)
        MyBase.Add(New ClsConfig(Hot, Corroded, Direction, RiserAngle, Desc, GapsEngaged))
    End Sub

End Class
