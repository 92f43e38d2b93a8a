''' <summary>
''' Contract for an object that exposes a read-write OneItemRequired flag.
''' </summary>
Public Interface IItem0Required
    Property OneItemRequired As Boolean
End Interface
