Public Module OldFiles

    ''' <summary>
    ''' Position to a particular line in the open file
    ''' based on the text keyword. Failure to find keyword
    ''' will result in EOL condition.
    ''' </summary>
    ''' <param name="index"></param>
    ''' <param name="keyword"></param>
    ''' <param name="retval"></param>
    Public Sub Findkeyword(ByRef index As Short, ByRef keyword As String, Optional ByRef retval As Short = 0)
        ' A match is a quote-stripped line reading "=keyword", compared trimmed and ignoring case,
        ' and the next read returns the line after it. retval stays 0 on a match and is 99 if the
        ' file ends first.
        Dim buffer As String
        Dim temp As String
        Dim templine As String
        Dim testline As String
        retval = 0
        Do Until EOF(index)
            templine = LineInput(index)
            testline = StripQuotesEnds(templine)
            buffer = Left(testline, 1)
            If buffer = "=" Then
                testline = Right(testline, Len(testline) - 1).Trim
                temp = Right(testline, CShort(Len(testline)))
                If UCase(Trim$(temp.ToCharArray)) = UCase(Trim$(keyword.ToCharArray)) Then Exit Sub
            End If
        Loop
        If EOF(index) Then
            retval = 99
        End If
    End Sub

End Module
