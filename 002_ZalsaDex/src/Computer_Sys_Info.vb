' Gathers host details (OS version from WMI, bitness, memory size, and each monitor's resolution
' and DPI scaling) and writes them to the log through UpdateValretroLog. The shared constructor
' parses the OS version once into OsVersion, and every OS helper reads that array by index. The
' Post_Code_ functions reduce OS, bitness and memory to short codes, and the matching Read_Code_
' functions turn a code back into text. Screen lines combine Screen.AllScreens with two native DPI
' readings per monitor.
Imports System.Management
Imports System.Windows.Forms
Imports System.Drawing
Imports System.Runtime.InteropServices
Imports System.Security.Cryptography
Imports System.Runtime.CompilerServices

Public Class Computer_Sys_Info
    ''' <summary>
    ''' Holds the major, minor and build parts of the version string, filled once by the shared
    ''' constructor and read at indexes 0 to 2.
    ''' </summary>
    Private Shared ReadOnly Property OsVersion As String() 'Current OS version.

    ''' <summary>
    ''' Width in GB of each memory band. Post_Code_Memory divides by it and Read_Code_Memory
    ''' multiplies by it, so both sides must use the same value.
    ''' </summary>
    Private ReadOnly Memory_Increment As Double = 4


    Private Declare Function MonitorFromPoint Lib "User32.dll" (pt As Point, dwFlags As UInt32) As IntPtr

    Private Declare Function GetDpiForMonitor Lib "Shcore.dll" (hmonitor As IntPtr, dpiType As DpiType, ByRef dpiX As UInt32, ByRef dpiY As UInt32) As IntPtr


    Structure SCREENS
        Dim DPI_X As Integer
        Dim DPI_Y As Integer
    End Structure


    ''' <summary>
    ''' Runs once, before the first use of any shared member. A version of "10.0.19045" splits into
    ''' {"10", "0", "19045"}.
    ''' </summary>
    Shared Sub New()
        'Reads the OS version number.
        Try
            Dim Mos As New ManagementObjectSearcher("SELECT * FROM Win32_OperatingSystem")
            Dim MosResults As ManagementObjectCollection = Mos.Get
            ' Only the first WMI result is used.
            _OsVersion = MosResults.Cast(Of ManagementObject)().First()("Version").ToString.Split(".")
        Catch ex As Exception
            ' The three placeholder entries keep indexes 0 to 2 valid, and Post_Code_OS maps the
            ' resulting "Error.Error" to 0.
            _OsVersion = {"Error", "Error", "Error"}
        End Try
    End Sub

    Private Shared Function Is64Bit() As Boolean
        Return Environment.Is64BitOperatingSystem
    End Function

    Private Shared Function OperatingSystem_Complete() As String
        Return "Windows " & OsVersion(0) & "." & OsVersion(1) & "." & OsVersion(2)
    End Function

    Private Function OperatingSystem_Version() As String
        Return OsVersion(0) & "." & OsVersion(1)
    End Function

    Private Function OperatingSystem_Build() As String
        Return OsVersion(2)
    End Function

    Enum DpiType
        MDT_EFFECTIVE_DPI = 0
        MDT_ANGULAR_DPI = 1
        MDT_RAW_DPI = 2
    End Enum

    Private Shared Function Physical_Memory_GB() As Integer
        ' Divides by 10^9 and Int truncates, so 17,500,000,000 bytes reports 17.
        Return Int(My.Computer.Info.TotalPhysicalMemory / 1000000000)
    End Function

    Public Function Virtual_Memory_GB() As Integer
        Return Int(My.Computer.Info.TotalVirtualMemory / 1000000000)
    End Function

    Private Shared Sub GetDpi(ByVal targetScreen As Screen, ByVal dpiType As DpiType, ByRef dpiX As UInteger, ByRef dpiY As UInteger)
        ' The point lies 5 pixels inside the screen's top-left corner, so MonitorFromPoint
        ' resolves that screen's monitor.
        Dim pnt As New Point(targetScreen.Bounds.Left + 5, targetScreen.Bounds.Top + 5)
        Dim hmonitor As IntPtr = MonitorFromPoint(pnt, 2)
        ' The DPI values come back through the ByRef dpiX and dpiY, which Display reads.
        Dim result As IntPtr = GetDpiForMonitor(hmonitor, dpiType, dpiX, dpiY)
    End Sub

    Private Shared Function Display(ByVal targetScreen As Screen, ByVal type As DpiType) As SCREENS
        Dim dpiX, dpiY As Uint32
        GetDpi(targetScreen, type, dpiX, dpiY)
        Return New SCREENS With {.DPI_X = dpiX, .DPI_Y = dpiY}
    End Function

    Private Shared Function GetScreenResolutions() As String
        Try
            Dim Str = Environment.NewLine
            Dim screenList As Screen() = Screen.AllScreens
            Str &= String.Format("Monitor Count: {0}{1}", screenList.Count(), Environment.NewLine)
            Dim primaryScreen As Screen = Screen.PrimaryScreen, width, height, ratio As Integer
            width = Screen.PrimaryScreen.Bounds.Width
            height = Screen.PrimaryScreen.Bounds.Height
            ' Here dpiRawPrimary holds the effective reading and dpiScreenPrimary holds the raw
            ' one.
            Dim dpiRawPrimary = Display(primaryScreen, DpiType.MDT_EFFECTIVE_DPI)
            Dim dpiScreenPrimary = Display(primaryScreen, DpiType.MDT_RAW_DPI)
            ' Effective DPI over raw DPI as a percentage: an effective 144 against a raw 96 gives
            ' 150.
            ratio = Math.Round(dpiRawPrimary.DPI_Y / dpiScreenPrimary.DPI_Y * 100, 0)
            Str &= String.Format("Primary Screen: {0} x {1} Ratio: {2}%{3}", width, height, ratio, Environment.NewLine)
            ' The loop covers every screen, including the primary one, and each line adds the
            ' index, device name and working area.
            For i As Integer = 0 To screenList.Count - 1
                Dim currentScreen = screenList(i)
                Dim dpiRaw = Display(currentScreen, DpiType.MDT_EFFECTIVE_DPI)
                Dim dpiScreen = Display(currentScreen, DpiType.MDT_RAW_DPI)
                ratio = Math.Round(dpiRaw.DPI_Y / dpiScreen.DPI_Y * 100, 0)
                width = currentScreen.Bounds.Width
                height = currentScreen.Bounds.Height
                Str &= String.Format("Screen({0}): {1} x {2} Ratio: {3}% - {4} - {5}{6}", i, width, height, ratio, currentScreen.DeviceName, currentScreen.WorkingArea, Environment.NewLine)
            Next
            Return Str
        Catch ex As Exception
            ValretroLog.ValretroLogAppend("Error Retrieving Screen Information:")
            ValretroLog.ValretroLogAppend(ex.Message)
            ValretroLog.ValretroLogAppend("Error Retrieving Screen Information End.")
            Return ("Error Retrieving Screen Info")
        End Try
    End Function

    Public Function Post_Code_OS() As Integer
        'Windows 7 = 6.1
        'Windows 8 = 6.2
        'Windows 8.1 = 6.3
        'Windows 10 (10.0.1511 or Less) = 4
        'Windows 10 (10.0.1607 or Greater) = 5
        'Windows 11 (10.0.22000.xxx or Greater) = 6
        'Windows 10 highly recommended. 
        Select Case OperatingSystem_Version()
            Case "6.1" 'Windows 7
                Return 1
            Case "6.2" 'Windows 8
                Return 2
            Case "6.3" 'Windows 8.1
                Return 3
            Case "10.0" 'Windows 10 or greater.
                Dim OS_Build As Double
                ' The build is compared as a number: Val("19045") gives 19045, which returns 5,
                ' and 22631 returns 6.
                OS_Build = Val(OperatingSystem_Build())

                ' The bands are tested from the highest down, so each build lands in the first
                ' band it reaches.
                If OS_Build >= 22000 Then
                    Return 6
                ElseIf OS_Build >= 14393 Then
                    Return 5
                ElseIf OS_Build < 14393 Then
                    Return 4
                End If

            ' Any other version, including "Error.Error" from a failed query, gives 0.
            Case Else
                Return 0
        End Select
    End Function

    ''' <summary>
    ''' Decodes Post_Code_OS results passed as strings. For example, "5" gives the Windows 10 1607+
    ''' label.
    ''' </summary>
    Private Function Read_Code_OS(ByVal Code As String) As String
        ' Code 0 falls through to "Windows Unknown".
        Select Case Code
            Case "1"
                Return "Windows 7 (6.1)"
            Case "2"
                Return "Windows 8 (6.2)"
            Case "3"
                Return "Windows 8.1 (6.3)"
            Case "4"
                Return "Windows 10 (10.0.1511 or Less)"
            Case "5"
                Return "Windows 10 (10.0.1607 or Greater)"
            Case "6"
                Return "Windows 11 (10.0.22000 or Greater)"
            Case Else
                Return "Windows Unknown"
        End Select
    End Function

    ''' <summary>
    ''' Returns "1" for a 64-bit OS and "0" otherwise; Read_Code_64bit decodes it.
    ''' </summary>
    Public Function Post_Code_64bit() As String
        If Is64Bit() = True Then
            Return "1"
        Else Return "0"
        End If
    End Function

    Public Function Read_Code_64bit(ByVal Code As String) As String
        ' "1" gives the 64-bit label and "0" the 32-bit one.
        If Code = 1 Then
            Return "CPU 64 Bit"
        Else Return "CPU 32 Bit"
        End If
    End Function

    Public Function Post_Code_Memory() As String
        ' With 16 GB, Int(16 / 4) gives 4, and 7 GB gives 1. The cap keeps the code to one digit,
        ' so 36 GB and above all give "9".
        Dim data As Integer = Int(Physical_Memory_GB() / Memory_Increment)
        If data > 9 Then data = 9
        Return data.ToString
    End Function

    Public Function Read_Code_Memory(ByVal Code As String) As String
        ' Turns a code back into its band: "4" gives 16 to 20. Str puts a leading space before
        ' positive numbers, so the text reads "Memory:  16 to  20 GB".
        Dim mem_lower As String = Str(Val(Code) * Memory_Increment)
        Dim mem_upper As String = Str((Val(Code) + 1) * Memory_Increment)
        Return "Memory: " & mem_lower & " to " & mem_upper & " GB"
    End Function


    ''' <summary>
    ''' Every line goes through ValretroLogAppend, so nothing is recorded before ValretroLogStart.
    ''' </summary>
    Public Shared Sub UpdateValretroLog()
        Try
            ValretroLog.ValretroLogAppend("")
            ValretroLog.ValretroLogAppend("System Information:")
            ' Logs one CPU line per Win32_Processor object.
            Dim mos = New ManagementObjectSearcher("select * from Win32_Processor")

            For Each objMgmt As ManagementBaseObject In mos.Get()
                ValretroLog.ValretroLogAppend(String.Format("CPU: {0}", objMgmt("Manufacturer")))
            Next
            ValretroLog.ValretroLogAppend(String.Format("CPU ARCHITECTURE: {0}", Environment.GetEnvironmentVariable("PROCESSOR_ARCHITECTURE")))
            ValretroLog.ValretroLogAppend(String.Format("CPU Treads: {0}", Environment.ProcessorCount))
            ValretroLog.ValretroLogAppend(String.Format("Physical Memory: {0} GB", Physical_Memory_GB()))
            ValretroLog.ValretroLogAppend(String.Format("Operating System: {0}", OperatingSystem_Complete()))
            ValretroLog.ValretroLogAppend(String.Format("OS Reported: {0}", Environment.OSVersion))
            ValretroLog.ValretroLogAppend(String.Format("64 Bit OS: {0}", Is64Bit()))
            ValretroLog.ValretroLogAppend(String.Format("64 Bit Process: {0}", Environment.Is64BitProcess))
            ValretroLog.ValretroLogAppend(String.Format("VM Type: {0}", SecurityLibrary.VMValidation.Type))
            ValretroLog.ValretroLogAppend("")
            ' GetScreenResolutions catches its own errors, so a screen failure still produces this
            ' line.
            ValretroLog.ValretroLogAppend(String.Format("Monitor Info: {0}", GetScreenResolutions()))
        Catch ex As Exception
            ValretroLog.ValretroLogAppend("Error Retrieving System Information:")
            ValretroLog.ValretroLogAppend(ex.Message)
            ValretroLog.ValretroLogAppend("Error Retrieving System Information End.")
        End Try
    End Sub

End Class
