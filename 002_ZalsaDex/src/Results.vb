' Upper-case check results: neutral, fail, pass or warning. VortexResults writes pass and fail in
' mixed case instead.
Partial Module PublicConst

    Structure Results

        Public Const Neutral As String = "NEUTRAL"
        Public Const Fail As String = "FAIL"
        Public Const Pass As String = "PASS"
        Public Const Warning As String = "WARNING"

    End Structure

End Module
