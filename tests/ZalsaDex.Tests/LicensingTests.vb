' The licence gate with the refusing licence server (stubs/SoftwareKey). Only the WPF-free part of
' the start runs here: an unregistered copy ends at None, which opens the License Manager window.

' UnmanagedLicense names its registry alias after the application assembly's GUID.
<Assembly: Runtime.InteropServices.Guid("6f0c2a51-3d7e-4b8a-9c41-2e5d8f7a1b09")>
<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

Public Class LicensingTests

    Public Sub New()
        AppInfo.AppPath = Path.Combine(Path.GetTempPath(), "ZalsaDexLicensingTests")
        AppInfo.AppAssembly = GetType(LicensingTests).Assembly
        AppInfo.ProductID = 5512
    End Sub

    <Fact>
    Public Sub StartWithRefusingServerEndsInDemo()
        AppInfo.ProductOptionIDs.AddIDs(LicenseTypes.SingleUser, LicenseLevels.Ult, False, {91001})
        RegisterInfoSave()
        LicenseLevel = LicenseLevels.Ult

        ' MainStartup's licence steps: its web-service helper is left out, as it names WPF windows.
        MLicense = New UnmanagedLicense.UnmanagedLicense
        Assert.False(MLicense.LoadFile())
        SetupModules()

        Assert.Equal(LicenseLevels.Demo, LicenseLevel)
        Assert.Equal(0, MLicense.LicenseID)
        Assert.False(Flags.Wind.Tornado)
    End Sub

    <Fact>
    Public Sub ProductOptionGivesItsLevel()
        AppInfo.ProductOptionIDs.AddIDs(LicenseTypes.SingleUser, LicenseLevels.Pro, False, {91002})
        RegisterInfoSave()
        MLicense = New UnmanagedLicense.UnmanagedLicense
        MLicense.LoadFile()

        MLicense.ProductOption.ProdOptionID = 12345
        Assert.Equal(LicenseLevels.Demo, AppInfo.ProductOptionIDs.Level)
        MLicense.ProductOption.ProdOptionID = 91002
        Assert.Equal(LicenseLevels.Pro, AppInfo.ProductOptionIDs.Level)
    End Sub

End Class
