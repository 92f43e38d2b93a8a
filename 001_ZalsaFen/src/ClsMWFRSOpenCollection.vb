' A generic list of open-roof MWFRS calculators. Each entry is built from a roof type and a wind
' direction. Generate_Output concatenates every entry's output against one shared 3D model.
Imports ZalsaDex
<Serializable> Public Class ClsMWFRSOpenCollection(Of T As {IMWFRSOpen, New})
    Inherits List(Of T)

    Public Overloads Sub Add(OpenBuilding As IRoofTypeOpen, Wind_Direction As String)
        Dim toAdd As IMWFRSOpen = New T()
        toAdd.SetAll(OpenBuilding, Wind_Direction)
        Add(toAdd)
    End Sub

    Public Function Generate_Output(ByRef Model3D As ClsModel3D) As ClsOutput_Collection
        Dim output As New ClsOutput_Collection

        For Each item As T In Me
            output.Add(item.Generate_Output(Model3D))
        Next

        ' The reaction summary is appended only after all entries have written their output, so it
        ' covers the combined collection.
        If MainMenuGlobal.ASCE.Settings.ShowReacs.In({"Detailed", "Summary"}) Then Model3D.ReactionSummary(output)
        Return output
    End Function

End Class
