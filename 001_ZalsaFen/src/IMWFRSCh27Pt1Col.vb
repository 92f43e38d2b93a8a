' Collection contract for IMWFRSCh27Pt1 cases: five Add overloads, clearing, indexed retrieval and
' combined output generation from panels and a 3D model.
Imports ZalsaDex
Imports ZalsaDex.Units
Public Interface IMWFRSCh27Pt1Col

    Sub Add(MWFRSCh27Pt1 As IMWFRSCh27Pt1)
    ''' <summary>
    ''' ClsDome and ArchedClass are optional and default to Nothing.
    ''' </summary>
    Sub Add(Description As String, WindDir_SlopeDeg As Double, Width As Double, Length As Double, Ht As Double, Roof_Area As Double, WindDirection As String, bldg As ClsBuilding, WallElevations As List(Of Double), Optional ClsDome As ClsMWFRSDomed = Nothing, Optional ArchedClass As ClsMWFRSArched = Nothing)
    Sub Add(H As Double,
        B As Double,
        L As Double,
        Slope As Double,
        _RoofArea As Double,
        _RoofType As String,
        _Wind_Direction As String)

    Sub Add(_r As Double,
            _Roof_on_Elevated_Struc As Boolean)

    ''' <summary>
    ''' _Include_Cylinder defaults to True when omitted.
    ''' </summary>
    Sub Add(Dome_Ht As Double,
            Dia As Double,
            Cyl_Ht As Double,
            Optional _Include_Cylinder As Boolean = True)

    Sub ClearItems()
    ''' <summary>
    ''' Model3D is passed ByVal here, while IMWFRSCh27Pt1.Generate_Output takes it ByRef.
    ''' </summary>
    Function Generate_Output(Bldg_Panels As ClsPanel_Collection, Model3D As ClsModel3D) As ClsOutput_Collection
    Function GetItem(Index As Integer) As IMWFRSCh27Pt1
End Interface
