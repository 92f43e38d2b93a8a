' Contract to build a model into a UCEyeshot3D control. The UpdateTextArrowSliders option defaults
' to True.
Imports devDept.Eyeshot
Public Interface IModelBuild
    Sub ModelBuild(Eyeshot3D As UCEyeshot3D, Optional UpdateTextArrowSliders As Boolean = True)

End Interface
