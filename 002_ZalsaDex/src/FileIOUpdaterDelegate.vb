''' <summary>
''' Declares a parameterless Sub delegate type, so any argument-free, non-returning method can be
''' stored or passed as one.
''' </summary>
Public Delegate Sub FileIOUpdaterDelegate()
