' Contract for a riser shown in an Eyeshot 3D view. It receives its UCEyeshot3D control and runs
' SequenceAll with per-stage flags, where only Seq_Lift defaults to False. It also lists its
' layers and IEyeshotEntity sub-items, and updates an entity's layer.
Imports devDept.Eyeshot
Imports ZalsaDex.Reports
Public Interface IRiser
    Property EntitiesChanged As Boolean
    Sub Eyeshot3DSet(_Eyeshot3D As UCEyeshot3D)
    Function IsRiser() As Boolean
    Sub SequenceAll(Optional Seq_Anal As Boolean = True, Optional Seq_Dwg As Boolean = True, Optional Seq_Wt As Boolean = True, Optional Seq_Lift As Boolean = False, Optional UpdateSectionProperties As Boolean = True)
    Function Layers() As IEnumerable(Of String)
    Function RiserSubItems() As IEnumerable(Of IEyeshotEntity)
    Sub EntitiesLayerUpdate(EyeshotEntity As IEyeshotEntity)

End Interface
