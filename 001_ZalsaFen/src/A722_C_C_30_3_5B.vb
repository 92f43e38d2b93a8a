' Reuses the A716 30.3-5B figures; the overhang class gives every inherited special criterion one
' shared overhang note.
Imports ZalsaDex.Extensions

<Serializable()>
Public Class A722_CC_Fig30_3_5b
    Inherits A716_CC_Fig30_3_5b
End Class

<Serializable()>
Public Class A722_CC_Fig30_3_5b_OH

    Inherits A716_CC_Fig30_3_5b_OH

    Sub New()
        Dim note As String() = {"Overhang GCp determined from adding applicable roof GCp on top to applicable Wall GCp on bottom"}
        For Each SpecCriteria In Me.SpecialCriteria
            SpecCriteria.AlternateNotes = note
        Next
    End Sub

End Class
