' Models a sawtooth building as Nmodule identical monoslope modules stacked along +Y, with the
' first module centred on the origin. W is replaced by a derived length equal to the module count
' times the module width. Setting W divides it back into a module width and recomputes pitch from
' that width. Panels builds one module, clones it for each further module, offsets each copy by
' whole module widths, then closes the outer faces. DimensionsEntities draws plan and height
' dimensions against the first module, with the overall width spanning every module.
Imports devDept.Eyeshot
Imports ZalsaDex

<Serializable> Public Class ClsSawTooth : Inherits ClsMonoslope : Implements ZalsaDex.IUserInput

    Public Sub New()
        ' W is rebuilt so that its value is computed, not stored. Reading it gives Nmodule times
        ' the module width in inches.
        W = New ZalsaDex.Units.Length(Me, "W", "Building Width", "", PublicConst.Sign.Pos, "W") With {
            .Col0Color = System.Windows.Media.Brushes.LightCyan,
            .SetToolTip = Function(x As EnclosedRoofTypeBase) If(
                x.RoofTypeName.In("MultiGabled", "Stepped"),
                "The overall width of the building including all modules which is automatically calculated.",
                "Enter the width of the building, if there is a roof with a ridge then the width is the length perpendicular to the ridge."
                ),
            .SetEnable = Function(x As EnclosedRoofTypeBase) If(x.IsMulti, False, True),
            .BaseOverrideGet = Function(x As ClsSawTooth) x.Nmodule.All * x.Wmodule.Inches,
            .BaseOverrideSet = Sub(x As ClsSawTooth, Value As Double)
                                   ' Setting W spreads it evenly over the modules: 480 in over 2
                                   ' modules gives 240 in each. Pitch is then recomputed from eave
                                   ' height and the module width, and slope degrees are taken from
                                   ' that pitch.
                                   x.Wmodule.Inches.Value = Value / x.Nmodule.All
                                   x.SlopeUpdate(True, True)
                                   x._Pitch = PitchCalc(x.Eht, x.WidthSlope)
                                   x._SlopeValue = PitchToDeg(x._Pitch)
                               End Sub,
            .SetDefaultFeetMeters = True
        }
        Header = "Sawtooth Roof"
        RoofTypeName = "Sawtooth"
        ' Two modules of 20 ft make W read as 40 ft through the override above.
        Nmodule.All.Value = 2
        Wmodule.Feet.Value = 20
    End Sub

    ''' <summary>
    ''' An overridable auto-property, so the constructor can install the derived Length object in
    ''' place of the base one.
    ''' </summary>
    Public Overrides Property W As ZalsaDex.Units.Length

    Protected Overrides ReadOnly Property WidthSlope As Double
        Get
            ' Each module slopes across its own width only, so pitch is computed per module, not
            ' over the whole building.
            Return Wmodule.Feet
        End Get
    End Property

    Public Overrides ReadOnly Property Help(Optional TOCLevel As Integer = 0, Optional HeaderTextHorizontalAlignment As Windows.HorizontalAlignment = Windows.HorizontalAlignment.Center) As ClsOutput_Collection
        Get
            Return HelpBuilders.HelpBuilder.Standard(
                UIEntries,
                $"{RoofTypeName} Roof",
                $"{RoofTypeName} Roof",
                "",
                $"A Sawtooth building is a building that is comprised of multiple Monoslope roof 'Modules'. " +
                $"Enter a single Module's dimensions and then the Number of modules ({Nmodule}, and then the modules are " +
                $"duplicated accordingly. You must have a minimume of 2 or more Modules in order to use this option. Each Module is assumed to be identical in dimension.",
                TOCLevel:=TOCLevel, HeaderTextHorizontalAlignment:=HeaderTextHorizontalAlignment)
        End Get
    End Property

    Public Overrides ReadOnly Property UIEntries As IEnumerable(Of IEntry)
        Get
            Return IEntries(
                HelpButtonUI,
                UIEntriesSlope,
                RHtUI, EhtUI,
                Nmodule,
                Wmodule,
                W,
                L,
                UIEntriesParapet, UIEntriesPartialEncl, UIEntriesHtRA,
                UIEntriesElevated
            )
        End Get
    End Property

    Public Overrides Function Panels() As ClsPanel_Collection
        Dim p As New ClsPanel_Collection
        Dim Ht_PosY_Monoslope = Overhangs.PosY.HtAtWall(Eht, SlopeValue)

        ' One module is built centred on y = 0, with end walls and roof spanning a single module
        ' width.
        p.Add_Wall_MonoEnd("Wall_-X", Overhangs.PosY, L.Feet / 2, RHt, Eht, Wmodule.Feet, -Wmodule.Feet / 2)
        p.Add_Wall_MonoEnd("Wall_+X", Overhangs.PosY, L.Feet / 2, RHt, Eht, Wmodule.Feet, -Wmodule.Feet / 2)
        p.Add_Roof_Monoslope(RHt, Ht_PosY_Monoslope, Wmodule.Feet, L.Feet)

        p.Add(Parapet.Generate_Panels("Monoslope", Eht, RHt, Wmodule.Feet, L.Feet))

        ' A snapshot is taken before the loop so that each copy holds only the base module, not
        ' the copies already appended to p.
        Dim p2 = p.Clone
        ' For N = 3 and Wmodule = 20, copies land at y = 20 and 40. Each gets a -Y wall from eave
        ' up to ridge height: the vertical step between a module and its neighbour. N = 1 adds no
        ' copies.
        For kModule = 1 To Nmodule.All - 1
            Dim p3 = p2.Clone
            p3.Add_Wall_Rect("Wall_-Y", -Wmodule.Feet / 2, L.Feet / 2, L.Feet / 2, RHt, Eht)
            p3.Move(0, kModule * Wmodule.Feet, 0)
            p.Add(p3)
        Next
        ' final skin
        p.Add_Wall_Rect("Wall_-Y", -Wmodule.Feet / 2, L.Feet / 2, L.Feet / 2, RHt, 0)
        p.Add_Wall_Rect("Wall_+Y", W.Feet - Wmodule.Feet / 2, L.Feet / 2, L.Feet / 2, Eht, 0)

        PanelsElevated(p)

        Return p
    End Function

    Public Overrides Function DimensionsEntities(TextSize As Double) As EntityList

        ' Dimensions are drawn at the base elevation Helev, so they sit on an elevated building's
        ' floor, not at ground level.
        Dim Output As New EntityList

        Try
            Dim ET As New ZalsaDex.ClsEntityTransformation

            Dim Wmodule_format = "Wmodule"
            Const L_format = ""
            Const EHt_format = "EHt"
            Const RHt_format = "RHt"
            Const Helev_format = "Helev"
            Dim Helev = ASCE.Standard.Building.Helev

            Output.Add(
                ZalsaDex.DimensionHorizontal.Create(
                    devDept.Geometry.Plane.XY,
                    New devDept.Geometry.Point3D(-L.Feet / 2, -Wmodule.Feet / 2, Helev),
                    New devDept.Geometry.Point3D(L.Feet / 2, -Wmodule.Feet / 2, Helev),
                    L.Feet,
                    ZalsaDex.PublicUnits.Unit.Length.Ft_m_3places, L_format, ET, TextSize, -1 / 4 * W.Feet),
                "Dimensions"
            )
            Output.Add(
                ZalsaDex.DimensionHorizontal.Create(
                    devDept.Geometry.Plane.YX,
                    New devDept.Geometry.Point3D(L.Feet / 2, -Wmodule.Feet / 2, Helev),
                    New devDept.Geometry.Point3D(L.Feet / 2, Wmodule.Feet / 2, Helev),
                    Wmodule.Feet,
                    ZalsaDex.PublicUnits.Unit.Length.Ft_m_3places, Wmodule_format, ET, TextSize, 0.2 * L.Feet),
                "Dimensions"
            )
            ' The overall width runs from the first module's -Y face to the last module's +Y face,
            ' so it covers all modules.
            Output.Add(
                ZalsaDex.DimensionHorizontal.Create(
                    devDept.Geometry.Plane.YX,
                    New devDept.Geometry.Point3D(L.Feet / 2, -Wmodule.Feet / 2, Helev),
                    New devDept.Geometry.Point3D(L.Feet / 2, +W.Feet - Wmodule.Feet / 2, Helev),
                    W,
                    ET, TextSize, 2 / 5 * L.Feet),
                "Dimensions"
            )

            Dim EHt = ASCE.Standard.Building.EHt
            Dim RHt = ASCE.Standard.Building.RHt
            Output.Add(
                ZalsaDex.DimensionVertical.Create(
                    devDept.Geometry.Plane.ZY,
                    New devDept.Geometry.Point3D(L.Feet / 2, Wmodule.Feet / 2, Helev),
                    New devDept.Geometry.Point3D(L.Feet / 2, Wmodule.Feet / 2, Helev + EHt),
                    EHt, PublicUnits.Unit.Length.Ft_m_3places, EHt_format, ET, TextSize, 6 / 5 * Wmodule.Feet),
                "Dimensions"
            )
            ' Ridge height is drawn only when it exceeds eave height, and the elevation dimension
            ' only when the building is raised.
            If EHt < RHt Then
                Output.Add(
                    ZalsaDex.DimensionVertical.Create(
                        devDept.Geometry.Plane.ZY,
                        New devDept.Geometry.Point3D(L.Feet / 2, -Wmodule.Feet / 2, Helev),
                        New devDept.Geometry.Point3D(L.Feet / 2, 0, Helev + RHt),
                        RHt, PublicUnits.Unit.Length.Ft_m_3places, RHt_format, ET, TextSize, -0.9 * Wmodule.Feet),
                    "Dimensions"
                )
            End If
            If Helev > 0 Then
                Output.Add(
                    ZalsaDex.DimensionVertical.Create(
                        devDept.Geometry.Plane.ZY,
                        New devDept.Geometry.Point3D(L.Feet / 2, Wmodule.Feet / 2, 0),
                        New devDept.Geometry.Point3D(L.Feet / 2, Wmodule.Feet / 2, Helev),
                        Helev, PublicUnits.Unit.Length.Ft_m_3places, Helev_format, ET, TextSize, 3 / 20 * Wmodule.Feet),
                    "Dimensions"
                )
            End If

        Catch ex As System.Exception
            ' Any failure stops adding dimensions; the entities already created are still
            ' returned.
            If Valretro_ApplicationInfo.IsValretroMasterUser Then System.Diagnostics.Debugger.Break()
        End Try

        Return Output

    End Function

End Class
