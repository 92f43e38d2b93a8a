' Loads the section-property tables for five structural shape families (angle, tee, I-beam,
' channel, rectangular tube) from embedded XML and serves them by size name. Each private shape
' class reads its XML resource in its constructor through LoadStructure, which fills its row index
' and its list of sizes. When AiscShapes is first touched, its shared constructor walks each shape
' and converts every row into a ShapeProperties through GetAISCProperties, storing them in a
' single lookup keyed by size. Callers then query by size only, or read the size lists grouped by
' shape name.
Imports System.Reflection

Public Module Module_AISC_Shapes

    ' "D": 14-1/16',
    '"W": 8-1/8',
    '"Tf": 7/16',
    '"Tw": 1/4',
    '"K1": 25/32',
    '"K3": 17/32",
    '"T": 4-11/16",
    '"bf_2tf": 8,
    '"h_tw": 46.8,
    '"Ix": 245,
    '"Sx": 34.8,
    '"rx": 5.91,
    '"Iy": 23.3,
    '"Sy": 5.73,
    '"ry": 2.07,
    '"Zx": 38.8,
    '"Zy": 8.77,
    '"Cw": 624,
    '"Wc": 1.69,
    '"xo": 0.00,
    '"yo": 0.00,
    '"J": 0.524,
    '"Ht": 14.5,
    '"A": 19.9,
    '"R": 4-1/16

    Private Sub LoadStructure(xmlResource As String, ByRef dictionaryDataRows As Dictionary(Of String, DataRow), ByRef dropDown As List(Of String))
        ' The DataSet is rebuilt on each call, and only its first table is used for both the index
        ' and the size list.
        Dim dsMaterial As DataSet = New DataSet("StrucShape")
        dsMaterial.ReadXml(New System.IO.StringReader(xmlResource))
        ' The index is built from the first table with column argument 0, and it is returned
        ' through the ByRef parameter.
        dictionaryDataRows = ValretroFunctions.Datatable_BuildIndex(dsMaterial.Tables(0), 0)
        ' The drop-down list holds the "Size" cell of every row, in the table's row order.
        dropDown = dsMaterial.Tables(0).Rows.Cast(Of Object)().Select(Function(Row) CType(Row, DataRow)).Select(Function(Row) Row("Size")).ToListOfString
    End Sub

    ''' <summary>
    ''' Fills ShapeProperties by reflection: each public property whose name matches a column of the
    ''' size's row receives that cell's value. A size that is not found, or any exception, gives a
    ''' default ShapeProperties.
    ''' </summary>
    Private Function GetAISCProperties(ByRef items As Dictionary(Of String, DataRow), size As String) As ShapeProperties
        Try
            Dim allowableStress = New ShapeProperties
            Dim strucShape As DataRow = Nothing
            If items.TryGetValue(size, strucShape) = False Then
                Return allowableStress
            End If
            Dim propertyList As PropertyInfo() = allowableStress.GetType().GetProperties()
            For Each prop As PropertyInfo In propertyList
                Dim propName As String = prop.Name
                ' Properties with no column of the same name keep the defaults from the
                ' ShapeProperties constructor.
                If strucShape.Table.Columns(propName) IsNot Nothing Then
                    Dim valueObj = strucShape(propName)
                    Dim value As Double
                    If Double.TryParse(valueObj.ToString(), value) Then
                        'set the double value 
                        Dim propValue As Object = prop.GetValue(allowableStress)
                        ' If the property holds a wrapper object exposing its own "Value"
                        ' property, the number is written into that inner Value; otherwise the
                        ' number is assigned to the property itself.
                        If propValue IsNot Nothing AndAlso propValue.GetType().GetProperty("Value") IsNot Nothing Then
                            propValue.GetType().GetProperty("Value").SetValue(propValue, value)
                        Else
                            prop.SetValue(allowableStress, value)
                        End If
                    ElseIf TypeOf valueObj Is String Then
                        prop.SetValue(allowableStress, valueObj.ToString())
                    End If
                End If
            Next
            Return allowableStress
        Catch ex As Exception
            If Valretro_ApplicationInfo.IsValretroMasterUser Then Debugger.Break()
            Return New ShapeProperties
        End Try
    End Function

    Public Class AiscShapes

        ''' <summary>
        ''' Keyed by shape name ("ANGLE", "TEE", "IBEAM", "CHANNEL", "TUBE RECT"); each value is
        ''' that shape's size list, in table order.
        ''' </summary>
        Public Shared Property SizeList As New Dictionary(Of String, List(Of String))

        ''' <summary>
        ''' Holds every shape's sizes in a single dictionary keyed by size text, using the default
        ''' case-sensitive comparer.
        ''' </summary>
        Private Shared Property SectionProperties As New Dictionary(Of String, ShapeProperties)

        ''' <summary>
        ''' These shared fields are initialized in declaration order before the shared constructor
        ''' body runs, so each resource is loaded and both dictionaries exist by the time
        ''' AddToDictionary is called.
        ''' </summary>
        Private Shared ReadOnly Angle As New ClsAISC_Angle

        Private Shared ReadOnly Tee As New ClsAISC_Tee

        Private Shared ReadOnly IBeam As New ClsAISC_IBeam

        Private Shared ReadOnly Channel As New ClsAISC_Channel

        Private Shared ReadOnly TubeRect As New ClsAISC_TubeRect

        Shared Sub New()
            AddToDictionary(Angle)
            AddToDictionary(Tee)
            AddToDictionary(IBeam)
            AddToDictionary(Channel)
            AddToDictionary(TubeRect)
        End Sub

        ''' <summary>
        ''' If a size is already present from an earlier shape, Add throws. The catch then skips the
        ''' rest of that shape's sizes, and the shape's SizeList entry is not added.
        ''' </summary>
        Private Shared Sub AddToDictionary(AISCShape As IAISCShape)
            Try
                For Each item In AISCShape.SizeList
                    ' Values are stored exactly as GetAISCProperties returns them; the derived
                    ' values in each shape class's SectionProperties method are not applied here.
                    SectionProperties.Add(item, GetAISCProperties(AISCShape.Items, item))
                Next
                SizeList.Add(AISCShape.Shape, AISCShape.SizeList)
            Catch ex As Exception
                If Valretro_ApplicationInfo.IsValretroMasterUser Then Debugger.Break()
            End Try

        End Sub

        Public Shared Function SizeExists(Size As String) As Boolean
            If Size Is Nothing Then Return False
            Return SectionProperties.ContainsKey(Size)
        End Function

        ''' <summary>
        ''' An unknown or Nothing size gives a new default ShapeProperties instead of raising.
        ''' </summary>
        Public Shared Function GetSectionProperties(Size As String) As ShapeProperties
            If Not Size Is Nothing AndAlso SectionProperties.ContainsKey(Size) Then
                Return SectionProperties(Size)
            Else
                Return New ShapeProperties
            End If
        End Function

    End Class

    Private Class ClsAISC_IBeam
        Implements IAISCShape

        Public ReadOnly Property SizeList As New List(Of String) Implements IAISCShape.SizeList

        Private Property Items As Dictionary(Of String, DataRow) Implements IAISCShape.Items

        Private Property Shape As String Implements IAISCShape.Shape

        Public Function SectionProperties(shapeSize As String) As ShapeProperties
            ' The size is uppercased before the lookup in this shape's own row index.
            Dim temp = GetAISCProperties(Items, shapeSize.ToUpper())
            With temp
                ' Rz is copied from Rts in inches.
                .Rz.Inches.Value = .Rts.Inches.Value
            End With
            Return temp
        End Function

        Public Sub New()
            Shape = "IBEAM"
            LoadStructure(My.Resources.AISC_Ibeam, Items, SizeList)
        End Sub

    End Class

    Private Class ClsAISC_Channel
        Implements IAISCShape

        Public ReadOnly Property SizeList As New List(Of String) Implements IAISCShape.SizeList

        Private Property Items As Dictionary(Of String, DataRow) Implements IAISCShape.Items

        Private Property Shape As String Implements IAISCShape.Shape

        Public Function SectionProperties(shapeSize As String) As ShapeProperties
            Dim temp = GetAISCProperties(Items, shapeSize.ToUpper())
            With temp
                ' Derived ratios overwrite the table values. For example, Bf 3 and Tf 0.5 give 6.
                ' D 10, K1 1 and Tw 0.25 give (10 − 2) / 0.25 = 32.
                .Bf_2Tf.Places0.Value = .Bf.Inches / .Tf.Inches
                .H_tw.Flex3.Value = (.D.Inches - 2 * .K1.Inches) / .Tw.Inches
            End With
            Return temp
        End Function

        Public Sub New()
            Shape = "CHANNEL"
            LoadStructure(My.Resources.AISC_Channel, Items, SizeList)
        End Sub

    End Class

    Private Class ClsAISC_Angle
        Implements IAISCShape

        Public ReadOnly Property SizeList As New List(Of String) Implements IAISCShape.SizeList

        Private Property Items As Dictionary(Of String, DataRow) Implements IAISCShape.Items

        Private Property Shape As String Implements IAISCShape.Shape

        Public Function SectionProperties(shapeSize As String) As ShapeProperties
            Dim temp = GetAISCProperties(Items, shapeSize.ToUpper())
            With temp
                ' For example, D 4 and T 0.5 give an H_tw of 8.
                .H_tw.Flex3.Value = .D.Inches / .T.Inches
            End With
            Return temp
        End Function

        Public Sub New()
            Shape = "ANGLE"
            LoadStructure(My.Resources.AISC_Angle, Items, SizeList)
        End Sub

    End Class

    Private Class ClsAISC_Tee
        Implements IAISCShape

        Public ReadOnly Property SizeList As New List(Of String) Implements IAISCShape.SizeList

        Private Property Items As Dictionary(Of String, DataRow) Implements IAISCShape.Items

        Private Property Shape As String Implements IAISCShape.Shape

        Public Function SectionProperties(shapeSize As String) As ShapeProperties
            Dim temp = GetAISCProperties(Items, shapeSize.ToUpper())
            With temp
                ' For example, D 6 and Tw 0.25 give an H_tw of 24.
                .H_tw.Flex3.Value = .D.Inches / .Tw.Inches
            End With
            Return temp
        End Function

        Public Sub New()
            Shape = "TEE"
            LoadStructure(My.Resources.AISC_Tee, Items, SizeList)
        End Sub

    End Class

    Private Class ClsAISC_TubeRect
        Implements IAISCShape

        Public ReadOnly Property SizeList As New List(Of String) Implements IAISCShape.SizeList

        Private Property Items As Dictionary(Of String, DataRow) Implements IAISCShape.Items

        Private Property Shape As String Implements IAISCShape.Shape

        Public Function SectionProperties(shapeSize As String) As ShapeProperties
            Dim temp = GetAISCProperties(Items, shapeSize.ToUpper())
            With temp

            End With
            Return temp
        End Function

        Public Sub New()
            Shape = "TUBE RECT"
            LoadStructure(My.Resources.AISC_TubeRect, Items, SizeList)
        End Sub
    End Class

End Module
