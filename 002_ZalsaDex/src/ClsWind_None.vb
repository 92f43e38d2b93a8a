' Acts as the wind standard when no wind code is chosen. Its only input is a disabled description
' telling the user where to pick a code. Pressure calculation returns Nothing, the cylinder shape
' factor is 0, and file IO writes nothing.
Imports System.ComponentModel

<Serializable()> Public Class ClsWind_None
    Inherits WindBase
    Implements IStackWindStandard

    Property CodeDescUI As UIString

    Public Overrides ReadOnly Property UserInput As IEnumerable(Of IEntry)
        Get
            Return {CodeDescUI}
        End Get
    End Property

    Private _Basis As ClsWindConversion
    Overrides ReadOnly Property Basis As ClsWindConversion
        Get
            Return _Basis
        End Get
    End Property

    Public Sub New()
        ' SetEnable always returns False, so this entry shows as text the user cannot edit.
        CodeDescUI = New UIString(Me, NameOf(CodeDesc), "CodeDesc", "Go to the Design Standard tab in order to select the wind code.", NameOf(CodeDescUI)) With {.Description = "No Wind Code is Entered.",
            .SetEnable = Function(x As ClsWind_None) New Boolean?(
                False
                )
        }

        ' The Description properties in WindBase look up this key.
        Code_Wind = "Code_Wind_None"
    End Sub

    Public Function Clone() As ClsWind_None

        Dim NewClone As New ClsWind_None()

        MyBase.CloneBase(NewClone)

        Return NewClone

    End Function

#Region "File IO"

    Overrides Sub FileIO(prefix As String) Implements IStackWindStandard.FileIO

    End Sub

#End Region

    Public Overrides Function Calc_Wind_Press(_Riser As ClsRiser, _FEA As ClsRisFEA, IsLined As Boolean, Vortex As Boolean, DynMode As ClsDynMode) As ClsOutput_Collection
        ' Returns Nothing rather than an empty collection, so callers must check the result before
        ' using it.
        Return Nothing
    End Function

    Public Overrides Function ShapeFactorCylinder(OD_ft As Double, Optional OverallHt_ft As Double = 0, Optional WindElev_ft As Double = 0) As Parameter
        ' A shape factor of 0 makes any force computed from it 0.
        Return New Parameter(Html.Subscript("C", "f"), "Shape Factor on Cylinder", 0, PublicUnits.Unit.None.Places3, "ENGLISH")
    End Function

End Class
