''' <summary>
''' Holds two sets of text constants in two structures: base plate arrangements, and the supports a
''' base plate can sit on. Single is bracketed because it is a reserved word in Visual Basic.
''' </summary>
Public Structure BasePlateTypes
    Public Const None As String = "None"
    Public Const ChairCont As String = "Chair Continuous Plate"
    Public Const ChairSeg As String = "Chair Segmented Plate"
    Public Const [Single] As String = "Single Baseplate"
    Public Const SingleGus As String = "Single Baseplate with Gussets"
End Structure

Public Structure BPSupportTypes
    Public Const Concrete As String = "Concrete Foundation"
    Public Const SteelRigid As String = "Rigid Steel Base"
    Public Const SteelBeams As String = "Steel Beams"

End Structure
