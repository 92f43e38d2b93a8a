Imports System.Windows.Media

Public Class InputEchoBuilder
    ''' <summary>
    ''' Assembles the echo in order: a full header when tocEntry is given, otherwise a plain title1
    ''' line when that is given, otherwise no heading, then the body.
    ''' </summary>
    Public Shared Function Standard(class1 As IUserInput,
                                    Optional TOCLevel As Integer = 0,
                                    Optional tocEntry As String = "",
                                    Optional title1 As String = "",
                                    Optional title2 As String = "",
                                    Optional description As String = "", Optional use2Columns As Boolean = False,
                                    Optional HeaderColor As Color = Nothing,
                                    Optional HeaderSize As Single = 12,
                                    Optional HeaderStyle As General.HTMLFontStyle = General.HTMLFontStyle.Bold,
                                    Optional SeparateLongStringValues As Boolean = False) As ClsOutput_Collection

        ' An unset color falls back to blue, because an optional parameter's default must be a
        ' constant and Colors.Blue is not one.
        If HeaderColor = Nothing Then HeaderColor = Colors.Blue
        Dim cOutput As New ClsOutput_Collection

        'Add header
        If tocEntry.IsNotBlank Then
            cOutput.Add(Header(TOCLevel, tocEntry, title1, title2, description, HeaderColor, HeaderSize, HeaderStyle))
        End If

        If tocEntry.IsBlank AndAlso title1.IsNotBlank Then
            ' Without a TOC entry the title is a plain left-aligned line in the header color, with
            ' no TOC level, title2 or description.
            cOutput.AddLine(title1, PublicConst.ColorHdr, System.Windows.HorizontalAlignment.Left, 12, General.HTMLFontStyle.Regular)
        End If

        'Add body
        cOutput.Add(If(use2Columns, Body2Cols(class1, SeparateLongStringValues), Body(class1)))

        Return cOutput
    End Function

    Private Shared Function Header(ByVal TOCLevel As Integer,
                                   ByVal tocEntry As String,
                                   ByVal title1 As String,
                                   ByVal title2 As String,
                                   ByVal description As String,
                                   Optional FontColor As Color = Nothing,
                                   Optional FontSize As Single = 12,
                                   Optional FontStyle As General.HTMLFontStyle = General.HTMLFontStyle.Bold) As ClsOutput_Collection

        Dim cOutput As New ClsOutput_Collection
        If FontColor = Nothing Then FontColor = Colors.Blue

        cOutput.AddBlank()
        ' A blank line comes before the header. The TOC level and entry go to AddHdr together with
        ' both titles and the color, size and style the caller chose.
        cOutput.AddHdr(TOCLevel, tocEntry, title1, title2, "NEUTRAL", System.Windows.HorizontalAlignment.Left, FontColor, FontSize, FontStyle)
        If Not String.IsNullOrWhiteSpace(description) Then
            cOutput.AddLineMulti(description, Nothing, System.Windows.HorizontalAlignment.Left, 12, General.HTMLFontStyle.Regular, 105)
        End If
        Return cOutput
    End Function

#Region "Body"
    Private Shared Function Body(class1 As IUserInput) As ClsOutput_Collection
        Dim cOutput As New ClsOutput_Collection
        'feed in the class and it will add all the variables
        For Each ent As IEntry In class1.InputEchoFiltered.Where(Function(x) x.Header.InAny("Help").IsFalse)
            ' Each entry is output inside its own Try, so a failing entry is logged and skipped
            ' while the rest of the echo is still produced.
            Try
                cOutput.Add(ent.Output(Nothing, True))
            Catch ex As Exception
                ValretroLog.ValretroLogAppend($"InputEcho Error: {ex.Message}", False)
            End Try
        Next
        Return cOutput
    End Function

    Public Shared Function Body2Cols(class1 As IUserInput, SeparateLongStringValues As Boolean) As ClsOutput_Collection
        Dim cOutput As New ClsOutput_Collection
        ' All parameters of the class are laid out by AddParamDescVal2Col in one call, not entry
        ' by entry.
        cOutput.AddParamDescVal2Col(class1, SeparateLongStringValues)
        Return cOutput
    End Function
#End Region

End Class
