' Acts as the placeholder vortex standard when no code is selected: it shows one disabled message
' entry, writes nothing to file, and its Analysis always returns Nothing.
Imports System.ComponentModel
<Serializable> Public Class ClsVortex_None
    Inherits VortexBase
    Implements IVortexStandard

    Public ReadOnly Property CodeDescEnabled As Boolean
        Get
            Return False
        End Get
    End Property
    ''' <summary>
    ''' SetEnable always returns False, so the message is shown but can never be edited.
    ''' </summary>
    Public Property CodeDescUI As UIString =
        New UIString(Me, NameOf(CodeDesc), NameOf(CodeDesc),
            "Go to the Design Standard tab in order to select the vortex code.",
            "CodeDescUI") With {.Description = "No Vortex Code is Entered.", .SetEnable = Function(x) False}

    Public Overrides ReadOnly Property UIEntries As IEnumerable(Of IEntry)
        Get
            Return {CodeDescUI}
        End Get
    End Property

    Sub New()

        Code_Vortex = "Code_Vortex_None"

    End Sub

    Public Shadows Function Clone() As ClsVortex_None

        ' Only base-class state is copied, since this type adds no settings of its own.
        Return New ClsVortex_None().With(Sub(x) CloneBase(x))

    End Function

    Public Overrides Sub FileIO(ByVal prefix As String) Implements IVortexStandard.FileIO
        '*** Nothing to Write
    End Sub

    Public Function Analysis(ByVal _TOCLevel As Integer) As ClsOutput_Collection Implements IVortexStandard.Analysis
        Return Nothing
    End Function


End Class
