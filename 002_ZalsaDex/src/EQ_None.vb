''' <summary>
''' Seismic standard if none is selected.
''' </summary>
<Serializable>
Public Class EQ_None
    Inherits EQBase
    Implements ISeismicStandard

    Public ReadOnly Property CodeDescEnabled As Boolean
        Get
            Return False
        End Get
    End Property

    ''' <summary>
    ''' SetEnable always returns False, so this entry only displays its message and cannot be
    ''' edited.
    ''' </summary>
    Public Property CodeDescUI As UIString = New UIString(Me, "CodeDesc", "CodeDesc", "Go to the Design Standard tab in order to select the seismic code.", NameOf(CodeDescUI)) With {.Description = "No Seismic Code is Entered.",
         .SetEnable = Function() False}

    Public Overrides ReadOnly Property UserInput As IEnumerable(Of IEntry)
        Get
            Return {CodeDescUI}

        End Get

    End Property

    ''' <summary>
    ''' Writes and reads nothing, so no seismic data is stored while no standard is chosen.
    ''' </summary>
    Public Overrides Sub FileIO(prefix As String) Implements ISeismicStandard.FileIO

        'Do nothing

    End Sub

    Sub New()
        Code_Seismic = "Code_Seismic_None"

    End Sub

    ''' <summary>
    ''' Returns a fresh instance whose base state is copied by CloneBase.
    ''' </summary>
    Public Shadows Function Clone() As EQ_None

        Dim x As New EQ_None
        Me.CloneBase(x)
        Return x

    End Function

    ''' <summary>
    ''' Returns Nothing rather than an empty collection, so any caller must handle a null report.
    ''' </summary>
    Public Function Calculations(FEA As ClsRisFEA) As ClsOutput_Collection Implements ISeismicStandard.Calculations

        Return Nothing

    End Function

End Class
