''' <summary>
''' Feature switches. SecurityLibrary sets them from the licence level whenever LicenseLevel is set.
''' </summary>
Public Module Flags

    ''' <summary>
    ''' Extensions.Clone copies with ValretroClone.DeepClone when set, otherwise with DeepCloneObject.
    ''' </summary>
    Public Property ValretroClone As Boolean

    ''' <summary>
    ''' Shared switches, read as Flags.Stack.Springs and so on. Each starts as False, so a stack
    ''' feature stays off until something sets it.
    ''' </summary>
    Public Class Stack
        Public Shared Property Springs As Boolean
        Public Shared Property GuideWGap As Boolean
        Public Shared Property GuideWDisplacement As Boolean
        Public Shared Property VortexOverrideDiameter As Boolean
        Public Shared Property NozzleLocalStress As Boolean
        Public Shared Property StackLiners As Boolean
    End Class

    ''' <summary>
    ''' Wind switches work like the Stack ones: each is a shared Boolean that reads False until it
    ''' is set. Nothing here ties one switch to another, so each must be set on its own.
    ''' </summary>
    Public Class Wind
        Public Shared Property A705 As Boolean
        Public Shared Property A710 As Boolean
        Public Shared Property A716 As Boolean
        Public Shared Property A722 As Boolean
        Public Shared Property FBC17 As Boolean
        Public Shared Property FBC20 As Boolean
        Public Shared Property FBC23 As Boolean
        Public Shared Property LShape As Boolean
        Public Shared Property BaseReactions As Boolean
        Public Shared Property MWFRSGraphics As Boolean
        Public Shared Property CCGraphics As Boolean
        Public Shared Property Tornado As Boolean
        Public Shared Property CustomRoof As Boolean
        Public Shared Property CCZoneValidation As Boolean
    End Class

End Module
