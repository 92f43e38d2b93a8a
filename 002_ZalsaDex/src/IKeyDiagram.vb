' Contract for supplying a key diagram image source together with the WPF Visibility used to show
' or hide it.
Imports System.Windows

Public Interface IKeyDiagram

    ReadOnly Property ImgKeyDiagramSource As Media.ImageSource
    ReadOnly Property ImgKeyDiagramVisible As Visibility

End Interface
