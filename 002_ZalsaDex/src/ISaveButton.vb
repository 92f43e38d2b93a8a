' Contract that exposes whether saving is currently enabled, as a read-only Boolean.
Imports System.ComponentModel

Public Interface ISaveButton
    ReadOnly Property SaveEnabled As Boolean

End Interface
