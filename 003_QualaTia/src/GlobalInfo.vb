''' <summary>
''' Hands the running assembly to ZalsaDex.GlobalInfo.AppSetup for application-wide setup.
''' </summary>
Public Module GlobalInfo
    Public Sub AppInfoSetup()
        ZalsaDex.GlobalInfo.AppSetup(System.Reflection.Assembly.GetExecutingAssembly())
    End Sub
End Module
