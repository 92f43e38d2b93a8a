''' <summary>
''' Progress window for a batch run. Callers set the total once, then update the processed count and
''' current file name; each call replaces its text block's whole label.
''' </summary>
Public Class WPFBatchProgress
    Public Sub New()
        Me.InitializeComponent()
    End Sub

    Public Sub TotalFileCount(count As Integer)
        TotalFiles.Text = "Total Number of Files to be Processed: " & count.ToString
    End Sub
    Public Sub UpdateCount(count As Integer)
        FilesProcessed.Text = "Files Processed till Now: " & count.ToString
    End Sub
    Public Sub AddFileName(fileName As String)
        StatusMessage.Text = "Processing: " & fileName
    End Sub

End Class
