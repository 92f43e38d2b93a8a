' Relabels the inherited figure as 30.3-6 and binds special criteria 0 and 1 to new 30.3-2A and
' 30.3-2B figures. The base constructor must already have created both of those entries.
Imports ZalsaDex

<Serializable()>
Public Class A722_CC_Fig30_3_6
    Inherits A716_CC_Fig30_3_6

    Sub New()
        Me.Reference = $"{Ref.Fig}30.3-6"

        Me.RefGabled0to7Deg = "30.3-2A"
        Me.RefGabled7to10Deg = "30.3-2B"

        With Me.SpecialCriteria(0)
            .AlternateClass = New A722_CC_Fig30_3_2a
            .AlternateNotes = Me.SpecialNote0to7
        End With

        With Me.SpecialCriteria(1)
            .AlternateClass = New A722_CC_Fig30_3_2b
            .AlternateNotes = Me.SpecialNote7to10
        End With

    End Sub

End Class
