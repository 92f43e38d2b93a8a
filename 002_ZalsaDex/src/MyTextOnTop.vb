' Text entity that shows through other geometry. Draw and Render each save the rasterizer state,
' switch to DepthStencilClipDisabled so depth testing cannot hide the text, and run the base
' drawing.
Imports devDept.Eyeshot.Entities
Imports devDept.Geometry
Imports devDept.Graphics

Public Class MyTextOnTop
    Inherits Text

    Public Sub New(another As Text)
        MyBase.New(another)
    End Sub

    Protected Overrides Sub Draw(data As devDept.Eyeshot.DrawParams)

        data.RenderContext.PushRasterizerState()
        data.RenderContext.SetState(rasterizerStateType.DepthStencilClipDisabled, False)
        MyBase.Draw(data)
        ' Popping restores the pushed state; without it, later entities would also draw with depth
        ' testing off.
        data.RenderContext.PopRasterizerState()
    End Sub

    Protected Overrides Sub Render(data As devDept.Eyeshot.RenderParams)

        data.RenderContext.PushRasterizerState()
        data.RenderContext.SetState(rasterizerStateType.DepthStencilClipDisabled, False)
        MyBase.Render(data)
        data.RenderContext.PopRasterizerState()
    End Sub

End Class
