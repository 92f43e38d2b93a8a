' Relabels the inherited figure as 30.3-4 and sends its first special criterion to a new
' A722_CC_Fig30_3_2a.
Imports ZalsaDex

<Serializable()>
Public Class A722_CC_Fig30_3_4_10to30Deg
    Inherits A716_CC_Fig30_3_4_10to30Deg

    Sub New()

        Me.Reference = $"{Ref.Fig}30.3-4"
        Me.RefRoofFig = "30.3-2A"

        With Me.SpecialCriteria(0)
            .AlternateClass = New A722_CC_Fig30_3_2a
            .AlternateNotes = Me.NoteSpecial
        End With

    End Sub

End Class
