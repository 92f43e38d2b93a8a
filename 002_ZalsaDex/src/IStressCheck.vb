' Contract for one stress check: its title and TOC text, output at a TOCLevel, parameters, a
' result string, its point load, unity ratio and an edit step.
Imports ZalsaDex.Reports
Public Interface IStressCheck

    ReadOnly Property Title As String
    ReadOnly Property TOC As String
    Function Output(TOCLevel As Integer) As ClsOutput_Collection
    Function ParameterCol() As Entries
    Function Result() As String
    Property Load As ClsPtLoad
    Sub SetLoad(SetLoad As ClsPtLoad)
    ReadOnly Property UnityRatio As Units.Unity
    Function Edit() As Boolean
End Interface
