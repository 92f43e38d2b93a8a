' Reports two licensing failures: each method formats a message with the current license ID,
' appends it to ValretroLog, then shows it in a ValretroBox dialog.
Option Explicit On
Option Infer Off
Imports System

Public Class SecurityMessages
    Friend Shared Sub ExpiredLicense()
        Dim sMsg As String
        Dim iRetVal As Integer
        ' {1}{2} are two newlines, so a blank line separates the expiry notice from the renewal
        ' instructions.
        sMsg = String.Format("The License ID {0} is expired.{1}{2}Please renew your license via the https://secure.vendor.example/solo/customers/RenewalsAndUpgrades.aspx<title>Customer%20Portal or email mailto:support@vendor.example?subject=Licensed%20Expired for assistance.",
                             SecurityLibrary.MLicense.LicenseID,
                             Environment.NewLine,
                             Environment.NewLine)
        ValretroLog.ValretroLogAppend(sMsg)
        iRetVal = ValretroBox.Show(sMsg, "License Expired")
    End Sub
    ''' <summary>
    ''' lastError must not be Nothing, since its members are read directly while formatting.
    ''' </summary>
    Friend Shared Sub UnkownError(ByVal lastError As com.softwarekey.Client.Licensing.LicenseError)
        Dim sMsg As String = ""
        ' Arguments 2 and 3 fill the primary error line, 5 and 6 the extended one, 10 the license
        ' ID; 9 and 11 end the two instruction lines.
        sMsg = String.Format("Unable to communicate with the license server.{0}{1}Error ({2}):  {3}{4}Extended Error ({5}):  {6}{7}{8}Email support@vendor.example{9} - Provide the license ID {10}{11} - Explain the situation",
            Environment.NewLine, Environment.NewLine,
            lastError.ErrorNumber, lastError.ErrorString, Environment.NewLine,
            lastError.ExtendedErrorNumber, lastError.GetWebServiceErrorMessage(lastError.ExtendedErrorNumber), Environment.NewLine, Environment.NewLine,
            Environment.NewLine,
            SecurityLibrary.MLicense.LicenseID, Environment.NewLine)
        ValretroLog.ValretroLogAppend(sMsg)
        ValretroBox.Show(sMsg, "License Communication Failed.")
    End Sub
End Class
