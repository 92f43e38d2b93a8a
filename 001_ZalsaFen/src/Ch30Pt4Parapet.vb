''' <summary>
''' Represents the data stored by the user input form for Ch 30 Pt 4
''' </summary>
<Serializable>
Public Class Ch30Pt4Parapet
    Property Area As Double
    Property Thirdrule As Boolean

    Property Zone As String
    Property Zone_Wall As String
    Property Zone_Roof As String
    Property P1 As Double
    Property P2 As Double
    ''' <summary>
    ''' P3 has no setter and always returns P1, so side B's first pressure cannot differ from side
    ''' A's.
    ''' </summary>
    ReadOnly Property P3() As Double
        Get
            P3 = P1
        End Get
    End Property
    Property P4 As Double
    Property PTable1 As Double
    Property PTable2 As Double
    ''' <summary>
    ''' PTable3, RF3 and Letter3 mirror PTable1, RF1 and Letter1 in the same way.
    ''' </summary>
    ReadOnly Property PTable3() As Double
        Get
            PTable3 = PTable1
        End Get
    End Property
    Property PTable4 As Double
    Property RF1 As Double
    Property RF2 As Double
    ReadOnly Property RF3() As Double
        Get
            RF3 = RF1
        End Get
    End Property
    Property RF4 As Double
    Property Letter1 As String
    Property Letter2 As String
    ReadOnly Property Letter3() As String
        Get
            Letter3 = Letter1
        End Get
    End Property
    Property Letter4 As String

#Region "Constructors"
    ''' <summary>
    ''' Empty constructor
    ''' </summary>
    Public Sub New()
    End Sub
#End Region

    ''' <summary>
    ''' Horizontal Design Pressure on side A of structure using Chapter 30 Pt 1
    ''' </summary>
    ''' <returns>Double - total design pressure on side A</returns>
    Public Function LCA() As Double
        ' The result is P1 minus P2, so P1 = 30 and P2 = -20 gives 50.
        LCA = P1 - P2
    End Function

    ''' <summary>
    ''' Horizontal Design Pressure on side B of structure using Chapter 30 Pt 1
    ''' </summary>
    ''' <returns>Double - total design pressure on side B</returns>
    Public Function LCB() As Double
        ' Because P3 is P1, this always equals P1 - P4.
        LCB = P3 - P4
    End Function
End Class
