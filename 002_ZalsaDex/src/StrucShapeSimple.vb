' Loads a catalog of structural shape dimensions from an embedded XML resource when the class is
' first used. It builds three lookups from it: country to shapes, country and shape to sizes, and
' country, shape and size to a filled ShapeProperties. BeamDimensions copies numeric catalog
' columns into a ShapeProperties by reflection, and BeamDimensionsAndAISCParameters adds the
' derived slenderness ratios and rts. The drawing functions rebuild one section as rectangles plus
' linear dimensions for an angle, I-beam, tee, channel or flat, thinning each plate by the shared
' allowance CA, which each function sets before it calls Corrode. SectionProperties analyses a
' stiffener's rectangles into a fresh set of catalog parameters. All state is shared, and every
' lookup depends on the shared constructor having filled it.
Imports devDept.Eyeshot.Entities

<Serializable>
Public Class StrucShapeSimple
    ''' <summary>
    ''' Holds the resource table; only Tables(0) is read, both for the index and for the country,
    ''' shape and size lists.
    ''' </summary>
    Private Shared ReadOnly Property DS_StrucShape_Simple As DataSet = New DataSet("Struc_Shapes_Simple")
    ''' <summary>
    ''' Row index built from column 0 of the catalog table. BeamDimensions looks rows up by keys of
    ''' the form Country_SHAPE_SIZE, with shape and size upper-cased, so a row is found only when
    ''' its column 0 text matches that form.
    ''' </summary>
    Private Shared Property DS_Index As Dictionary(Of String, DataRow)
    ''' <summary>
    ''' Public and mutable: ReadOnly only stops reassignment outside the shared constructor, which
    ''' replaces this list with the distinct countries from the table.
    ''' </summary>
    Public Shared ReadOnly CountryList As New List(Of String)
    ''' <summary>
    ''' Maps each country to the distinct shapes found for it; keys are the country text as it
    ''' appears in the table.
    ''' </summary>
    Private Shared ReadOnly DictionaryShapeList As New Dictionary(Of String, List(Of String))
    ''' <summary>
    ''' Keyed by Identifier(Country, Shape), for example "A_ANGLE", and maps to the distinct sizes
    ''' of that pair.
    ''' </summary>
    Private Shared ReadOnly DictionarySize As New Dictionary(Of String, List(Of String))
    ''' <summary>
    ''' Keyed by Identifier(Country, Shape, Size). Each entry is built once at load, with the
    ''' derived parameters and an empty Config.
    ''' </summary>
    Private Shared ReadOnly DictionaryBeamDimensions As New Dictionary(Of String, ShapeProperties)
    Public Shared ReadOnly Property ShapeList(Country As String) As List(Of String)
        Get
            ' Uses the default Dictionary comparer, so the country must match the table text
            ' exactly, case included; an unknown country throws KeyNotFoundException instead of
            ' returning an empty list.
            Return DictionaryShapeList.Item(Country)
        End Get
    End Property
    Public Shared ReadOnly Property SizeList(Country As String, Shape As String) As List(Of String)
        Get
            ' The key is built with the same underscore format used when the dictionary was
            ' filled, so the country and shape must match the table text exactly.
            Dim shapeid As String = (Identifier(Country, Shape))
            ' An unknown country and shape pair gives a new empty list rather than an exception,
            ' so callers can bind the result directly.
            Return If(DictionarySize.ContainsKey(shapeid), DictionarySize.Item(shapeid).SortAscending, New List(Of String))
        End Get
    End Property
    ''' <summary>
    ''' Runs once, before the first access to any shared member. The shape, size and parameter
    ''' lookups are usable only after it has finished.
    ''' </summary>
    Shared Sub New()
        ' Any exception during loading is caught and dropped, so the collections keep whatever was
        ' added before the failure. One such case is a duplicate key in any of the Add calls
        ' below.
        Try
            ' The resource is an XML string, so it is wrapped in a StringReader for
            ' DataSet.ReadXml, which infers the table and columns from the XML.
            DS_StrucShape_Simple.ReadXml(New System.IO.StringReader(My.Resources.StrucShape_Simple))
            DS_Index = Datatable_BuildIndex(DS_StrucShape_Simple.Tables(0), 0)

            Dim Dtbox = DS_StrucShape_Simple.Tables(0)
            ' Distinct here compares values exactly. Two spellings that differ only in case would
            ' become separate countries, and each would then match both spellings' rows in the
            ' case-insensitive filters below.
            CountryList = Dtbox.AsEnumerable.Select(Function(x) x("Country")).Distinct.ToListOfString
            For i = 0 To CountryList.Count - 1
                Dim Ctry = CountryList(i)
                ' Rows are matched on the lower-cased country, so the shapes for "Usa" and "USA"
                ' rows would be gathered together. Calling ToLower on the Object cell relies on
                ' late binding.
                Dim Shapes = Dtbox.AsEnumerable.Where(Function(x) x("Country").ToLower = Ctry.ToLower).Select(Function(x) x("Shape")).Distinct.ToListOfString
                DictionaryShapeList.Add(Ctry, Shapes)
                For j = 0 To Shapes.Count - 1
                    Dim Shape = Shapes(j)
                    ' Filters on both country and shape without regard to case, then keeps the
                    ' distinct sizes for that pair.
                    Dim Sizes = Dtbox.AsEnumerable.Where(Function(x) x("Country").ToLower = Ctry.ToLower AndAlso x("Shape").ToLower = Shape.ToLower).Select(Function(x) x("Size")).Distinct.ToListOfString
                    DictionarySize.Add(Identifier(Ctry, Shape), Sizes)
                    For k = 0 To Sizes.Count - 1
                        Dim Size = Sizes(k)
                        Dim ID = (Identifier(Ctry, Shape, Size))
                        ' Add fixes the key and throws on a duplicate ID, which ends loading
                        ' through the Catch. The next line replaces the value with the version
                        ' that also carries the derived ratios and the country, shape and size
                        ' labels.
                        DictionaryBeamDimensions.Add(ID, BeamDimensions(Ctry, Shape, Size))
                        DictionaryBeamDimensions.Item(ID) = BeamDimensionsAndAISCParameters(Ctry, Shape, Size, "")
                    Next
                Next
            Next
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Builds the three-part cache key, for example "A", "ANGLE", "3X3" gives "A_ANGLE_3X3". No
    ''' escaping is done, so underscores inside a part can make different triples give the same key.
    ''' </summary>
    Private Shared Function Identifier(Country As String, Shape As String, Size As String) As String
        Return $"{Country}_{Shape}_{Size}"
    End Function
    ''' <summary>
    ''' Two-part key used for DictionarySize, for example "A_ANGLE".
    ''' </summary>
    Private Shared Function Identifier(Country As String, Shape As String) As String
        Return $"{Country}_{Shape}"
    End Function

    ''' <summary>
    ''' Returns a new ShapeProperties on every call, so callers may change the result freely without
    ''' touching the cached instances. When the key is missing, the object keeps all its default
    ''' values.
    ''' </summary>
    Private Shared Function BeamDimensions(Country As String, Shape As String, Size As String) As ShapeProperties
        Dim DsRow As DataRow = Nothing
        ' Only shape and size are upper-cased and the country is used as given. The
        ' null-conditional turns a Nothing shape or size into an empty segment, for example
        ' "A__3X3".
        Dim KeyID = $"{Country}_{Shape?.ToUpper}_{Size?.ToUpper}"
        If DS_Index.TryGetValue(KeyID, DsRow) = False Then Return New ShapeProperties
        Dim ColList As New List(Of String)

        ' Collects the column names once, so each ShapeProperties property can be checked against
        ' the table layout.
        For i = 0 To DsRow.Table.Columns.Count - 1
            ColList.Add(DsRow.Table.Columns(i).ColumnName)
        Next

        Dim Prop As New ShapeProperties

        ' Every public property of ShapeProperties whose name equals a column name is a candidate.
        ' Properties with no matching column keep their default.
        For Each ShapeProp In Prop.GetType.GetProperties
            ' DBNull cells are skipped, so an empty catalog cell leaves the property at its
            ' default instead of failing the parse.
            If ShapeProp.Name.In(ColList) AndAlso Not IsDBNull(DsRow(ShapeProp.Name)) Then
                Dim ThkValue As Double
                ' The cell is parsed with the current culture. Text that does not parse is skipped
                ' silently, with no error.
                If Double.TryParse(DsRow(ShapeProp.Name), ThkValue) Then

                    Dim ShapePropValue = ShapeProp.GetValue(Prop)
                    ' A property whose current value exposes its own Value property is treated as
                    ' a wrapper, and the number goes into that inner Value. This needs the
                    ' constructor of ShapeProperties to have created the wrapper already, because
                    ' a Nothing value falls through to the direct set.
                    Dim IsWrapper = ShapePropValue IsNot Nothing AndAlso ShapePropValue.GetType.GetProperty("Value") IsNot Nothing
                    If IsWrapper Then
                        ShapePropValue.GetType.GetProperty("Value").SetValue(ShapePropValue, ThkValue)
                    Else
                        ' Plain properties receive the Double directly, so such a property's type
                        ' must accept a Double.
                        ShapeProp.SetValue(Prop, ThkValue)
                    End If
                End If
            End If
        Next
        Return Prop
    End Function

    ''' <summary>
    ''' Starts from a fresh catalog copy and adds the width-to-thickness ratios and rts, then stamps
    ''' the identifying labels. Config is only stored here and does not change the computed numbers.
    ''' </summary>
    Private Shared Function BeamDimensionsAndAISCParameters(Country As String, Shape As String, Size As String, Config As String) As ShapeProperties

        Dim Prop = BeamDimensions(Country, Shape, Size)

        With Prop
            ' The match is an exact, case-sensitive comparison against upper-case names. Any other
            ' shape, FLAT included, gets no ratios but still gets rts.
            Select Case Shape
                Case = "ANGLE"
                    ' Angle leg ratio: (D - 2T) / T. For D = 4 and T = 0.5 this gives (4 - 1) /
                    ' 0.5 = 6. A zero T yields Infinity or NaN rather than an exception, because
                    ' the arithmetic is Double.
                    .H_tw.Flex3.Value = (.D.Inches - 2 * .T.Inches) / .T.Inches
                Case = "IBEAM", "TEE"
                    ' Flange ratio Bf / (2 Tf): Bf = 8 and Tf = 0.5 gives 8. The web ratio below
                    ' with D = 10 and Tw = 0.25 gives (10 - 1) / 0.25 = 36.
                    .Bf_2Tf.Places0.Value = .Bf.Inches / (2 * .Tf.Inches)
                    .H_tw.Flex3.Value = (.D.Inches - 2 * .Tf.Inches) / .Tw.Inches
                Case = "CHANNEL"
                    ' The channel flange ratio divides by Tf alone, not 2 Tf, because a channel
                    ' flange projects from one side of the web. Bf = 3 and Tf = 0.5 gives 6.
                    .Bf_2Tf.Places0.Value = .Bf.Inches / .Tf.Inches
                    .H_tw.Flex3.Value = (.D.Inches - 2 * .Tf.Inches) / .Tw.Inches
                Case Else
            End Select
            ' rts = sqrt(sqrt(Iy * Cw) / Sx). For example Iy = 4 and Cw = 100 give sqrt(400) = 20,
            ' and with Sx = 5 that gives sqrt(4) = 2. It is computed for every shape; a zero Sx
            ' gives Infinity.
            .Rts.Inches.Value = ((.Iy.InchesToFourth * .CwValue) ^ 0.5 / .Sx.CubicInches) ^ 0.5
            .Country = Country
            .Shape = Shape
            .Size = Size
            .Config = Config
        End With

        Return Prop
    End Function

    ''' <summary>
    ''' Corrosion allowance read by Corrode. Every RectangleAndDimensions_* function assigns it from
    ''' the shape before doing any geometry, so a value left over from an earlier call is never
    ''' used.
    ''' </summary>
    Private Shared CA As Double
    ''' <summary>
    ''' Removes CA once per exposed surface. Thk = 0.5, CA = 0.0625 and two surfaces give 0.375.
    ''' </summary>
    Private Shared Function Corrode(Thk As Double, NumSurfaces As Integer) As Double
        Dim TempThk = Thk - CA * NumSurfaces
        ' Clamps at zero so a thin plate with a large allowance never gets a negative thickness.
        Return If(TempThk <= 0, 0, TempThk)
    End Function

    ''' <summary>
    ''' Each call rebuilds the whole section and keeps only the rectangles, so calling this and
    ''' DimensionCol together builds the geometry twice.
    ''' </summary>
    Public Shared Function RectangleCol(Shape As ShapeProperties) As ClsRectangle_Collection
        Return RectangleAndDimensions(Shape).RectangleCol
    End Function
    ''' <summary>
    ''' Rebuilds the section and returns only the dimension annotations that belong to it.
    ''' </summary>
    Public Shared Function DimensionCol(Shape As ShapeProperties) As ClsLinearDimCollection
        Return RectangleAndDimensions(Shape).DimensionCol
    End Function
    ''' <summary>
    ''' Dispatches on the exact upper-case shape name. An unrecognised name gives an empty
    ''' RectanglesAndDimensions instead of an error.
    ''' </summary>
    Private Shared Function RectangleAndDimensions(Shape As ShapeProperties) As RectanglesAndDimensions
        Select Case Shape.Shape
            Case = "ANGLE" : Return RectangleAndDimensions_Angle(Shape)
            Case = "IBEAM" : Return RectangleAndDimensions_IBeam(Shape)
            Case = "TEE" : Return RectangleAndDimensions_Tee(Shape)
            Case = "CHANNEL" : Return RectangleAndDimensions_Channel(Shape)
            Case = "FLAT" : Return RectangleAndDimensions_Flat(Shape)
            Case Else : Return New RectanglesAndDimensions
        End Select
    End Function

    ''' <summary>
    ''' Serves the cached entry when it exists. Otherwise it computes a fresh, uncached one with an
    ''' empty Config.
    ''' </summary>
    Private Shared Function GetShapeProperties(Country As String, Shape As String, Size As String) As ShapeProperties
        Dim ID = (Identifier(Country, Shape, Size))
        Return If(DictionaryBeamDimensions.ContainsKey(ID), DictionaryBeamDimensions(ID), BeamDimensionsAndAISCParameters(Country, Shape, Size, ""))
    End Function

    ''' <summary>
    ''' Builds an L section whose horizontal leg runs along x from 0, with the other leg hanging
    ''' below it. The configuration text decides which leg lies flat and whether the hanging leg
    ''' sits at the far end (inward) or at x = 0 (outward).
    ''' </summary>
    Private Shared Function RectangleAndDimensions_Angle(Shape As ShapeProperties) As RectanglesAndDimensions
        ' Must be set before the Corrode calls below, because Corrode reads the shared CA.
        CA = Shape.CAValue
        Dim RectCol As New ClsRectangle_Collection

        Dim L1 As Double
        Dim L2 As Double
        Dim ThkX As Double
        ' Uses fresh catalog dimensions for the size, not the values carried by Shape, so the
        ' in-place corrosion below changes only this local copy.
        Dim Prop = BeamDimensions(Shape.Country, "ANGLE", Shape.Size)
        Dim LineDim As New ClsLinearDimCollection

        With Prop
            ' The longer and the shorter leg are chosen by size, whichever of D and Bf holds them.
            ' Each leg length loses one allowance for its exposed tip.
            Dim L As Double = Corrode(Math.Max(.D.Inches, .Bf.Inches), 1)
            Dim S As Double = Corrode(Math.Min(.D.Inches, .Bf.Inches), 1)
            Dim Thk1 As Double = Corrode(.T.Inches, 1)

            ' From here on T is the thickness corroded on both faces. Thk1 keeps the one-face
            ' value and is used as the hanging leg's width in the outward layouts.
            .T.Inches.Value = Corrode(.T.Inches, 2)

            ' Configuration names are compared exactly, case included. Any text not matched by the
            ' first three branches, including "Unequal Angle w/ Short Leg Outward", falls to the
            ' final Else.
            If Shape.Config = "Unequal Angle w/ Long Leg Inward" Or Shape.Config = "Equal Angle w/ Leg Inward" Then
                RectCol.AddRect("Long_Leg", L, .T.Inches, L / 2, 0, 0, True, 0)
                ' The hanging leg has height S - T, so it starts where the flat leg ends. Its
                ' centre sits at x = L - T/2, which makes its outer face flush with the far end of
                ' the flat leg.
                RectCol.AddRect("Short_Leg", .T.Inches, S - .T.Inches, L - .T.Inches / 2, -.T.Inches / 2 - (S - .T.Inches) / 2, 0, True, 0)
                L1 = L
                L2 = S
                ' ThkX is the x of the hanging leg's left face and is used to place the thickness
                ' dimension D3. Inward layouts use L1 - T and outward layouts use 0.
                ThkX = L1 - .T.Inches
            ElseIf Shape.Config = "Unequal Angle w/ Short Leg Inward" Then
                RectCol.AddRect("Short_Leg", S, .T.Inches, S / 2, 0, 0, True, 0)
                RectCol.AddRect("Leg_Leg", .T.Inches, L - .T.Inches, S - .T.Inches / 2, -.T.Inches / 2 - (L - .T.Inches) / 2, 0, True, 0)
                L1 = S
                L2 = L
                ThkX = L1 - .T.Inches
            ElseIf Shape.Config = "Unequal Angle w/ Long Leg Outward" Or Shape.Config = "Equal Angle w/ Leg Outward" Then
                RectCol.AddRect("Long_Leg", L, .T.Inches, L / 2, 0, 0, True, 0)
                ' In the outward layout the hanging leg sits at x = 0, with width Thk1 and centre
                ' Thk1/2.
                RectCol.AddRect("Short_Leg", Thk1, S - .T.Inches, Thk1 / 2, -.T.Inches / 2 - (S - .T.Inches) / 2, 0, True, 0)
                L1 = L
                L2 = S
                ThkX = 0
            Else
                RectCol.AddRect("Short_Leg", S, .T.Inches, S / 2, 0, 0, True, 0)
                RectCol.AddRect("Long_Leg", Thk1, L - .T.Inches, Thk1 / 2, -.T.Inches / 2 - (L - .T.Inches) / 2, 0, True, 0)
                L1 = S
                L2 = L
                ThkX = 0
            End If

            ' yc is the combined centroid height, read before any shift. The centroid shift and
            ' the D4 dimension are measured from this value.
            Dim yc = RectCol.Comb_Yc

            ' A stiffener that is not vertical is moved so its centroid lies on y = 0. Vertical
            ' stiffeners are instead placed by their hanging leg, as below.
            If Shape.IsVerStiff = False Then
                RectCol.Shift(0, -yc)
            Else
                ' Inward layouts are left where they are. Outward layouts are raised so the
                ' hanging leg is centred on y = 0.
                Select Case Shape.Config
                    Case "Equal Angle w/ Leg Inward", "Unequal Angle w/ Long Leg Inward", "Unequal Angle w/ Short Leg Inward"
                    Case "Equal Angle w/ Leg Outward", "Unequal Angle w/ Short Leg Outward"
                        ' The hanging leg spans from T/2 down to T/2 - L, so raising it by L/2 -
                        ' T/2 centres it. With L = 4 and T = 0.5 the leg runs from 0.25 to -3.75
                        ' and moves up by 1.75.
                        RectCol.Shift(0, -.T.Inches / 2 + L / 2)
                    Case "Unequal Angle w/ Long Leg Outward"
                        RectCol.Shift(0, -.T.Inches / 2 + S / 2)
                End Select
            End If

            ' Leader and text scale grow with the hanging leg length: LineScale = 0.075 × L2, so
            ' L2 = 4 gives 0.3.
            Dim LLead = L2 * 1.5
            Dim LineScale = 0.25 * LLead / 5
            ' Dimension objects are skipped while unit testing, so tests get only the rectangles.
            ' The shifts below still run on the empty collection.
            If Not GlobalInfo.UnitTestingActive Then
                Dim D1 As New ClsLinearDim(devDept.Geometry.Plane.XY, New devDept.Geometry.Point3D(0, .T.Inches), New devDept.Geometry.Point3D(L1, .T.Inches), New devDept.Geometry.Point3D(L1 / 2, LLead / 4), Unit.Length.In_mm.SendStrToForm(L1, GlobalVars.UnitsGlobal, True, False, "", False), "Dimensions", LineScale)
                Dim D2 As New ClsLinearDim(devDept.Geometry.Plane.XY, New devDept.Geometry.Point3D(L1, .T.Inches / 2), New devDept.Geometry.Point3D(L1, -.T.Inches / 2 - (L2 - .T.Inches)), New devDept.Geometry.Point3D(L1 + LLead / 4, -.T.Inches / 2 - (L2 - .T.Inches) / 2), Unit.Length.In_mm.SendStrToForm(L2, GlobalVars.UnitsGlobal, True, False, "", False), "Dimensions", LineScale)
                Dim Lx = -.T.Inches / 2 - (L2 - .T.Inches)
                Dim D3 As New ClsLinearDim(devDept.Geometry.Plane.XY, New devDept.Geometry.Point3D(ThkX, Lx), New devDept.Geometry.Point3D(ThkX + .T.Inches, Lx), New devDept.Geometry.Point3D(ThkX - L1 / 4, Lx - L2 / 5), Unit.Length.In_mm.SendStrToForm(.T.Inches, GlobalVars.UnitsGlobal, True, False, "", False), "Dimensions", LineScale)
                ' D4 labels the distance from the mid-thickness of the flat leg (T/2) to the
                ' centroid yc. It makes sense only when the section is centred on its centroid, so
                ' it is added only for stiffeners that are not vertical.
                Dim D4 As New ClsLinearDim(devDept.Geometry.Plane.XY, New devDept.Geometry.Point3D(0, yc), New devDept.Geometry.Point3D(0, .T.Inches / 2), New devDept.Geometry.Point3D(-L1 / 4, 0.51 * (yc + .T.Inches / 2)), Unit.Length.In_mm.SendStrToForm(Math.Abs(yc - .T.Inches / 2), GlobalVars.UnitsGlobal, True, False, "", False), "Dimensions", LineScale)
                LineDim.Add(D1)
                LineDim.Add(D2)
                LineDim.Add(D3)
                If Shape.IsVerStiff = False Then LineDim.Add(D4)
            End If

            ' The dimensions receive exactly the same shift as the rectangles, so the annotations
            ' stay attached to the moved section.
            If Shape.IsVerStiff = False Then
                LineDim.Shift(0, -yc, 0)
            Else
                Select Case Shape.Config
                    Case "Equal Angle w/ Leg Inward", "Unequal Angle w/ Long Leg Inward", "Unequal Angle w/ Short Leg Inward"
                    Case "Equal Angle w/ Leg Outward", "Unequal Angle w/ Short Leg Outward"
                        LineDim.Shift(0, -.T.Inches / 2 + L / 2, 0)
                    Case "Unequal Angle w/ Long Leg Outward"
                        LineDim.Shift(0, -.T.Inches / 2 + S / 2, 0)
                End Select
            End If
        End With

        Return New RectanglesAndDimensions(RectCol, LineDim)
    End Function

    Private Shared Function RectangleAndDimensions_IBeam(Shape As ShapeProperties) As RectanglesAndDimensions
        CA = Shape.CAValue
        Dim RectCol As New ClsRectangle_Collection
        Dim LineDim As New ClsLinearDimCollection
        ' Fresh catalog copy, so corroding its fields in place does not change cached data.
        Dim Prop = BeamDimensions(Shape.Country, "IBEAM", Shape.Size)

        With Prop
            LineDim.Clear()
            ' Exact text match. Every other configuration is drawn as the weak-direction layout.
            If Shape.Config = "IBeam Strong Direction" Then
                ' The near flange is exposed on one face only, so it keeps its own one-face
                ' thickness Thk. The far flange uses Tf corroded on both faces.
                Dim Thk As Double = Corrode(.Tf.Inches, 1)

                .Tf.Inches.Value = Corrode(.Tf.Inches, 2)
                .Tw.Inches.Value = Corrode(.Tw.Inches, 2)
                .Bf.Inches.Value = Corrode(.Bf.Inches, 2)
                .D.Inches.Value = Corrode(.D.Inches, 1)
                ' Rectangles are laid out by width, height and centre x, y. The near flange
                ' occupies x from 0 to Thk and spans the flange width centred on y = 0.
                RectCol.AddRect("Flange_Near", Thk, .Bf.Inches, Thk / 2, 0, 0, True, 0)
                RectCol.AddRect("Flange_Far", .Tf.Inches, .Bf.Inches, .D.Inches - .Tf.Inches / 2, 0, 0, True, 0)
                ' The web fills the gap between the flanges. For example D = 9.9375, Tf = 0.375
                ' and Thk = 0.4375 give a length of 9.125 with its centre at x = 5.0.
                RectCol.AddRect("Web", .D.Inches - .Tf.Inches - Thk, .Tw.Inches, Thk + (.D.Inches - .Tf.Inches - Thk) / 2, 0, 0, True, 0)

                ' Text scale is a twentieth of the largest rectangle dimension (0.25 × Max_Dim /
                ' 5).
                Dim LineScale = 0.25 * (RectCol.Max_Dim / 5)
                If Not GlobalInfo.UnitTestingActive Then
                    Dim D1 As New ClsLinearDim(devDept.Geometry.Plane.XY, New devDept.Geometry.Point3D(0, .Bf.Inches / 2), New devDept.Geometry.Point3D(.D.Inches, .Bf.Inches / 2), New devDept.Geometry.Point3D(.D.Inches / 2, .Bf.Inches * 0.75), Unit.Length.In_mm.SendStrToForm(.D.Inches.Value, GlobalVars.UnitsGlobal, True, False, "", False), "Dimensions", LineScale)
                    Dim D2 As New ClsLinearDim(devDept.Geometry.Plane.XY, New devDept.Geometry.Point3D(.D.Inches, .Bf.Inches / 2), New devDept.Geometry.Point3D(.D.Inches, -.Bf.Inches / 2), New devDept.Geometry.Point3D(.D.Inches * 1.25, 0), Unit.Length.In_mm.SendStrToForm(.Bf.Inches.Value, GlobalVars.UnitsGlobal, True, False, "", False), "Dimensions", LineScale)
                    Dim D3 As New ClsLinearDim(devDept.Geometry.Plane.XY, New devDept.Geometry.Point3D(0, -.Bf.Inches / 2), New devDept.Geometry.Point3D(0 + .Tf.Inches, -.Bf.Inches / 2), New devDept.Geometry.Point3D(0.25 * .Bf.Inches, -0.85 * .Bf.Inches), Unit.Length.In_mm.SendStrToForm(.Tf.Inches.Value, GlobalVars.UnitsGlobal, True, False, "", False), "Dimensions", LineScale)
                    Dim D4 As New ClsLinearDim(devDept.Geometry.Plane.XY, New devDept.Geometry.Point3D(.D.Inches * 0.66, .Tw.Inches / 2), New devDept.Geometry.Point3D(.D.Inches * 0.66, -.Tw.Inches / 2), New devDept.Geometry.Point3D(.D.Inches * 0.66, -.Bf.Inches / 4), Unit.Length.In_mm.SendStrToForm(.Tw.Inches, GlobalVars.UnitsGlobal, True, False, "", False), "Dimensions", LineScale)
                    LineDim.Add(D1)
                    LineDim.Add(D2)
                    LineDim.Add(D3)
                    LineDim.Add(D4)
                End If
            Else
                ' Weak direction: the flange width loses one allowance and the depth two, because
                ' both flange tips are exposed.
                .Tf.Inches.Value = Corrode(.Tf.Inches, 2)
                .Bf.Inches.Value = Corrode(.Bf.Inches, 1)
                .D.Inches.Value = Corrode(.D.Inches, 2)
                .Tw.Inches.Value = Corrode(.Tw.Inches, 2)
                ' The flanges sit symmetrically at ±(D/2 - Tf/2), spanning x from 0 to Bf, and the
                ' web stands at x = Bf/2 between them.
                RectCol.AddRect("Flange_Top", .Bf.Inches, .Tf.Inches, .Bf.Inches / 2, .D.Inches / 2 - .Tf.Inches / 2, 0, True, 0)
                RectCol.AddRect("Flange_Bot", .Bf.Inches, .Tf.Inches, .Bf.Inches / 2, -(.D.Inches / 2 - .Tf.Inches / 2), 0, True, 0)
                RectCol.AddRect("Web", .Tw.Inches, .D.Inches - 2 * .Tf.Inches, .Bf.Inches / 2, 0, 0, True, 0)
                If Not GlobalInfo.UnitTestingActive Then
                    Dim LineScale = 0.25 * (RectCol.Max_Dim / 5)
                    Dim D1 As New ClsLinearDim(devDept.Geometry.Plane.XY, New devDept.Geometry.Point3D(.Bf.Inches, .D.Inches / 2), New devDept.Geometry.Point3D(.Bf.Inches, -.D.Inches / 2), New devDept.Geometry.Point3D(.Bf.Inches + .Bf.Inches / 4, 0), Unit.Length.In_mm.SendStrToForm(.D.Inches.Value, GlobalVars.UnitsGlobal, True, False, "", False), "Dimensions", LineScale)
                    Dim D2 As New ClsLinearDim(devDept.Geometry.Plane.XY, New devDept.Geometry.Point3D(0, .D.Inches / 2), New devDept.Geometry.Point3D(.Bf.Inches, .D.Inches / 2), New devDept.Geometry.Point3D(.Bf.Inches / 2, .D.Inches * 0.75), Unit.Length.In_mm.SendStrToForm(.Bf.Inches.Value, GlobalVars.UnitsGlobal, True, False, "", False), "Dimensions", LineScale)
                    Dim D3 As New ClsLinearDim(devDept.Geometry.Plane.XY, New devDept.Geometry.Point3D(0, .D.Inches / 2), New devDept.Geometry.Point3D(0, .D.Inches / 2 - .Tf.Inches), New devDept.Geometry.Point3D(.Bf.Inches * -0.5, .D.Inches * 0.25), Unit.Length.In_mm.SendStrToForm(.Tf.Inches, GlobalVars.UnitsGlobal, True, False, "", False), "Dimensions", LineScale)
                    Dim D4 As New ClsLinearDim(devDept.Geometry.Plane.XY, New devDept.Geometry.Point3D(.Bf.Inches / 2 - .Tw.Inches / 2, 0), New devDept.Geometry.Point3D(.Bf.Inches / 2 + .Tw.Inches / 2, 0), New devDept.Geometry.Point3D(.Bf.Inches * 0.75, -0.75 * .D.Inches), Unit.Length.In_mm.SendStrToForm(.Tw.Inches, GlobalVars.UnitsGlobal, True, False, "", False), "Dimensions", LineScale)
                    LineDim.Add(D1)
                    LineDim.Add(D2)
                    LineDim.Add(D3)
                    LineDim.Add(D4)
                End If
            End If
        End With

        Return New RectanglesAndDimensions(RectCol, LineDim)
    End Function

    ''' <summary>
    ''' Builds a tee with the depth along x. The configuration decides whether the flange sits at
    ''' the far end (web inward) or at x = 0.
    ''' </summary>
    Private Shared Function RectangleAndDimensions_Tee(Shape As ShapeProperties) As RectanglesAndDimensions
        CA = Shape.CAValue
        Dim RectCol As New ClsRectangle_Collection()
        Dim LineDim As New ClsLinearDimCollection()
        Dim Prop = BeamDimensions(Shape.Country, "TEE", Shape.Size)

        With Prop

            ' Exact text match. Any other configuration gets the flange-at-origin layout in the
            ' Else branch.
            If Shape.Config = "Tee with the Web Directed Inward" Then

                ' The inward flange loses only one face to corrosion, while the web, the flange
                ' width and the depth are corroded as shown.
                .Tf.Inches.Value = Corrode(.Tf.Inches, 1)
                .Tw.Inches.Value = Corrode(.Tw.Inches, 2)
                .Bf.Inches.Value = Corrode(.Bf.Inches, 2)
                .D.Inches.Value = Corrode(.D.Inches, 1)

                ' The flange occupies the last Tf of the depth, and the web runs from x = 0 up to
                ' it.
                RectCol.AddRect("Flange", .Tf.Inches, .Bf.Inches, .D.Inches - .Tf.Inches / 2, 0, 0, True, 0)
                RectCol.AddRect("Web", .D.Inches - .Tf.Inches, .Tw.Inches, (.D.Inches - .Tf.Inches) / 2, 0, 0, True, 0)

                Dim LineScale = 0.25 * (RectCol.Max_Dim / 5)

                ' These dimensions are built even while unit testing, unlike the angle and I-beam
                ' layouts.
                Dim D1 As New ClsLinearDim(devDept.Geometry.Plane.XY, New devDept.Geometry.Point3D(0, .Bf.Inches / 2), New devDept.Geometry.Point3D(.D.Inches, .Bf.Inches / 2), New devDept.Geometry.Point3D(.D.Inches / 2, .Bf.Inches * 0.75), Unit.Length.In_mm.SendStrToForm(.D.Inches.Value, GlobalVars.UnitsGlobal, True, False, "", False), "Dimensions", LineScale)
                Dim D2 As New ClsLinearDim(devDept.Geometry.Plane.XY, New devDept.Geometry.Point3D(.D.Inches, .Bf.Inches / 2), New devDept.Geometry.Point3D(.D.Inches, -.Bf.Inches / 2), New devDept.Geometry.Point3D(.D.Inches * 1.25, 0), Unit.Length.In_mm.SendStrToForm(.Bf.Inches.Value, GlobalVars.UnitsGlobal, True, False, "", False), "Dimensions", LineScale)
                Dim D3 As New ClsLinearDim(devDept.Geometry.Plane.XY, New devDept.Geometry.Point3D(.D.Inches - .Tf.Inches, -.Bf.Inches / 2), New devDept.Geometry.Point3D(.D.Inches, -.Bf.Inches / 2), New devDept.Geometry.Point3D(1.25 * .D.Inches, -0.85 * .Bf.Inches), Unit.Length.In_mm.SendStrToForm(.Tf.Inches.Value, GlobalVars.UnitsGlobal, True, False, "", False), "Dimensions", LineScale)
                Dim D4 As New ClsLinearDim(devDept.Geometry.Plane.XY, New devDept.Geometry.Point3D(.D.Inches * 0.5, .Tw.Inches / 2), New devDept.Geometry.Point3D(.D.Inches * 0.5, -.Tw.Inches / 2), New devDept.Geometry.Point3D(.D.Inches * 0.5, -.Bf.Inches / 4), Unit.Length.In_mm.SendStrToForm(.Tw.Inches, GlobalVars.UnitsGlobal, True, False, "", False), "Dimensions", LineScale)
                LineDim.Add(D1)
                LineDim.Add(D2)
                LineDim.Add(D3)
                LineDim.Add(D4)

            Else
                ' Flange at x = 0: the flange thickness here is corroded on both faces.
                .Tf.Inches.Value = Corrode(.Tf.Inches, 2)
                .Tw.Inches.Value = Corrode(.Tw.Inches, 2)
                .Bf.Inches.Value = Corrode(.Bf.Inches, 2)
                .D.Inches.Value = Corrode(.D.Inches, 1)

                ' The flange spans x from 0 to Tf, and the web runs from Tf to D, centred at Tf +
                ' (D - Tf)/2.
                RectCol.AddRect("Flange", .Tf.Inches, .Bf.Inches, .Tf.Inches / 2, 0, 0, True, 0)
                RectCol.AddRect("Web", .D.Inches - .Tf.Inches, .Tw.Inches, .Tf.Inches + (.D.Inches - .Tf.Inches) / 2, 0, 0, True, 0)

                Dim LineScale = 0.25 * (RectCol.Max_Dim / 5)

                Dim D1 As New ClsLinearDim(devDept.Geometry.Plane.XY, New devDept.Geometry.Point3D(0, .Bf.Inches / 2), New devDept.Geometry.Point3D(.D.Inches, .Bf.Inches / 2), New devDept.Geometry.Point3D(.D.Inches / 2, .Bf.Inches * 0.75), Unit.Length.In_mm.SendStrToForm(.D.Inches.Value, GlobalVars.UnitsGlobal, True, False, "", False), "Dimensions", LineScale)
                Dim D2 As New ClsLinearDim(devDept.Geometry.Plane.XY, New devDept.Geometry.Point3D(0, .Bf.Inches / 2), New devDept.Geometry.Point3D(0, -.Bf.Inches / 2), New devDept.Geometry.Point3D(-.Bf.Inches / 4, 0), Unit.Length.In_mm.SendStrToForm(.Bf.Inches.Value, GlobalVars.UnitsGlobal, True, False, "", False), "Dimensions", LineScale)
                Dim D3 As New ClsLinearDim(devDept.Geometry.Plane.XY, New devDept.Geometry.Point3D(0, -.Bf.Inches / 2), New devDept.Geometry.Point3D(.Tf.Inches, -.Bf.Inches / 2), New devDept.Geometry.Point3D(.D.Inches * 0.25, -0.85 * .Bf.Inches), Unit.Length.In_mm.SendStrToForm(.Tf.Inches, GlobalVars.UnitsGlobal, True, False, "", False), "Dimensions", LineScale)
                Dim D4 As New ClsLinearDim(devDept.Geometry.Plane.XY, New devDept.Geometry.Point3D(.D.Inches / 2, -.Tw.Inches / 2), New devDept.Geometry.Point3D(.D.Inches / 2, .Tw.Inches / 2), New devDept.Geometry.Point3D(.D.Inches * 1.25, -0.25 * .Bf.Inches), Unit.Length.In_mm.SendStrToForm(.Tw.Inches, GlobalVars.UnitsGlobal, True, False, "", False), "Dimensions", LineScale)
                LineDim.Add(D1)
                LineDim.Add(D2)
                LineDim.Add(D3)
                LineDim.Add(D4)

            End If
        End With

        Return New RectanglesAndDimensions(RectCol, LineDim)
    End Function

    ''' <summary>
    ''' Builds a channel in one of three layouts. The first two are weak-direction layouts with the
    ''' web on the right or on the left; every other configuration is the strong-direction layout,
    ''' which hangs below y = 0 and is later shifted.
    ''' </summary>
    Private Shared Function RectangleAndDimensions_Channel(Shape As ShapeProperties) As RectanglesAndDimensions
        CA = Shape.CAValue
        Dim RectCol As New ClsRectangle_Collection()
        Dim LineDim As New ClsLinearDimCollection()

        Dim Prop = BeamDimensions(Shape.Country, "CHANNEL", Shape.Size)

        With Prop
            ' The dimension slots start as empty instances. Slots that a branch does not assign,
            ' such as D4 outside the strong layout, still hold these defaults.
            Dim D0 As New ClsLinearDim
            Dim D1 As New ClsLinearDim
            Dim D2 As New ClsLinearDim
            Dim D3 As New ClsLinearDim
            Dim D4 As New ClsLinearDim
            Dim yc As Double

            Select Case Shape.Config
                ' Web on the right: the flanges are centred at ±(D/2 - Tf/2) and span x from 0 to
                ' Bf. The web sits at x = Bf - Tw/2, flush with the outer edge.
                Case "Channel Rolled Easy Way with Flanges Inward", "Channel in Weak Direction with Flanges Welded"
                    .Bf.Inches.Value = Corrode(.Bf.Inches, 1)
                    .Tf.Inches.Value = Corrode(.Tf.Inches, 2)
                    .Tw.Inches.Value = Corrode(.Tw.Inches, 2)
                    .D.Inches.Value = Corrode(.D.Inches, 2)

                    RectCol.AddRect("Flange_Top", .Bf.Inches, .Tf.Inches, .Bf.Inches / 2, .D.Inches / 2 - .Tf.Inches / 2, 0, True, 0)
                    RectCol.AddRect("Flange_Bot", .Bf.Inches, .Tf.Inches, .Bf.Inches / 2, -(.D.Inches / 2 - .Tf.Inches / 2), 0, True, 0)
                    ' The web height D - 2Tf fits exactly between the two flanges.
                    RectCol.AddRect("Web", .Tw.Inches, .D.Inches - 2 * .Tf.Inches, .Bf.Inches - .Tw.Inches / 2, 0, 0, True, 0)

                    Dim LineScale = 0.25 * (RectCol.Max_Dim / 5)

                    D1 = New ClsLinearDim(devDept.Geometry.Plane.XY, New devDept.Geometry.Point3D(.Bf.Inches, .D.Inches / 2), New devDept.Geometry.Point3D(.Bf.Inches, -.D.Inches / 2), New devDept.Geometry.Point3D(.Bf.Inches * 1.25, 0), Unit.Length.In_mm.SendStrToForm(.D.Inches.Value, GlobalVars.UnitsGlobal, True, False, "", False), "Dimensions", LineScale)
                    D0 = New ClsLinearDim(devDept.Geometry.Plane.XY, New devDept.Geometry.Point3D(0, .D.Inches / 2), New devDept.Geometry.Point3D(.Bf.Inches, .D.Inches / 2), New devDept.Geometry.Point3D(.Bf.Inches * 1.25, .D.Inches * 0.75), Unit.Length.In_mm.SendStrToForm(.Bf.Inches.Value, GlobalVars.UnitsGlobal, True, False, "", False), "Dimensions", LineScale)
                    D2 = New ClsLinearDim(devDept.Geometry.Plane.XY, New devDept.Geometry.Point3D(0, -.D.Inches / 2), New devDept.Geometry.Point3D(0, -.D.Inches / 2 + .Tf.Inches), New devDept.Geometry.Point3D(-0.25 * .D.Inches, -.D.Inches * 0.25), Unit.Length.In_mm.SendStrToForm(.Tf.Inches, GlobalVars.UnitsGlobal, True, False, "", False), "Dimensions", LineScale)
                    D3 = New ClsLinearDim(devDept.Geometry.Plane.XY, New devDept.Geometry.Point3D(.Bf.Inches - .Tw.Inches, -.D.Inches / 2), New devDept.Geometry.Point3D(.Bf.Inches, -.D.Inches / 2), New devDept.Geometry.Point3D(.Bf.Inches * 1.25, -.D.Inches * 0.75), Unit.Length.In_mm.SendStrToForm(.Tw.Inches, GlobalVars.UnitsGlobal, True, False, "", False), "Dimensions", LineScale)
                ' Web on the left at x = Tw/2, with the flange tips pointing to +x.
                Case "Channel Rolled Easy Way with Flanges Outward", "Channel in Weak Direction with web Welded"
                    .Bf.Inches.Value = Corrode(.Bf.Inches.Value, 1)
                    .Tf.Inches.Value = Corrode(.Tf.Inches, 2)
                    .Tw.Inches.Value = Corrode(.Tw.Inches, 2)
                    .D.Inches.Value = Corrode(.D.Inches, 2)

                    RectCol.AddRect("Flange_Top", .Bf.Inches, .Tf.Inches, .Bf.Inches / 2, .D.Inches / 2 - .Tf.Inches / 2, 0, True, 0)
                    RectCol.AddRect("Flange_Bot", .Bf.Inches, .Tf.Inches, .Bf.Inches / 2, -(.D.Inches / 2 - .Tf.Inches / 2), 0, True, 0)
                    RectCol.AddRect("Web", .Tw.Inches, .D.Inches - 2 * .Tf.Inches, .Tw.Inches / 2, 0, 0, True, 0)

                    Dim LineScale = 0.25 * (RectCol.Max_Dim / 5)
                    D1 = New ClsLinearDim(devDept.Geometry.Plane.XY, New devDept.Geometry.Point3D(0, .D.Inches / 2), New devDept.Geometry.Point3D(0, -.D.Inches / 2), New devDept.Geometry.Point3D(-.D.Inches * 0.25, 0), Unit.Length.In_mm.SendStrToForm(.D.Inches.Value, GlobalVars.UnitsGlobal, True, False, "", False), "Dimensions", LineScale)
                    D0 = New ClsLinearDim(devDept.Geometry.Plane.XY, New devDept.Geometry.Point3D(0, .D.Inches / 2), New devDept.Geometry.Point3D(.Bf.Inches, .D.Inches / 2), New devDept.Geometry.Point3D(.Bf.Inches * 0.75, .D.Inches * 0.75), Unit.Length.In_mm.SendStrToForm(.Bf.Inches.Value, GlobalVars.UnitsGlobal, True, False, "", False), "Dimensions", LineScale)
                    D2 = New ClsLinearDim(devDept.Geometry.Plane.XY, New devDept.Geometry.Point3D(.Bf.Inches, -.D.Inches / 2), New devDept.Geometry.Point3D(.Bf.Inches, -.D.Inches / 2 + .Tf.Inches), New devDept.Geometry.Point3D(1.25 * .Bf.Inches, -.D.Inches * 0.25), Unit.Length.In_mm.SendStrToForm(.Tf.Inches, GlobalVars.UnitsGlobal, True, False, "", False), "Dimensions", LineScale)
                    D3 = New ClsLinearDim(devDept.Geometry.Plane.XY, New devDept.Geometry.Point3D(0, -0.5 * .D.Inches), New devDept.Geometry.Point3D(.Tw.Inches, -0.5 * .D.Inches), New devDept.Geometry.Point3D(.Bf.Inches / 2, -.D.Inches * 0.85), Unit.Length.In_mm.SendStrToForm(.Tw.Inches, GlobalVars.UnitsGlobal, True, False, "", False), "Dimensions", LineScale)
                ' Strong direction: the depth runs along x, the near flange gets a one-face
                ' thickness, and the rectangles are placed so the flanges span y from -Bf to 0
                ' with the web flush at y = 0.
                Case Else
                    .Bf.Inches.Value = Corrode(.Bf.Inches, 2)
                    ' Near is taken before Tf is overwritten, because it needs the catalog Tf
                    ' corroded on one face only.
                    Dim Near = Corrode(.Tf.Inches, 1)
                    .Tf.Inches.Value = Corrode(.Tf.Inches, 2)
                    .Tw.Inches.Value = Corrode(.Tw.Inches, 2)
                    .D.Inches.Value = Corrode(.D.Inches, 1)
                    RectCol.AddRect("Flange_Near", Near, .Bf.Inches, Near / 2, -.Bf.Inches / 2, 0, True, 0)
                    RectCol.AddRect("Flange_Far", .Tf.Inches, .Bf.Inches, .D.Inches - .Tf.Inches / 2, -.Bf.Inches / 2, 0, True, 0)
                    ' The web runs between the inner faces of the two flanges and occupies y from
                    ' -Tw to 0.
                    RectCol.AddRect("Web", .D.Inches - .Tf.Inches - Near, .Tw.Inches, Near + (.D.Inches - .Tf.Inches - Near) / 2, -.Tw.Inches / 2, 0, True, 0)
                    If Not GlobalInfo.UnitTestingActive Then
                        Dim LineScale = 0.25 * (RectCol.Max_Dim / 5)
                        D1 = New ClsLinearDim(devDept.Geometry.Plane.XY, New devDept.Geometry.Point3D(0, 0), New devDept.Geometry.Point3D(.D.Inches, 0), New devDept.Geometry.Point3D(.D.Inches / 2, 0.25 * .Bf.Inches), Unit.Length.In_mm.SendStrToForm(.D.Inches.Value, GlobalVars.UnitsGlobal, True, False, "", False), "Dimensions", LineScale)
                        D0 = New ClsLinearDim(devDept.Geometry.Plane.XY, New devDept.Geometry.Point3D(.D.Inches, 0), New devDept.Geometry.Point3D(.D.Inches, -.Bf.Inches), New devDept.Geometry.Point3D(.D.Inches * 1.25, -0.5 * .Bf.Inches), Unit.Length.In_mm.SendStrToForm(.Bf.Inches.Value, GlobalVars.UnitsGlobal, True, False, "", False), "Dimensions", LineScale)
                        D2 = New ClsLinearDim(devDept.Geometry.Plane.XY, New devDept.Geometry.Point3D(.D.Inches - .Tf.Inches, -.Bf.Inches), New devDept.Geometry.Point3D(.D.Inches, -.Bf.Inches), New devDept.Geometry.Point3D(0.75 * .D.Inches, -.Bf.Inches * 1.25), Unit.Length.In_mm.SendStrToForm(.Tf.Inches, GlobalVars.UnitsGlobal, True, False, "", False), "Dimensions", LineScale)
                        D3 = New ClsLinearDim(devDept.Geometry.Plane.XY, New devDept.Geometry.Point3D(0, 0), New devDept.Geometry.Point3D(0, -.Tw.Inches), New devDept.Geometry.Point3D(-.D.Inches * 0.25, .Bf.Inches * 0.25), Unit.Length.In_mm.SendStrToForm(.Tw.Inches, GlobalVars.UnitsGlobal, True, False, "", False), "Dimensions", LineScale)
                        ' yc is the centroid height before the shift. D4 below labels the distance
                        ' from the web face at y = 0 to that centroid.
                        yc = RectCol.Comb_Yc
                        ' A vertical stiffener is raised by Bf/2, which centres the flange span on
                        ' y = 0; any other stiffener is moved so its centroid lies on y = 0.
                        If Shape.IsVerStiff Then
                            RectCol.Shift(0, +.Bf.Inches / 2)
                        Else
                            RectCol.Shift(0, -yc)
                        End If
                        D4 = New ClsLinearDim(devDept.Geometry.Plane.XY, New devDept.Geometry.Point3D(0, 0), New devDept.Geometry.Point3D(0, yc), New devDept.Geometry.Point3D(-.D.Inches * 0.5, -.Bf.Inches * 0.25), Unit.Length.In_mm.SendStrToForm(yc, GlobalVars.UnitsGlobal, True, False, "", False), "Dimensions", LineScale)
                    End If
            End Select
            ' The four main dimensions are added for every layout. The shift and D4 apply only
            ' when the configuration is "Channel in Strong Direction", matching the rectangle
            ' shift for that layout.
            If Not GlobalInfo.UnitTestingActive Then
                LineDim.Add(D1)
                LineDim.Add(D0)
                LineDim.Add(D2)
                LineDim.Add(D3)

                If Shape.IsVerStiff Then
                    If Shape.Config.In("Channel in Strong Direction") Then LineDim.Shift(0, +.Bf.Inches / 2, 0)
                Else
                    ' For a non-vertical strong-direction channel, D4 is added before the shift,
                    ' so it moves with the others by -yc.
                    If Shape.Config.In("Channel in Strong Direction") Then
                        LineDim.Add(D4)
                        LineDim.Shift(0, -yc, 0)
                    End If
                End If
            End If
        End With

        Return New RectanglesAndDimensions(RectCol, LineDim)
    End Function

    ''' <summary>
    ''' Builds a stack of Qty identical flat bars along y, with an optional plate ("Shell") behind
    ''' them at negative x.
    ''' </summary>
    Private Shared Function RectangleAndDimensions_Flat(Shape As ShapeProperties) As RectanglesAndDimensions
        CA = Shape.CAValue

        ' A quantity of zero gives an empty loop and no rectangles.
        Dim Qty = Shape.FlatQty.Value
        Dim RectCol As New ClsRectangle_Collection

        ' The first bar's y centre, chosen so the stack is centred on y = 0. Qty = 3 and spacing 4
        ' give y0 = -4 and bars at -4, 0 and 4.
        Dim y0 = -(Shape.FlatQty.Value - 1) * Shape.FlatSpacing.Inches / 2
        For i = 0 To Shape.FlatQty.Value - 1
            ' Each bar loses one allowance from its depth and two from its thickness, by direct
            ' subtraction rather than Corrode, so these sizes are not clamped at zero.
            RectCol.AddRect("Flat # " & (i + 1).ToString, Shape.FlatDepth.Inches - CA, Shape.FlatThk.Inches - 2 * CA, (Shape.FlatDepth.Inches - CA) / 2, y0 + Shape.FlatSpacing.Inches * i, 0, True, 0)
        Next

        ' The shell is added only when there are at least two bars.
        If Shape.FlatIncludeShell And Qty > 1 Then
            ' Spans from the outer face of the first bar to that of the last. Thickness 0.5, Qty 3
            ' and spacing 4 give 0.5 + 8 = 8.5.
            Dim StackHeight = Shape.FlatThk.Inches + (Shape.FlatQty.Value - 1) * Shape.FlatSpacing.Inches
            ' Centred at x = -StackThk/2, so the shell lies against x = 0, where the bars start.
            RectCol.AddRect("Shell", Shape.StackThk, StackHeight, -Shape.StackThk / 2, 0, 0, True, 0)
        End If

        ' Runs before Max_Dim is read for the text scale below.
        RectCol.Analyze()

        Dim LineDimCol As New ClsLinearDimCollection()
        ' A scratch ShapeProperties that only holds the corroded depth and thickness used for the
        ' two dimension labels.
        Dim NewProp As New ShapeProperties

        With NewProp
            .D.Inches.Value = Shape.FlatDepth.Inches
            .Tf.Inches.Value = Shape.FlatThk.Inches
            LineDimCol.Clear()

            ' The labels use Corrode, which clamps at zero, unlike the rectangle sizes above.
            .D.Inches.Value = Corrode(.D.Inches, 1)
            .Tf.Inches.Value = Corrode(.Tf.Inches, 2)

            Dim LinearScale = 0.25 * (RectCol.Max_Dim / 5)

            ' Both dimensions refer to a bar centred on y = 0 (depth along its centreline and
            ' thickness at its far end). They are built even while unit testing.
            Dim Dim0 = New ClsLinearDim(devDept.Geometry.Plane.XY, New devDept.Geometry.Point3D(0, .Tf.Inches / 2), New devDept.Geometry.Point3D(.D.Inches, .Tf.Inches / 2), New devDept.Geometry.Point3D(.D.Inches / 2, .D.Inches * 0.5), Unit.Length.In_mm.SendStrToForm(.D.Inches.Value, GlobalVars.UnitsGlobal, True, False, "", False), "Dimensions", LinearScale)
            Dim Dim1 = New ClsLinearDim(devDept.Geometry.Plane.XY, New devDept.Geometry.Point3D(.D.Inches, -.Tf.Inches / 2), New devDept.Geometry.Point3D(.D.Inches, .Tf.Inches / 2), New devDept.Geometry.Point3D(1.25 * .D.Inches, 0.5 * .D.Inches), Unit.Length.In_mm.SendStrToForm(.Tf.Inches, GlobalVars.UnitsGlobal, True, False, "", False), "Dimensions", LinearScale)
            LineDimCol.Add(Dim0)
            LineDimCol.Add(Dim1)

        End With

        Return New RectanglesAndDimensions(RectCol, LineDimCol)

    End Function

    ''' <summary>
    ''' Returns a shapeProperties object.
    ''' </summary>
    ''' <param name="Stiffener">Requires a Stiffener object. Using the RectCol, find the section properties</param>
    ''' <returns>Outputs a ShapeProperties instance</returns>  
    Public Shared Function SectionProperties(Stiffener As Stiffener, UseCorrosion As Boolean) As ShapeProperties
        ' A stiffener of type "None" gets an empty ShapeProperties with no geometry work.
        If Not Stiffener.StiffType = "None" Then
            ' The stiffener supplies its own rectangles, with or without corrosion as requested,
            ' and they are analysed before their section properties are read.
            Dim RectCol = Stiffener.RectangleCol(UseCorrosion)
            RectCol.Analyze()
            ' A fresh object from the catalog, built with the stiffener's Config. Whatever
            ' RectCol.SectionProperties writes therefore never touches the instances cached in
            ' DictionaryBeamDimensions.
            Dim p = BeamDimensionsAndAISCParameters(Stiffener.Country, Stiffener.Shape, Stiffener.Size, Stiffener.Config)
            ' Hands the catalog parameters to the rectangle collection; the same object is then
            ' returned.
            RectCol.SectionProperties(p)
            Return p
        Else
            Return New ShapeProperties
        End If
    End Function

End Class
