' Holds one public integer constant, ManualActivation, reachable program-wide through the module.
Imports System.Security.Cryptography
Imports System.Management

Public Module LicenseModule
    Public Const ManualActivation As Integer = 3
End Module
