''' <summary>
''' Shared composite format for left-aligned member text rows, widths 10, 15, 15.
''' </summary>
Module MemberModule
  Public MemberFormat = "{0,-10} {1,-15} {2,-15}"

End Module
