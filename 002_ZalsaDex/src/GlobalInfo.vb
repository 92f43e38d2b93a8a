Imports Microsoft.VisualBasic.ApplicationServices
Imports System.Threading.Tasks
Imports ZalsaDex.Valretro_ApplicationInfo
Public Module GlobalInfo
    Public Sub AppInfoSetup()
        Call AppSetup(System.Reflection.Assembly.GetExecutingAssembly)
    End Sub

    Public Property UnitTestingActive As Boolean = False
    ''' <summary>
    ''' Async Sub: the caller resumes at the first Await, so the registry keys may not be written
    ''' yet when AppInfoSetup returns.
    ''' </summary>
    Public Async Sub AppSetup(ByVal currentAssembly As System.Reflection.Assembly)
        AppInfo.AppAssembly = currentAssembly
        'This is a global class ("global.Valretro_ApplicationInfo.APPINFO" is the same as I would call with an Import statement "APPINFO")
        Dim info As New AssemblyInfo(currentAssembly)

        'INITIAL SETUP OF MANDATORY PROPERTIES
        'All but Log_AppendLogFilesDirectory will be used for Error Logging, so this much must be done before
        'Trying to use any code that might fail

        Globalization.CultureInfo.CurrentCulture = System.Globalization.CultureInfo.InvariantCulture
        ' Invariant culture keeps number and date parsing and formatting independent of the user's
        ' regional settings.
        Globalization.CultureInfo.CurrentUICulture = System.Globalization.CultureInfo.InvariantCulture
        Threading.Thread.CurrentThread.CurrentCulture = System.Globalization.CultureInfo.InvariantCulture
        Threading.Thread.CurrentThread.CurrentUICulture = System.Globalization.CultureInfo.InvariantCulture

        AppInfo.Name = info.AssemblyName
        ' The data folder sits under the roaming application data folder, named after the
        ' assembly.
        AppInfo.AppPath = Environment.GetFolderPath(Environment.SpecialFolder.ApplicationData) & "\" & AppInfo.Name
        AppInfo.SetVersion(info.Version.Major, info.Version.Minor, info.Version.Build, info.Version.Revision)
        AppInfo.Copyright = info.Copyright.Remove(0, 18)
        ' The About window shows these; the two versions are the ones SetVersion just made.
        AppInfo.ShortVersion = AppInfo.CurrentVersion.ToString
        AppInfo.LongVersion = AppInfo.CurrentVersionString
        AppInfo.Year = Now.Year.ToString
        AppInfo.Company = info.CompanyName

        'Need to set the Default Folder to the location of the executable file in case for loading settings before
        'Loading new executables and needing to create Process strings.
        Try
            Dim strPath As String
            ' The executable's folder becomes the working folder, so relative paths resolve
            ' against it.
            strPath = System.IO.Path.GetDirectoryName(Reflection.Assembly.GetExecutingAssembly().Location)
            IO.Directory.SetCurrentDirectory(strPath)
        Catch ex As Exception
            ValretroLog.ValretroLogAppend($"Error Setting Current Directory: {ex}", False)
        End Try

        'This will only run once, and is what enables settings to persist across applications
        Try


            ' Runs the registry write on a worker thread; Await rethrows its failure so the Catch
            ' below logs it.
            Await Task.Run(Sub() Valretro_ApplicationInfo.ApplicationHelper.RegistryKeysAdd(info.DirectoryPath))

        Catch ex As Exception
            ValretroLog.ValretroLogAppend($"Error Writing to Registry: {ex}", False)
        End Try

    End Sub

End Module
