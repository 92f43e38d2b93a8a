''' <summary>
''' Fatigue standard used when no fatigue code is selected. It shows a disabled explanatory entry
''' and the service-life input, and it saves only the life under a "NONE." prefix, defaulting to 50
''' years.
''' </summary>
<Serializable>
Public Class ClsFatigue_None : Inherits FatigueBase : Implements IFatigueStandard

    Public Property CodeDescUI As UIString
    Public Overrides ReadOnly Property UserInput As IEnumerable(Of IEntry)
        Get
            UserInput = {CodeDescUI, TyrsLifeUI}
        End Get
    End Property

    Public Sub New()

        CodeDescUI = New UIString(Me, NameOf(CodeDesc), NameOf(CodeDesc),
                                  "Go to the design standard tab to select a fatigue code.  It may be that the vortex shedding code is not one that generates equivalent loading and checks per fatigue, and in those instances the fatigue code is not utilized.", "CodeDescUI") With {.Description = "No Fatigue Code is Entered.", .SetEnable = Function(x) False}

        Code_Fatigue = "Code_Fatigue_None"
        CodeDesc = "Code_Fatigue_None"

        TyrsLife = 50

    End Sub

    Public Function Clone() As ClsFatigue_None
        Dim NewClone = New ClsFatigue_None
        With NewClone
            ' Only base state is copied, since this standard adds no inputs of its own beyond the
            ' fixed description entry.
            CloneBase(.[With])
            Return .[With]
        End With
    End Function

    Public Overrides Sub FileIO(prefix As String) Implements IFatigueStandard.FileIO

        prefix &= "NONE."
        ValretroFileIO.LineIO(prefix & "LIFE", TyrsLife, 50)

    End Sub

End Class
