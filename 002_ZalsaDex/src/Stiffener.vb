' Holds serializable stiffener input: the constructor sets the title and summary UI, loads default
' values, then enables validation; private fields keep the chosen type, custom shape, material and
' section properties.
Imports System.Windows.Documents
Imports System.Xml.Serialization
Imports MathNet.Numerics
Imports ZalsaDex.Module_StrucShapes
Imports ZalsaDex.PublicConst
Imports ZalsaDex.PublicUnits
Imports ZalsaDex.Units

<Serializable> _
Partial Public Class Stiffener
    Inherits ShapeProperties
    Implements IUserInput

    Private _TitlePrefix As String

    Public Sub New()
        UseSummaryUI = True
        Title = "Stiffener Entry"
        DefaultValues()
        DisableValidation = False
    End Sub

    Public ReadOnly Property StiffTypeList As String() = New String() {"None", "Flat Bar(s)", "Structural Shape", "Custom"}
    ''' <summary>
    ''' Initial type is the list's first entry, "None".
    ''' </summary>
    Private _StiffType As String = StiffTypeList.FirstOrDefault

    ''' <summary>
    ''' FirstOrDefault gives Nothing if the list is empty.
    ''' </summary>
    Private _CustomShape As String = CustomShapeList.FirstOrDefault
    Private _Material As String = MaterialList.FirstOrDefault
    Private _CustomDescription As String
    Private _ShellWidth As Double
    Private _SectProp As Module_StrucShapes.ShapeProperties

End Class
