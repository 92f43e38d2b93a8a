' Stand-in for SautinSoft PdfFocus (PDF to Word), written from the members ZalsaDex calls. PDF to
' Word conversion is not available in this build: no PDF is read (PageCount stays 0) and OpenPdf
' and ToWord return the failure code, so the callers write no Word file.
Namespace SautinSoft

    Public Class PdfFocus
        ''' <summary>Returned by OpenPdf and ToWord: conversion is not available.</summary>
        Public Const NotAvailable As Integer = 1

        Public Class CWordOptions
            Public Enum eWordDocument
                Docx
            End Enum
            Public Enum eRenderMode
                Flowing
            End Enum
            Public Property Format As eWordDocument
            Public Property RenderMode As eRenderMode
            Public Property DetectTables As Boolean
            Public Property KeepCharScaleAndSpacing As Boolean
            Public Property ShowInvisibleText As Boolean
        End Class

        Public ReadOnly Property WordOptions As New CWordOptions
        Public ReadOnly Property PageCount As Integer = 0

        Public Shared Sub SetLicense(serial As String)
        End Sub

        Public Function OpenPdf(path As String) As Integer
            Return NotAvailable
        End Function

        Public Function ToWord(path As String) As Integer
            Return NotAvailable
        End Function

        Public Sub ClosePdf()
        End Sub
    End Class

End Namespace
