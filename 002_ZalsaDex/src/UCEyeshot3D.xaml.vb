Partial Public Class UCEyeshot3D

End Class
