''' <summary>
''' Holds three anchor type names as public string constants.
''' </summary>
Public Structure AnchorTypes
    Public Const Stud As String = "Cast-in Stud Anchor"
    Public Const Hooked As String = "Cast-in Hooked Anchor"
    Public Const Post As String = "Post Installed Anchors"
End Structure
