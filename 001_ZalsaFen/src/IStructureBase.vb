' Base structure contract for grid selection: name, layers, key diagram, dimension entities,
' widths by wind direction, heights and MWFRS panels from a base point.
Imports System.Windows.Media
Imports ZalsaDex
Imports ZalsaDex.Units
Imports devDept.Eyeshot.Entities
Imports devDept.Geometry


Public Interface IStructureBase
	Inherits IGridImageSelectionItem


    Overloads Property Name As String

    Function GetLayers() As String()
    ReadOnly Property KeyDiagram As ImageSource 'Image of structure used in grid
    Function DimensionsEntities(ByVal TextSize As Double) As devDept.Eyeshot.EntityList
    ''' <summary>
    ''' Returns Double, whereas IRoofTypeBase's member of this name returns a Parameter.
    ''' </summary>
    Function B_WidthNormToWind(WindDirection As String) As Double
    Function L_WidthParToWind(WindDirection As String) As Double
	Function Ht(Optional Output As ClsOutput_Collection = Nothing) As Double
	Function HtAboveGrade() As Length
	Function PanelsMWFRS(WindDirection As String, BasePoint As Point3D) As ClsPanel_Collection
End Interface
