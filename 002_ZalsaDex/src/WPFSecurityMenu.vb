''' <summary>
''' The licence entry of the programs' Help menus: opens the License Manager (WPFLicense), which
''' leads on to manual activation and deactivation.
''' </summary>
Public Class WPFSecurityMenu
    Inherits MenuItem

    Sub New()
        Header = "_License Manager"
    End Sub

    Protected Overrides Sub OnClick()
        MyBase.OnClick()
        WPFLicense.Edit()
    End Sub
End Class
