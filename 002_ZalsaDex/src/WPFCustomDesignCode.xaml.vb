' Shows the agreement text in a modal window and prints it on request; the print handler turns the
' text block into a one-paragraph flow document, and any exception goes to WPFError.ShowMessage.
Imports System.Windows.Controls
Imports System.Windows.Documents

Public Class WPFCustomDesignCode
    Sub New()

        ' This call is required by the designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.

    End Sub
    Sub LaunchForm()
        Me.ShowDialog()
    End Sub
    Dim pDialog As PrintDialog
    Dim flDoc As FlowDocument
    Dim idpSource As IDocumentPaginatorSource
    Private Sub BtnPrint_Click(sender As Object, e As Windows.RoutedEventArgs) Handles BtnPrint.Click
        Try
            pDialog = New PrintDialog()
            ' A null dialog result counts as False, so nothing prints unless the user confirms.
            If pDialog.ShowDialog().GetValueOrDefault() Then
                flDoc = New FlowDocument(New Paragraph(New Run(TxtBlkDesignCodeAgreement.Text)))
                flDoc.PagePadding = New Windows.Thickness(50)
                flDoc.ColumnGap = 0
                ' Matching the column width to the printable width keeps the text in one column
                ' across the page.
                flDoc.ColumnWidth = pDialog.PrintableAreaWidth
                idpSource = flDoc
                pDialog.PrintDocument(idpSource.DocumentPaginator, "AgreementPrint")
            End If
        Catch ex As Exception
            WPFError.ShowMessage(ex)
        End Try
    End Sub
End Class
