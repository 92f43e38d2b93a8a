Imports System.Windows
Imports System.Windows.Documents
Imports System.Windows.Media

Public Module PaperSettings

#Region "CONSTANTS"

    ''' <summary>
    ''' WPF lays out in device-independent units of 1/96 inch, so inches times this gives layout
    ''' units; for example, 8.5 in becomes 816.
    ''' </summary>
    Public Const PXPerInch As Integer = 96

#End Region

#Region "VARIABLES"

    ''' <summary>
    ''' A single module-level preview instance is shared by every caller of this module.
    ''' </summary>
    Public Property PrintPreviewMaster As PrintPreview = New PrintPreview

#End Region

#Region "METHODS"

    ''' <summary>
    ''' Adds text to the datamodel, which is used to create the PrintPreview
    ''' </summary>
    Public Sub AddText(FixedPage As FixedPage, text As String, ByRef x As Double, ByRef y As Double, Optional width As Double = Double.PositiveInfinity, Optional fontSize As Double = 12, Optional alignment As HorizontalAlignment = HorizontalAlignment.Center, Optional foreGround As Brush = Nothing,
                     Optional fontWeight As FontWeight = Nothing, Optional fontStyle As FontStyle = Nothing, Optional textDecorations As TextDecorationCollection = Nothing, Optional updateX As Boolean = False, Optional updateY As Boolean = False)
        Dim ui As UIElement = PrintPreview.GetTextBlock(text, x, y, width, fontSize, alignment, foreGround, fontWeight, fontStyle, textDecorations)

        FixedPage.Children.Add(ui)
        Dim size As Size = PrintPreview.MeasureUI(ui)

        ' x and y work as a ByRef cursor. With updateX, x advances by the fixed width if one was
        ' given, else by the measured text width; width 200 moves x by 200 whatever the text. With
        ' updateY, y advances by the measured height.
        If updateX = True Then x += If(width <> Double.PositiveInfinity, width, size.Width)
        If updateY = True Then y += size.Height
    End Sub

#End Region

End Module
