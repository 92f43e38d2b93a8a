''' <summary>
''' Module-level flag shared by the whole process. It stays False unless a test sets it.
''' </summary>
Public Module Testing
''' <summary>
''' Disables runtime messages so that the Unit Testing does not popup error messages when testing.  
''' </summary>
Property DisableRunTimeMessagesForTesting As Boolean = False
End Module
