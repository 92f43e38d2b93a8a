Imports System.Runtime.CompilerServices
Partial Public Class Units
    ''' <summary>
    ''' Native unit ft/s². Each CommonUnit factor is how many native units one display unit holds.
    ''' </summary>
    <Serializable> Public Class Acceleration
        Inherits Measurement

        ''' <summary>
        ''' The first pattern fixes the decimal places. The second uses # so trailing zeros are
        ''' dropped: 3.0 shows as "3.0" with the first and "3" with the second.
        ''' </summary>
        Public ReadOnly Property FtPerSecSquared As New CommonUnit(Me, Html.Superscript("ft/s", "2"), 1, "#,##0.0", "#,##0.#")
        ''' <summary>
        ''' 1 g stores 32.174 ft/s².
        ''' </summary>
        Public ReadOnly Property Gs As New CommonUnit(Me, "g's", 32.174, "#,##0.00", "#,##0.##")
        ''' <summary>
        ''' 9.81 m/s² stores about 32.19 ft/s².
        ''' </summary>
        Public ReadOnly Property MeterPerSecSquared As New CommonUnit(Me, Html.Superscript("m/s", "2"), 3.280829131138021, "#,##0.00", "#,##0.##")
        ''' <summary>
        ''' Constructor for a measurement
        ''' </summary>
        ''' <param name="parent">Item that creates this entry (Usually Me)</param>
        ''' <param name="Symbol">Variaable Name of Entry</param>
        ''' <param name="Description">Human Readable Description</param>
        ''' <param name="ToolTip">ToolTip Description if I ever get around to putting a ToolTip</param>
        ''' <param name="Sign">Positive, negative, or either</param>
        ''' <param name="parameter">Property name that created this entry</param>
        ''' <remarks>parameter is automatically filled in for the property name that this is created under. If a
        ''' procedure creates a <see cref="Measurement"/> member, (Scratchpad for example, then pass the procedure 
        ''' in the constructor.</remarks>
        Sub New(parent As Object, Symbol As String, Description As String, Optional ToolTip As String = Nothing, Optional Sign As Sign = Sign.Signed, <CallerMemberName> Optional parameter As String = Nothing)
            ' Me.New() runs first so the units, AllowableTypes and default display units exist
            ' before the caller's settings are applied. Any SetDefault property used afterwards
            ' overrides those defaults.
            Me.New()
            ' Parent validation is switched on only when a tooltip is given. Passing Nothing for
            ' ToolTip turns it off.
            ValidateParent = ToolTip IsNot Nothing
            ParentUserInput = parent
            SourceBase = parameter
            Me.Sign = Sign
            ' Only Sign.Signed gives a signed double input. Every other Sign value, ScientificU
            ' included, maps to DoubleU.
            UIType = If(Sign = Sign.Signed, UITypes.Double, UITypes.DoubleU)
            Me.Parameter = Symbol
            Me.Description = Description
            Me.ToolTip = ToolTip
        End Sub
        Public WriteOnly Property SetDefaultImperial As String
            Set
                ' Keys here are the "g's" label and the member name. An unlisted key leaves the
                ' display unit unchanged.
                Select Case Value
                    Case "g's" : DisplayImperial = Gs
                    Case "FtPerSecSquared" : DisplayImperial = FtPerSecSquared
                End Select
            End Set
        End Property
        Public WriteOnly Property SetDefaultMetric As String
            Set
                Select Case Value
                    Case "MeterPerSecSquared" : DisplayMetric = MeterPerSecSquared
                    Case "g's" : DisplayMetric = Gs
                End Select
            End Set
        End Property
        Public Sub New()
            MyBase.New
            AllowableTypes.AddRange({FtPerSecSquared, MeterPerSecSquared, Gs})
            IsUnit = True
            UnitName = "Acceleration"
            DisplayImperial = FtPerSecSquared
            DisplayMetric = MeterPerSecSquared
        End Sub
        Public Class From
            ''' <summary>
            ''' Each From helper builds a fresh entry and sets it through the chosen unit, so the
            ''' value is held in native units from the start. For example, From.Gs(2) holds 64.348
            ''' ft/s².
            ''' </summary>
            Public Shared Function FtPerSecSquared(value As Double) As Acceleration
                Dim retVal As New Acceleration
                retVal.FtPerSecSquared.Value = value
                Return retVal
            End Function
            Public Shared Function Gs(value As Double) As Acceleration
                Dim retVal As New Acceleration
                retVal.Gs.value = value
                Return retVal
            End Function
            Public Shared Function MeterPerSecSquared(value As Double) As Acceleration
                Dim retVal As New Acceleration
                retVal.MeterPerSecSquared.value = value
                Return retVal
            End Function
        End Class
    End Class

    <Serializable> Public Class Angular
        Inherits Measurement

        ''' <summary>
        ''' Degrees is the native unit and the default for both unit systems.
        ''' </summary>
        Public ReadOnly Property Degrees As New CommonUnit(Me, "°", 1, "#,##0.00", "#,##0.##")
        ''' <summary>
        ''' 3.14159 rad stores about 180 degrees.
        ''' </summary>
        Public ReadOnly Property Radians As New CommonUnit(Me, "rads", 57.29577951308232, "#,##0.000", "#,##0.###")
        ''' <summary>
        ''' Pitch also takes a function pair. Native stays in degrees, and the first function turns
        ''' an entered pitch into degrees.
        ''' </summary>
        Public ReadOnly Property Pitch As New CommonUnit(Me, ":12", AddressOf ValretroFunctions.PitchToDeg, AddressOf ValretroFunctions.DegToPitch, "#,##0.000", "#,##0.###")
        ''' <summary>
        ''' Constructor for a measurement
        ''' </summary>
        ''' <param name="parent">Item that creates this entry (Usually Me)</param>
        ''' <param name="Symbol">Variaable Name of Entry</param>
        ''' <param name="Description">Human Readable Description</param>
        ''' <param name="ToolTip">ToolTip Description if I ever get around to putting a ToolTip</param>
        ''' <param name="Sign">Positive, negative, or either</param>
        ''' <param name="parameter">Property name that created this entry</param>
        ''' <remarks>parameter is automatically filled in for the property name that this is created under. If a
        ''' procedure creates a <see cref="Measurement"/> member, (Scratchpad for example, then pass the procedure 
        ''' in the constructor.</remarks>
        Sub New(parent As Object, Symbol As String, Description As String, Optional ToolTip As String = Nothing, Optional Sign As Sign = Sign.Signed, <CallerMemberName> Optional parameter As String = Nothing)
            Me.New()
            ValidateParent = ToolTip IsNot Nothing
            ParentUserInput = parent
            SourceBase = parameter
            Me.Sign = Sign
            UIType = If(Sign = Sign.Signed, UITypes.Double, UITypes.DoubleU)
            Me.Parameter = Symbol
            Me.Description = Description
            Me.ToolTip = ToolTip
        End Sub
        Public WriteOnly Property SetDefaultImperial() As String
            Set
                Select Case Value
                    Case "Deg" : DisplayImperial = Degrees
                    Case "rads" : DisplayImperial = Radians
                End Select
            End Set
        End Property
        Public WriteOnly Property SetDefaultMetric() As String
            Set
                Select Case Value
                    Case "Deg" : DisplayMetric = Degrees
                    Case "rads" : DisplayMetric = Radians
                End Select
            End Set
        End Property
        Public WriteOnly Property SetDefaultPitch As String
            Set
                If Value Then DisplayImperial = Pitch : DisplayMetric = Pitch
            End Set
        End Property
        Public WriteOnly Property SetDefaultRadians As String
            Set
                If Value Then DisplayImperial = Radians : DisplayMetric = Radians
            End Set
        End Property
        Public Sub New()
            MyBase.New
            AllowableTypes.AddRange({Degrees, Radians})
            IsUnit = True
            UnitName = "Angular"
            DisplayImperial = Degrees
            DisplayMetric = Degrees
        End Sub
        Public Class From
            Public Shared Function Degrees(value As Double) As Angular
                Dim retVal As New Angular
                retVal.Degrees.Value = value
                Return retVal
            End Function
            Public Shared Function Radians(value As Double) As Angular
                Dim retVal As New Angular
                retVal.Radians.value = value
                Return retVal
            End Function
        End Class
    End Class
    ''' <summary>
    ''' Native unit in². Each squared factor is the square of the length factor.
    ''' </summary>
    <Serializable> Public Class Area
        Inherits Measurement

        Public ReadOnly Property SquareInches As New CommonUnit(Me, Html.Superscript("in", "2"), 1, "#,##0.00", "#,##0.##")
        ''' <summary>
        ''' Same label and factor as SquareInches. Only the number of places differs.
        ''' </summary>
        Public ReadOnly Property SquareInchesPrecise As New CommonUnit(Me, Html.Superscript("in", "2"), 1, "#,##0.000", "#,##0.###")
        ''' <summary>
        ''' 2 ft² stores 288 in².
        ''' </summary>
        Public Property SquareFeet As New CommonUnit(Me, Html.Superscript("ft", "2"), 12 * 12, "#,##0.00", "#,##0.##")
        ''' <summary>
        ''' Same factor as SquareFeet, with no decimals in either pattern, so 12.6 ft² shows as 13.
        ''' </summary>
        Public Property SquareFeetPlaces0 As New CommonUnit(Me, Html.Superscript("ft", "2"), 12 * 12, "#,##0", "#,##0")
        ''' <summary>
        ''' 645.16 mm² stores 1 in².
        ''' </summary>
        Public ReadOnly Property SquareMillimeters As New CommonUnit(Me, Html.Superscript("mm", "2"), 1 / (25.4 * 25.4), "#,##0.0", "#,##0.#")
        ''' <summary>
        ''' 6.4516 cm² stores 1 in².
        ''' </summary>
        Public ReadOnly Property SquareCentimeters As New CommonUnit(Me, Html.Superscript("cm", "2"), 1 / (2.54 * 2.54), "#,##0.00", "#,##0.##")
        Public ReadOnly Property SquareCentimetersPrecise As New CommonUnit(Me, Html.Superscript("cm", "2"), 1 / (2.54 * 2.54), "#,##0.000", "#,##0.###")
        ''' <summary>
        ''' 1 m² stores about 1550 in².
        ''' </summary>
        Public ReadOnly Property SquareMeters As New CommonUnit(Me, Html.Superscript("m", "2"), 1549.9929294322365, "#,##0.000", "#,##0.###")
        Public ReadOnly Property SquareMetersPlaces1 As New CommonUnit(Me, Html.Superscript("m", "2"), 1549.9929294322365, "#,##0.0", "#,##0.0")
        ''' <summary>
        ''' Constructor for a measurement
        ''' </summary>
        ''' <param name="parent">Item that creates this entry (Usually Me)</param>
        ''' <param name="Symbol">Variaable Name of Entry</param>
        ''' <param name="Description">Human Readable Description</param>
        ''' <param name="ToolTip">ToolTip Description if I ever get around to putting a ToolTip</param>
        ''' <param name="Sign">Positive, negative, or either</param>
        ''' <param name="parameter">Property name that created this entry</param>
        ''' <remarks>parameter is automatically filled in for the property name that this is created under. If a
        ''' procedure creates a <see cref="Measurement"/> member, (Scratchpad for example, then pass the procedure 
        ''' in the constructor.</remarks>
        Sub New(parent As Object, Symbol As String, Description As String, Optional ToolTip As String = Nothing, Optional Sign As Sign = Sign.Signed, <CallerMemberName> Optional parameter As String = Nothing)
            Me.New()
            ValidateParent = ToolTip IsNot Nothing
            ParentUserInput = parent
            SourceBase = parameter
            Me.Sign = Sign
            UIType = If(Sign = Sign.Signed, UITypes.Double, UITypes.DoubleU)
            Me.Parameter = Symbol
            Me.Description = Description
            Me.ToolTip = ToolTip
        End Sub
        Public WriteOnly Property SetDefaultImperial() As String
            Set
                ' Keys here are spaced words such as "Square Feet", not member names as in most
                ' other classes.
                Select Case Value
                    Case "Square Inches" : DisplayImperial = SquareInches
                    Case "Square Feet" : DisplayImperial = SquareFeet
                    Case "Square Feet (0 Places)" : DisplayImperial = SquareFeetPlaces0
                End Select
            End Set
        End Property
        Public WriteOnly Property SetDefaultMetric() As String
            Set
                Select Case Value
                    Case "Square Millimeters" : DisplayMetric = SquareMillimeters
                    Case "Square Centimeters", "square Centimeters" : DisplayMetric = SquareCentimeters
                    Case "Square Meters" : DisplayMetric = SquareMeters
                    Case "Square Meters (1 Place)" : DisplayMetric = SquareMetersPlaces1
                End Select
            End Set
        End Property
        Public WriteOnly Property SetDefaultFeetMeters As Boolean
            Set
                ' In a single-line If, every statement after Then is conditional, including the
                ' one after the colon. Both display slots change only when Value is True, and
                ' False leaves both as they were.
                If Value Then DisplayImperial = SquareFeet : DisplayMetric = SquareMeters

            End Set
        End Property

        Public WriteOnly Property SetDefaultInchCmPrecise As Boolean
            Set
                If Value Then DisplayImperial = SquareInchesPrecise : DisplayMetric = SquareCentimetersPrecise
            End Set
        End Property
        Public Sub New()
            MyBase.New
            ' The precise and fixed-place variants are not in this list. They are chosen only
            ' through the SetDefault properties.
            AllowableTypes.AddRange({SquareInches, SquareFeet, SquareMillimeters, SquareCentimeters, SquareMeters})
            IsUnit = True
            UnitName = "Area"
            DisplayImperial = SquareInches
            ' The metric default is cm², not m².
            DisplayMetric = SquareCentimeters
        End Sub
        Public Class From
            Public Shared Function SquareInches(value As Double) As Area
                Dim retVal As New Area
                retVal.SquareInches.Value = value
                Return retVal
            End Function
            Public Shared Function SquareFeet(value As Double) As Area
                Dim retVal As New Area
                retVal.SquareFeet.Value = value
                Return retVal
            End Function
            Public Shared Function SquareMillimeters(value As Double) As Area
                Dim retVal As New Area
                retVal.SquareMillimeters.Value = value
                Return retVal
            End Function
            Public Shared Function SquareCentimeters(value As Double) As Area
                Dim retVal As New Area
                retVal.SquareCentimeters.Value = value
                Return retVal
            End Function
            Public Shared Function SquareMeters(value As Double) As Area
                Dim retVal As New Area
                retVal.SquareMeters.Value = value
                Return retVal
            End Function
        End Class
    End Class
    ''' <summary>
    ''' Flag entry built on Entry(Of Boolean) rather than Measurement. Its single unit, All, serves
    ''' both imperial and metric display.
    ''' </summary>
    <Serializable> Public Class [Boolean]
        Inherits Entry(Of Boolean)
        Public ReadOnly Property All As New CommonUnitBoolean(Me)

        ''' <summary>
        ''' Constructor for a measurement
        ''' </summary>
        ''' <param name="parent">Item that creates this entry (Usually Me)</param>
        ''' <param name="Symbol">Variaable Name of Entry</param>
        ''' <param name="Description">Human Readable Description</param>
        ''' <param name="ToolTip">ToolTip Description if I ever get around to putting a ToolTip</param>
        ''' <param name="parameter">Property name that created this entry</param>
        ''' <remarks>parameter is automatically filled in for the property name that this is created under. If a
        ''' procedure creates a <see cref="Measurement"/> member, (Scratchpad for example, then pass the procedure 
        ''' in the constructor.</remarks>
        Sub New(parent As Object, Symbol As String, Description As String, Optional ToolTip As String = Nothing, <CallerMemberName> Optional parameter As String = Nothing)
            Me.New()
            ValidateParent = ToolTip IsNot Nothing
            ParentUserInput = parent
            SourceBase = parameter
            UIType = UITypes.CheckBox
            Me.Parameter = Symbol
            Me.Description = Description
            Me.ToolTip = ToolTip
        End Sub
        ''' <summary>
        ''' Both display slots point at All because a flag has no separate imperial or metric form.
        ''' </summary>
        Sub New()
            MyBase.New
            AllowableTypes.AddRange({All})
            IsUnit = True
            UnitName = "Boolean"
            UnitType = PublicUnits.Unit.Boolean
            DisplayImperial = All
            DisplayMetric = All
        End Sub
        ''' <summary>
        ''' Display output for short.TXT
        ''' </summary>
        ''' <param name="Units_Override">Overrides the units displayed.</param>
        ''' <returns></returns>
        Protected Overrides Function OutputShort(Units_Override As String) As ClsOutput_Collection
            ' Hands the whole entry to Parameter1Column instead of adding value, unit and
            ' description fields one by one as the String entry does.
            Dim retVal As New ClsOutput_Collection
            retVal.Add(New Reports.Add.Parameter1Column({Me}))
            Return retVal
        End Function
        Public Shared Widening Operator CType(p1 As [Boolean]) As Double
            Return p1.Value
        End Operator
        ''' <summary>
        ''' Nothing counts as False here. Every operator below that goes through ToBool accepts an
        ''' unset entry and treats it as False instead of throwing.
        ''' </summary>
        Private Shared Function ToBool(p1 As [Boolean]) As Boolean
            Return If(p1 Is Nothing, False, p1?.Value)
        End Function
        ''' <summary>
        ''' Returns the parameter name, not the flag. The String conversion below gives the name as
        ''' well.
        ''' </summary>
        Public Overrides Function ToString() As String
            Return [Parameter]
        End Function

        Public Shared Widening Operator CType(p1 As [Boolean]) As Boolean
            Return ToBool(p1)
        End Operator
        ''' <summary>
        ''' Converts to the parameter name, not to "True" or "False". Use the Boolean conversion or
        ''' ToBool to get the flag itself.
        ''' </summary>
        Public Shared Widening Operator CType(p1 As [Boolean]) As String
            Return p1.Parameter
        End Operator
        ''' <summary>
        ''' IsTrue and IsFalse let an entry stand directly in an If or While condition. An entry
        ''' that is Nothing tests as false.
        ''' </summary>
        Public Shared Operator IsTrue(p1 As [Boolean]) As Boolean
            Return ToBool(p1)
        End Operator
        Public Shared Operator IsFalse(p1 As [Boolean]) As Boolean
            Return Not ToBool(p1)
        End Operator
        Public Shared Operator Not(p1 As [Boolean]) As Boolean
            Return Not ToBool(p1)
        End Operator
        ''' <summary>
        ''' Or, And and Xor each have three overloads, so an entry can sit on either side of a plain
        ''' Boolean or be combined with another entry. All of them return a plain Boolean, and both
        ''' operands are always evaluated.
        ''' </summary>
        Public Shared Operator Or(p1 As [Boolean], b1 As Boolean) As Boolean
            Return ToBool(p1) Or b1
        End Operator
        Public Shared Operator Or(b1 As Boolean, p2 As [Boolean]) As Boolean
            Return b1 Or ToBool(p2)
        End Operator
        Public Shared Operator Or(p1 As [Boolean], p2 As [Boolean]) As Boolean
            Return ToBool(p1) Or ToBool(p2)
        End Operator
        Public Shared Operator And(p1 As [Boolean], b1 As Boolean) As Boolean
            Return ToBool(p1) And b1
        End Operator
        Public Shared Operator And(b1 As Boolean, p1 As [Boolean]) As Boolean
            Return b1 And ToBool(p1)
        End Operator
        Public Shared Operator And(p1 As [Boolean], p2 As [Boolean]) As Boolean
            Return ToBool(p1) And ToBool(p2)
        End Operator
        Public Shared Operator Xor(p1 As [Boolean], b1 As Boolean) As Boolean
            Return ToBool(p1) Xor b1
        End Operator
        Public Shared Operator Xor(b1 As Boolean, p2 As [Boolean]) As Boolean
            Return b1 Xor ToBool(p2)
        End Operator
        Public Shared Operator Xor(p1 As [Boolean], p2 As [Boolean]) As Boolean
            Return ToBool(p1) Xor ToBool(p2)
        End Operator
        ''' <summary>
        ''' Mixed comparisons unwrap the entry first, so a Nothing entry compares equal to False.
        ''' </summary>
        Public Shared Operator =(b1 As Boolean, p2 As [Boolean]) As Boolean
            Return b1 = ToBool(p2)
        End Operator
        Public Shared Operator =(p1 As [Boolean], b1 As Boolean) As Boolean
            Return ToBool(p1) = b1
        End Operator
        ''' <summary>
        ''' Written as Not (b1 = value). For plain Booleans this gives the same result as b1
        ''' &lt;&gt; value.
        ''' </summary>
        Public Shared Operator <>(b1 As Boolean, p2 As [Boolean]) As Boolean
            Return Not b1 = ToBool(p2)
        End Operator
        Public Shared Operator <>(p1 As [Boolean], b1 As Boolean) As Boolean
            Return Not ToBool(p1) = b1
        End Operator
        Public Class [From]
            Public Shared Function All(value As Boolean) As [Boolean]
                Dim retVal As New [Boolean]
                retVal.All.Value = value
                Return retVal
            End Function
        End Class
        ''' <summary>
        ''' The source path is the member name with ".DisplayValue" appended. For example, a
        ''' property named Flag reports "Flag.DisplayValue".
        ''' </summary>
        Public Overrides ReadOnly Property Source As String
            Get
                Return $"{SourceBase}.DisplayValue"
            End Get
        End Property
    End Class
    ''' <summary>
    ''' Native unit lb/ft³.
    ''' </summary>
    <Serializable> Public Class Density
        Inherits Measurement

        Public ReadOnly Property LbPerCubicFt As New CommonUnit(Me, Html.Superscript("lb/ft", "3"), 1, "#,##0.0", "#,##0.#")
        ''' <summary>
        ''' Same factor as LbPerCubicFt, with four places.
        ''' </summary>
        Public ReadOnly Property LbPerCubicFtPlace4 As New CommonUnit(Me, Html.Superscript("lb/ft", "3"), 1, "#,##0.0000", "#,##0.####")
        ''' <summary>
        ''' 1000 kg/m³ stores about 62.43 lb/ft³. The first pattern shows whole numbers only.
        ''' </summary>
        Public ReadOnly Property KgPerCubicMeter As New CommonUnit(Me, Html.Superscript("Kg/m", "3"), 0.062428500783371074, "#,##0", "#,##0")
        Public ReadOnly Property KgPerCubicMeterPlace3 As New CommonUnit(Me, Html.Superscript("Kg/m", "3"), 0.062428500783371074, "#,##0.000", "#,##0.###")
        ''' <summary>
        ''' Constructor for a measurement
        ''' </summary>
        ''' <param name="parent">Item that creates this entry (Usually Me)</param>
        ''' <param name="Symbol">Variaable Name of Entry</param>
        ''' <param name="Description">Human Readable Description</param>
        ''' <param name="ToolTip">ToolTip Description if I ever get around to putting a ToolTip</param>
        ''' <param name="Sign">Positive, negative, or either</param>
        ''' <param name="parameter">Property name that created this entry</param>
        ''' <remarks>parameter is automatically filled in for the property name that this is created under. If a
        ''' procedure creates a <see cref="Measurement"/> member, (Scratchpad for example, then pass the procedure 
        ''' in the constructor.</remarks>
        Sub New(parent As Object, Symbol As String, Description As String, Optional ToolTip As String = Nothing, Optional Sign As Sign = Sign.Signed, <CallerMemberName> Optional parameter As String = Nothing)
            Me.New()
            ValidateParent = ToolTip IsNot Nothing
            ParentUserInput = parent
            SourceBase = parameter
            Me.Sign = Sign
            UIType = If(Sign = Sign.Signed, UITypes.Double, UITypes.DoubleU)
            Me.Parameter = Symbol
            Me.Description = Description
            Me.ToolTip = ToolTip
        End Sub
        Public WriteOnly Property SetDefaultImperial() As String
            Set
                ' The places-4 key is "LbPerCubicFtPlaces4", with a plural, while the property is
                ' LbPerCubicFtPlace4.
                Select Case Value
                    Case "LbPerCubicFt" : DisplayImperial = LbPerCubicFt
                    Case "LbPerCubicFtPlaces4" : DisplayImperial = LbPerCubicFtPlace4
                End Select
            End Set
        End Property
        Public WriteOnly Property SetDefaultMetric() As String
            Set
                Select Case Value
                    Case "KgPerCubicMeter" : DisplayMetric = KgPerCubicMeter
                    Case "KgPerCubicMeterPlace3" : DisplayMetric = KgPerCubicMeterPlace3
                End Select
            End Set
        End Property
        Public Sub New()
            MyBase.New
            AllowableTypes.AddRange({LbPerCubicFt, LbPerCubicFtPlace4, KgPerCubicMeter, KgPerCubicMeterPlace3})
            IsUnit = True
            UnitName = "Density"
            DisplayImperial = LbPerCubicFt
            DisplayMetric = KgPerCubicMeter
        End Sub
        Public Class From
            Public Shared Function LbPerCubicFt(value As Double) As Density
                Dim retVal As New Density
                retVal.LbPerCubicFt.Value = value
                Return retVal
            End Function
            Public Shared Function LbPerCubicFtPlaces4(value As Double) As Density
                Dim retVal As New Density
                retVal.LbPerCubicFtPlace4.Value = value
                Return retVal
            End Function
            Public Shared Function KgPerCubicMeter(value As Double) As Density
                Dim retVal As New Density
                retVal.KgPerCubicMeter.Value = value
                Return retVal
            End Function
            Public Shared Function KgPerCubicMeterPlace3(value As Double) As Density
                Dim retVal As New Density
                retVal.KgPerCubicMeterPlace3.Value = value
                Return retVal
            End Function
        End Class
    End Class

    ''' <summary>
    ''' Every unit here has factor 1 and differs only in label and format, so the stored value is
    ''' the shown value, except for Percentage.
    ''' </summary>
    <Serializable> Public Class Dimensionless
        Inherits Measurement
        ''' <summary>
        ''' The PlacesN units pad to N decimals in the first pattern and drop trailing zeros in the
        ''' second. With Places3, 2.5 shows as "2.500" or "2.5".
        ''' </summary>
        Public ReadOnly Property Places0 As New CommonUnit(Me, "", 1, "#,##0", "#,##0")
        Public ReadOnly Property Places1 As New CommonUnit(Me, "", 1, "#,##0.0", "#,##0.#")
        Public ReadOnly Property Places2 As New CommonUnit(Me, "", 1, "#,##0.00", "#,##0.##")
        Public ReadOnly Property Places3 As New CommonUnit(Me, "", 1, "#,##0.000", "#,##0.###")
        Public ReadOnly Property Places4 As New CommonUnit(Me, "", 1, "#,##0.0000", "#,##0.####")
        Public ReadOnly Property Places5 As New CommonUnit(Me, "", 1, "#,##0.00000", "#,##0.#####")
        Public ReadOnly Property Places6 As New CommonUnit(Me, "", 1, "#,##0.000000", "#,##0.######")
        ''' <summary>
        ''' 12346 shows as 1.235E+4 with the first pattern.
        ''' </summary>
        Public ReadOnly Property Scientific3 As New CommonUnit(Me, "", 1, "0.000E+0", "0.###E+0")
        ''' <summary>
        ''' The Flex patterns use # in both patterns, so trailing zeros are always dropped. With
        ''' Flex3, 2.5 shows as "2.5" either way.
        ''' </summary>
        Public ReadOnly Property Flex0 As New CommonUnit(Me, "", 1, "#,##0", "#,##0")
        Public ReadOnly Property Flex1 As New CommonUnit(Me, "", 1, "#,##0.#", "#,##0.#")
        Public ReadOnly Property Flex2 As New CommonUnit(Me, "", 1, "#,##0.##", "#,##0.##")
        Public ReadOnly Property Flex3 As New CommonUnit(Me, "", 1, "#,##0.###", "#,##0.###")
        Public ReadOnly Property Flex4 As New CommonUnit(Me, "", 1, "#,##0.####", "#,##0.####")
        Public ReadOnly Property Flex5 As New CommonUnit(Me, "", 1, "#,##0.#####", "#,##0.#####")
        ''' <summary>
        ''' An entered percent is divided by 100 on the way in, so 25 % stores 0.25.
        ''' </summary>
        Public ReadOnly Property Percentage As New CommonUnit(Me, "%", 1 / 100, "#,##0.0", "#,##0.#")
        ''' <summary>
        ''' The ± is a literal prefix and there is no group separator, so 1234.5 shows as ±1234.50.
        ''' </summary>
        Public ReadOnly Property PlusOrMinus As New CommonUnit(Me, "", 1, "±0.00", "±0.00")
        Public WriteOnly Property SetDefaultFlex5 As Boolean
            Set
                If Value Then DisplayImperial = Flex5 : DisplayMetric = Flex5
            End Set
        End Property
        Public WriteOnly Property SetDefaultFlex3 As Boolean
            Set
                If Value Then DisplayImperial = Flex3 : DisplayMetric = Flex3
            End Set
        End Property
        Public WriteOnly Property SetDefaultPlaces2 As Boolean
            Set
                If Value Then DisplayImperial = Places2 : DisplayMetric = Places2
            End Set
        End Property
        Public WriteOnly Property SetDefaultPlaces1 As Boolean
            Set
                If Value Then DisplayImperial = Places1 : DisplayMetric = Places1
            End Set
        End Property
        Public WriteOnly Property SetDefaultPlaces3 As Boolean
            Set
                If Value Then DisplayImperial = Places3 : DisplayMetric = Places3
            End Set
        End Property
        Public WriteOnly Property SetDefaultPlaces4 As Boolean
            Set
                If Value Then DisplayImperial = Places4 : DisplayMetric = Places4
            End Set
        End Property
        Public WriteOnly Property SetDefaultPlusOrMinus As Boolean
            Set
                If Value Then DisplayImperial = PlusOrMinus : DisplayMetric = PlusOrMinus
            End Set
        End Property
        Public WriteOnly Property SetDefaultPercentage As Boolean
            Set
                If Value Then DisplayImperial = Percentage : DisplayMetric = Percentage
            End Set
        End Property
        Public WriteOnly Property SetDefaultScientific3 As Boolean
            Set
                If Value Then DisplayImperial = Scientific3 : DisplayMetric = Scientific3
            End Set
        End Property
        ''' <summary>
        ''' Constructor for a measurement
        ''' </summary>
        ''' <param name="parent">Item that creates this entry (Usually Me)</param>
        ''' <param name="Symbol">Variaable Name of Entry</param>
        ''' <param name="Description">Human Readable Description</param>
        ''' <param name="ToolTip">ToolTip Description if I ever get around to putting a ToolTip</param>
        ''' <param name="Sign">Positive, negative, or either</param>
        ''' <param name="parameter">Property name that created this entry</param>
        ''' <remarks>parameter is automatically filled in for the property name that this is created under. If a
        ''' procedure creates a <see cref="Measurement"/> member, (Scratchpad for example, then pass the procedure 
        ''' in the constructor.</remarks>
        Sub New(parent As Object, Symbol As String, Optional Description As String = "", Optional ToolTip As String = Nothing, Optional Sign As Sign = Sign.Signed, <CallerMemberName> Optional parameter As String = Nothing)
            Me.New()
            ValidateParent = ToolTip IsNot Nothing
            ParentUserInput = parent
            SourceBase = parameter
            Me.Sign = Sign
            UIType = If(Sign = Sign.Signed, UITypes.Double, UITypes.DoubleU)
            Me.Parameter = Symbol
            Me.Description = Description
            Me.ToolTip = ToolTip
        End Sub
        Public Sub New()
            MyBase.New
            AllowableTypes.AddRange({Places0, Places1, Places2, Places3, Places4, Places5, PlusOrMinus})
            IsUnit = True
            UnitName = "None"
            ' Places3 is the default for both systems, so a plain Dimensionless shows three
            ' decimals.
            DisplayImperial = Places3
            DisplayMetric = Places3
        End Sub
        Public Class From
            Public Shared Function Places0(value As Double) As Dimensionless
                Dim retVal As New Dimensionless
                retVal.Places0.Value = value
                Return retVal
            End Function
            Public Shared Function Places1(value As Double) As Dimensionless
                Dim retVal As New Dimensionless
                retVal.Places1.Value = value
                Return retVal
            End Function
            Public Shared Function Places2(value As Double) As Dimensionless
                Dim retVal As New Dimensionless
                retVal.Places2.Value = value
                Return retVal
            End Function
            Public Shared Function Places3(value As Double) As Dimensionless
                Dim retVal As New Dimensionless
                retVal.Places3.Value = value
                Return retVal
            End Function
            Public Shared Function Places4(value As Double) As Dimensionless
                Dim retVal As New Dimensionless
                retVal.Places4.Value = value
                Return retVal
            End Function
            Public Shared Function Places5(value As Double) As Dimensionless
                Dim retVal As New Dimensionless
                retVal.Places5.Value = value
                Return retVal
            End Function
            Public Shared Function All(value As Double) As Dimensionless
                Dim retVal As New Dimensionless
                retVal.Places4.Value = value
                Return retVal
            End Function
        End Class
    End Class
    <Serializable> Public Class Elevation
        Inherits Measurement

        ''' <summary>
        ''' Each elevation unit takes two functions instead of a factor. The first turns an entered
        ''' value into native inches and removes the reference offset; the second adds the offset
        ''' back and converts to the display unit. Example: 10 ft with Elev_Adj() returning 2 stores
        ''' 10 * 12 - 2 * 12 = 96.
        ''' </summary>
        Public ReadOnly Property Inches As New CommonUnit(Me, "in", Function(x) SetElevationAdjustment(x * 1), Function(x) GetElevationAdjustment(x) / 1, "#,##0.0000", "#,##0.####")
        ''' <summary>
        ''' Feet and FeetFlex share one conversion. They differ only in the first pattern: fixed
        ''' four places for Feet, trailing zeros dropped for FeetFlex.
        ''' </summary>
        Public ReadOnly Property Feet As New CommonUnit(Me, "ft", Function(x) SetElevationAdjustment(x * 12), Function(x) GetElevationAdjustment(x) / 12, "#,##0.0000", "#,##0.####")
        Public ReadOnly Property FeetFlex As New CommonUnit(Me, "ft", Function(x) SetElevationAdjustment(x * 12), Function(x) GetElevationAdjustment(x) / 12, "#,##0.####", "#,##0.####")
        ''' <summary>
        ''' Miles multiply by 5280 * 12 before the offset, so 1 mi with no adjustment stores 63,360.
        ''' </summary>
        Public ReadOnly Property Miles As New CommonUnit(Me, "mi", Function(x) SetElevationAdjustment(x * 5280 * 12), Function(x) GetElevationAdjustment(x) / 5280 / 12, "#,##0.0000", "#,##0.####")
        ''' <summary>
        ''' Millimeters go in as x * (1 / 25.4) and come back as x / (1 / 25.4). With zero
        ''' adjustment, 254 mm stores 10 and reads back as 254.
        ''' </summary>
        Public ReadOnly Property Millimeters As New CommonUnit(Me, "mm", Function(x) SetElevationAdjustment(x * (1 / 25.4)), Function(x) GetElevationAdjustment(x) / (1 / 25.4), "#,##0.0", "#,##0.#")
        Public ReadOnly Property Centimeters As New CommonUnit(Me, "cm", Function(x) SetElevationAdjustment(x * (1 / 2.54)), Function(x) GetElevationAdjustment(x) / (1 / 2.54), "#,##0.000", "#,##0.###")
        ''' <summary>
        ''' 3.280829131138021 * 12 is about 39.37 inches per meter, so 1 m with zero adjustment
        ''' stores about 39.37.
        ''' </summary>
        Public ReadOnly Property Meters As New CommonUnit(Me, "m", Function(x) SetElevationAdjustment(x * 3.280829131138021 * 12), Function(x) GetElevationAdjustment(x) / 3.280829131138021 / 12, "#,##0.0000", "#,##0.####")
        Public ReadOnly Property MetersFlex As New CommonUnit(Me, "m", Function(x) SetElevationAdjustment(x * 3.280829131138021 * 12), Function(x) GetElevationAdjustment(x) / 3.280829131138021 / 12, "#,##0.####", "#,##0.####")
        ''' <summary>
        ''' The extra 1000 turns kilometers into meters before the inch factor, so 1 km with zero
        ''' adjustment stores about 39,370.
        ''' </summary>
        Public ReadOnly Property Kilometers As New CommonUnit(Me, "km", Function(x) SetElevationAdjustment(x * 1000 * 3.280829131138021 * 12), Function(x) GetElevationAdjustment(x) / 1000 / 3.280829131138021 / 12, "#,##0.0000", "#,##0.####")
        ''' <summary>
        ''' Keys are matched as whole strings. A key not listed leaves DisplayImperial as it was,
        ''' because there is no Case Else.
        ''' </summary>
        Public WriteOnly Property SetDefaultImperial() As String
            Set
                Select Case Value
                    Case "Inches" : DisplayImperial = Inches
                    Case "Feet" : DisplayImperial = Feet
                    Case "Miles" : DisplayImperial = Miles
                    Case "AdjustedInches" : DisplayImperial = UnAdjusted.Inches
                    Case "AdjustedFeet" : DisplayImperial = UnAdjusted.Feet
                    Case "AdjustedMiles" : DisplayImperial = UnAdjusted.Miles
                End Select
            End Set
        End Property
        ''' <summary>
        ''' As with the imperial keys, an unlisted key leaves DisplayMetric unchanged.
        ''' </summary>
        Public WriteOnly Property SetDefaultMetric() As String
            Set
                Select Case Value
                    Case "Millimeters" : DisplayMetric = Millimeters
                    Case "Centimeters" : DisplayMetric = Centimeters
                    Case "Meters" : DisplayMetric = Meters
                    Case "Kilometers" : DisplayMetric = Kilometers
                    Case "AdjustedMillimeters" : DisplayMetric = UnAdjusted.Millimeters
                    Case "AdjustedCentimeters" : DisplayMetric = UnAdjusted.Centimeters
                    Case "AdjustedMeters" : DisplayMetric = UnAdjusted.Meters
                    Case "AdjustedKilometers" : DisplayMetric = UnAdjusted.Kilometers
                End Select
            End Set
        End Property
        ''' <summary>
        ''' Constructor for a measurement
        ''' </summary>
        ''' <param name="parent">Item that creates this entry (Usually Me)</param>
        ''' <param name="Symbol">Variaable Name of Entry</param>
        ''' <param name="Description">Human Readable Description</param>
        ''' <param name="ToolTip">ToolTip Description if I ever get around to putting a ToolTip</param>
        ''' <param name="Sign">Positive, negative, or either</param>
        ''' <param name="parameter">Property name that created this entry</param>
        ''' <remarks>parameter is automatically filled in for the property name that this is created under. If a
        ''' procedure creates a <see cref="Measurement"/> member, (Scratchpad for example, then pass the procedure 
        ''' in the constructor.</remarks>
        Sub New(parent As Object, Symbol As String, Description As String, Optional ToolTip As String = Nothing, Optional Sign As Sign = Sign.Signed, <CallerMemberName> Optional parameter As String = Nothing)
            Me.New()
            ValidateParent = ToolTip IsNot Nothing
            ParentUserInput = parent
            SourceBase = parameter
            Me.Sign = Sign
            UIType = If(Sign = Sign.Signed, UITypes.Double, UITypes.DoubleU)
            Me.Parameter = Symbol
            Me.Description = Description
            Me.ToolTip = ToolTip
        End Sub
        Public WriteOnly Property SetDefaultFeetMeters As Boolean
            Set
                If Value Then DisplayImperial = Feet : DisplayMetric = Meters
            End Set
        End Property
        ''' <summary>
        ''' RefElevs.Elev_Adj() is read on every call. A change to the reference shifts every
        ''' displayed elevation without touching the stored native values. Example: native 0 with
        ''' Elev_Adj() returning 100 reads back as 1200 inches, which is 100 ft.
        ''' </summary>
        Public Function GetElevationAdjustment(nativeElevation As Double) As Double
            Return nativeElevation + RefElevs.Elev_Adj() * 12
        End Function
        ''' <summary>
        ''' Exact inverse of GetElevationAdjustment. The two must stay opposites, or a value entered
        ''' and read back drifts by the offset: with Elev_Adj() of 100, entering 50 ft stores 600 -
        ''' 1200 = -600 and reads back as 50 ft.
        ''' </summary>
        Public Function SetElevationAdjustment(adjustedElevation As Double) As Double
            Return adjustedElevation - RefElevs.Elev_Adj() * 12
        End Function
        Public Sub New()
            MyBase.New
            AllowableTypes.AddRange({Inches, Feet, Miles, Millimeters, Centimeters, Meters, Kilometers})
            IsUnit = True
            UnitName = "Elevation"
            ' Defaults are feet and meters, not the native inches.
            DisplayImperial = Feet
            DisplayMetric = Meters
        End Sub
        Public Class [From]
            ''' <summary>
            ''' These helpers set the value through the offset-aware units, so the reference
            ''' adjustment is subtracted when the entry is built.
            ''' </summary>
            Public Shared Function Inches(value As Double) As Elevation
                Dim retVal As New Elevation
                retVal.Inches.Value = value
                Return retVal
            End Function
            Public Shared Function Feet(value As Double) As Elevation
                Dim retVal As New Elevation
                retVal.Feet.value = value
                Return retVal
            End Function
            Public Shared Function Miles(value As Double) As Elevation
                Dim retVal As New Elevation
                retVal.Miles.value = value
                Return retVal
            End Function
            Public Shared Function Millimeters(value As Double) As Elevation
                Dim retVal As New Elevation
                retVal.Millimeters.value = value
                Return retVal
            End Function
            Public Shared Function Centimeters(value As Double) As Elevation
                Dim retVal As New Elevation
                retVal.Centimeters.value = value
                Return retVal
            End Function
            Public Shared Function Meters(value As Double) As Elevation
                Dim retVal As New Elevation
                retVal.Meters.value = value
                Return retVal
            End Function
            Public Shared Function Kilometers(value As Double) As Elevation
                Dim retVal As New Elevation
                retVal.Kilometers.value = value
                Return retVal
            End Function
            Public Class Adjusted
                ''' <summary>
                ''' These helpers set the value through the UnAdjusted units, so no reference offset
                ''' is applied to the stored value.
                ''' </summary>
                Public Shared Function Inches(value As Double) As Elevation
                    Dim retVal As New Elevation
                    retVal.UnAdjusted.Inches.Value = value
                    Return retVal
                End Function
                Public Shared Function Feet(value As Double) As Elevation
                    Dim retVal As New Elevation
                    retVal.UnAdjusted.Feet.value = value
                    Return retVal
                End Function
                Public Shared Function Miles(value As Double) As Elevation
                    Dim retVal As New Elevation
                    retVal.UnAdjusted.Miles.value = value
                    Return retVal
                End Function
                Public Shared Function Millimeters(value As Double) As Elevation
                    Dim retVal As New Elevation
                    retVal.UnAdjusted.Millimeters.value = value
                    Return retVal
                End Function
                Public Shared Function Centimeters(value As Double) As Elevation
                    Dim retVal As New Elevation
                    retVal.UnAdjusted.Centimeters.value = value
                    Return retVal
                End Function
                Public Shared Function Meters(value As Double) As Elevation
                    Dim retVal As New Elevation
                    retVal.UnAdjusted.Meters.value = value
                    Return retVal
                End Function
                Public Shared Function Kilometers(value As Double) As Elevation
                    Dim retVal As New Elevation
                    retVal.UnAdjusted.Kilometers.value = value
                    Return retVal
                End Function
            End Class
        End Class
        ''' <summary>
        ''' Elevation units that apply no reference offset. Each is a plain factor to native inches,
        ''' so 10 ft stores 120 whatever RefElevs.Elev_Adj() returns.
        ''' </summary>
        <Serializable> Public Class ClsUnAdjusted
            Public ReadOnly Property Inches As New CommonUnit(_unitParent, "in", 1, "#,##0.0000", "#,##0.####")
            Public ReadOnly Property Feet As New CommonUnit(_unitParent, "ft", 12, "#,##0.0000", "#,##0.####")
            Public ReadOnly Property FeetFlex As New CommonUnit(_unitParent, "ft", 12, "#,##0.####", "#,##0.####")
            Public ReadOnly Property Miles As New CommonUnit(_unitParent, "mi", 5280 * 12, "#,##0.0000", "#,##0.####")
            Public ReadOnly Property Millimeters As New CommonUnit(_unitParent, "mm", 1 / 25.4, "#,##0.0", "#,##0.#")
            Public ReadOnly Property Centimeters As New CommonUnit(_unitParent, "cm", 1 / 2.54, "#,##0.000", "#,##0.###")
            Public ReadOnly Property Meters As New CommonUnit(_unitParent, "m", 3.280829131138021 * 12, "#,##0.0000", "#,##0.####")
            Public ReadOnly Property MetersFlex As New CommonUnit(_unitParent, "m", 3.280829131138021 * 12, "#,##0.####", "#,##0.####")
            Public ReadOnly Property Kilometers As New CommonUnit(_unitParent, "km", 1000 * 3.280829131138021 * 12, "#,##0.0000", "#,##0.####")
            ''' <summary>
            ''' Visual Basic runs property initializers before the rest of the constructor body, so
            ''' this field is still Nothing when the CommonUnit properties above are built. Every
            ''' unit here therefore starts with no parent, and the constructor below has to attach
            ''' one.
            ''' </summary>
            Dim _unitParent As Elevation
            Public Function GetElevationAdjustment(nativeElevation As Double) As Double
                Return nativeElevation + RefElevs.Elev_Adj() * 12
            End Function
            Public Function SetElevationAdjustment(adjustedElevation As Double) As Double
                Return adjustedElevation - RefElevs.Elev_Adj() * 12
            End Function
            ''' <summary>
            ''' Every unit declared in this class must get a ParentUnit line here. A unit added
            ''' above without one keeps the Nothing parent it got from its initializer.
            ''' </summary>
            Sub New(unitParent As Elevation)
                _unitParent = unitParent
                Inches.ParentUnit = unitParent
                Feet.ParentUnit = unitParent
                FeetFlex.ParentUnit = unitParent
                Miles.ParentUnit = unitParent
                Millimeters.ParentUnit = unitParent
                Centimeters.ParentUnit = unitParent
                Meters.ParentUnit = unitParent
                MetersFlex.ParentUnit = unitParent
                Kilometers.ParentUnit = unitParent
            End Sub
        End Class

        ''' <summary>
        ''' Passing Me ties the offset-free units to this Elevation entry, the same way the
        ''' offset-aware units above are tied to it.
        ''' </summary>
        Public ReadOnly Property UnAdjusted As New ClsUnAdjusted(Me)
    End Class
    ''' <summary>
    ''' Native unit lb.
    ''' </summary>
    <Serializable> Public Class Force
        Inherits Measurement
        Public ReadOnly Property Pounds As New CommonUnit(Me, "lb", 1, "#,##0", "#,##0")
        ''' <summary>
        ''' 2.5 Kip stores 2500 lb.
        ''' </summary>
        Public ReadOnly Property Kips As New CommonUnit(Me, "Kip", 1000, "#,##0.00", "#,##0.##")
        ''' <summary>
        ''' Same factor as Kips. Only the label and the three places differ.
        ''' </summary>
        Public ReadOnly Property KipsInPerIn As New CommonUnit(Me, "Kip•in/in", 1000, "#,##0.000", "#,##0.###")
        ''' <summary>
        ''' 1000 N stores about 224.8 lb.
        ''' </summary>
        Public ReadOnly Property Newtons As New CommonUnit(Me, "N", 0.22480851934364907, "#,##0", "#,##0")
        ''' <summary>
        ''' 1 kN stores about 224.8 lb.
        ''' </summary>
        Public ReadOnly Property Kilonewtons As New CommonUnit(Me, "kN", 224.80851934364907, "#,##0.00", "#,##0.##")
        ''' <summary>
        ''' Same factor as Kilonewtons. Only the label and places differ.
        ''' </summary>
        Public ReadOnly Property KilonewtonsMMPerMM As New CommonUnit(Me, "kN•mm/mm", 224.80851934364907, "#,##0.000", "#,##0.###")
        Public WriteOnly Property SetDefaultImperial() As String
            Set
                Select Case Value
                    Case "Pounds" : DisplayImperial = Pounds
                    Case "Kips" : DisplayImperial = Kips
                End Select
            End Set
        End Property
        Public WriteOnly Property SetDefaultMetric() As String
            Set
                Select Case Value
                    Case "Newtons" : DisplayMetric = Newtons
                    Case "Kilonewtons" : DisplayMetric = Kilonewtons
                End Select
            End Set
        End Property
        Public WriteOnly Property SetDefaultKipKN As Boolean
            Set
                If Value Then DisplayImperial = Kips : DisplayMetric = Kilonewtons
            End Set
        End Property
        Public WriteOnly Property SetDefaultKipInPerInKNMMPerMM As Boolean
            Set
                If Value Then DisplayImperial = KipsInPerIn : DisplayMetric = KilonewtonsMMPerMM
            End Set
        End Property
        ''' <summary>
        ''' Constructor for a measurement
        ''' </summary>
        ''' <param name="parent">Item that creates this entry (Usually Me)</param>
        ''' <param name="Symbol">Variaable Name of Entry</param>
        ''' <param name="Description">Human Readable Description</param>
        ''' <param name="ToolTip">ToolTip Description if I ever get around to putting a ToolTip</param>
        ''' <param name="Sign">Positive, negative, or either</param>
        ''' <param name="parameter">Property name that created this entry</param>
        ''' <remarks>parameter is automatically filled in for the property name that this is created under. If a
        ''' procedure creates a <see cref="Measurement"/> member, (Scratchpad for example, then pass the procedure 
        ''' in the constructor.</remarks>
        Sub New(parent As Object, Symbol As String, Optional Description As String = "", Optional ToolTip As String = Nothing, Optional Sign As Sign = Sign.Signed, <CallerMemberName> Optional parameter As String = Nothing)
            Me.New()
            ValidateParent = ToolTip IsNot Nothing
            ParentUserInput = parent
            SourceBase = parameter
            Me.Sign = Sign
            UIType = If(Sign = Sign.Signed, UITypes.Double, UITypes.DoubleU)
            Me.Parameter = Symbol
            Me.Description = Description
            Me.ToolTip = ToolTip
        End Sub
        Public Sub New()
            MyBase.new
            AllowableTypes.AddRange({Pounds, Kips, Newtons, Kilonewtons})
            IsUnit = True
            UnitName = "Force"
            DisplayImperial = Pounds
            DisplayMetric = Newtons
        End Sub
        Public Class From
            Public Shared Function Pounds(value As Double) As Force
                Dim retVal As New Force
                retVal.Pounds.Value = value
                Return retVal
            End Function
            Public Shared Function Kips(value As Double) As Force
                Dim retVal As New Force
                retVal.Kips.value = value
                Return retVal
            End Function

            Public Shared Function Newtons(value As Double) As Force
                Dim retVal As New Force
                retVal.Newtons.value = value
                Return retVal
            End Function
            Public Shared Function Kilonewtons(value As Double) As Force
                Dim retVal As New Force
                retVal.Kilonewtons.value = value
                Return retVal
            End Function
        End Class
    End Class
    ''' <summary>
    ''' Native unit lb/in³.
    ''' </summary>
    <Serializable> Public Class ForcePerVolume
        Inherits Measurement
        ''' <summary>
        ''' Pound Per Cubic Inch.
        ''' </summary>
        ''' <remarks></remarks>
        Public ReadOnly Property PoundPerCubicInches As New CommonUnit(Me, Html.Superscript("lb/in", "3"), 1, "#,##0.00", "#,##0.##")
        ''' <summary>
        ''' kips Per Cubic Inch.
        ''' </summary>
        ''' <remarks></remarks>
        Public ReadOnly Property KipPerCubicInches As New CommonUnit(Me, Html.Superscript("kip/in", "3"), 1 * 1000, "#,##0.0000", "#,##0.####")
        ''' <summary>
        ''' 1 unit of this entry stores about 3.684 lb/in³.
        ''' </summary>
        Public ReadOnly Property NewtonPerCubicCentimeters As New CommonUnit(Me, Html.Superscript("N/cm", "3"), 3.683951594229616, "#,##0.00", "#,##0.##")
        ''' <summary>
        ''' kN per Cubic Centimeters.
        ''' </summary>
        Public ReadOnly Property KiloNewtonPerCubicCentimeters As New CommonUnit(Me, Html.Superscript("KN/cm", "3"), 3683.951594229616, "#,##0.0000", "#,##0.####")
        ''' <summary>
        ''' The parameterless constructor is the only one here that fills AllowableTypes.
        ''' </summary>
        Sub New()
            MyBase.new
            AllowableTypes.AddRange({PoundPerCubicInches, NewtonPerCubicCentimeters})
            IsUnit = True
            UnitName = "MomOfInertia"
            DisplayImperial = PoundPerCubicInches
            DisplayMetric = NewtonPerCubicCentimeters
        End Sub
        ''' <summary>
        ''' Constructor for a measurement
        ''' </summary>
        ''' <param name="_Source">Item that creates this entry (Usually Me)</param>
        ''' <param name="_Parameter">Variaable Name of Entry</param>
        ''' <param name="_Description">Human Readable Description</param>
        ''' <param name="memberName">Property name that created this entry</param>
        ''' <remarks>memberName is automatically filled in for the property name that this is created under. If a
        ''' procedure creates a <see cref="Measurement"/> member, (Scratchpad for example, then pass the procedure 
        ''' in the constructor.</remarks>
        Sub New(_Source As Object, _Parameter As String, _Description As String, <CallerMemberName> Optional memberName As String = Nothing)
            ' Sets up the display units itself instead of chaining to New(). A unit setting added
            ' to New() must be repeated here and in the next constructor.
            MyBase.new
            IsUnit = True
            UnitName = "MomOfInertia"
            DisplayImperial = PoundPerCubicInches
            DisplayMetric = NewtonPerCubicCentimeters
            SourceBase = memberName
            UIType = UITypes.Double
            [Parameter] = _Parameter
            Description = _Description
            ParentUserInput = _Source
        End Sub
        ''' <summary>
        ''' Constructor for a measurement
        ''' </summary>
        ''' <param name="_source">Item that creates this entry (Usually Me)</param>
        ''' <param name="_uiType">The Type of Entry</param>
        ''' <param name="_Parameter">Variaable Name of Entry</param>
        ''' <param name="_Description">Human Readable Description</param>
        ''' <param name="_toolTip">ToolTip Description if I ever get around to putting a ToolTip</param>
        ''' <param name="memberName">Property name that created this entry</param>
        ''' <remarks>memberName is automatically filled in for the property name that this is created under. If a
        ''' procedure creates a <see cref="Measurement"/> member, (Scratchpad for example, then pass the procedure 
        ''' in the constructor.</remarks>
        Sub New(_source As IUserInput, _uiType As UITypes, _Parameter As String, _Description As String, _toolTip As String, <CallerMemberName> Optional memberName As String = Nothing)
            MyBase.new
            IsUnit = True
            ' Always validates the parent, whatever tooltip is passed, unlike the other entries
            ' where validation depends on the tooltip.
            ValidateParent = True
            UnitName = "MomOfInertia"
            DisplayImperial = PoundPerCubicInches
            DisplayMetric = NewtonPerCubicCentimeters
            SourceBase = memberName
            UIType = _uiType
            [Parameter] = _Parameter
            Description = _Description
            ToolTip = _toolTip
            ParentUserInput = _source
        End Sub
        Public WriteOnly Property SetDefaultImperial As String
            Set
                ' The passed string is not read. Any value resets the imperial display to lb/in³.
                DisplayImperial = PoundPerCubicInches
            End Set
        End Property
        Public WriteOnly Property SetDefaultMetric As String
            Set
                ' The passed string is not read. Any value resets the metric display to the
                ' per-cubic-centimeter unit.
                DisplayMetric = NewtonPerCubicCentimeters
            End Set
        End Property
        Public WriteOnly Property SetDefaultKipKN As Boolean
            Set
                If Value Then DisplayImperial = KipPerCubicInches : DisplayMetric = KiloNewtonPerCubicCentimeters
            End Set
        End Property
        Public Class From
            Public Shared Function PoundPerCubicInches(value As Double) As ForcePerVolume
                Dim retVal As New ForcePerVolume
                retVal.PoundPerCubicInches.Value = value
                Return retVal
            End Function
            Public Shared Function NewtonPerCubicCentimeters(value As Double) As ForcePerVolume
                Dim retVal As New ForcePerVolume
                retVal.NewtonPerCubicCentimeters.Value = value
                Return retVal
            End Function
        End Class
    End Class
    ''' <summary>
    ''' Native unit in⁶.
    ''' </summary>
    <Serializable> Public Class LengthToSixth
        Inherits Measurement

        Public ReadOnly Property InchesToSixth As New CommonUnit(Me, Html.Superscript("in", "6"), 1, "#,##0.0", "#,##0.#")
        ''' <summary>
        ''' 1 in⁶ equals 2.54^6, about 268.5 cm⁶, so 268.5 cm⁶ stores about 1.
        ''' </summary>
        Public ReadOnly Property CentimetersToSixth As New CommonUnit(Me, Html.Superscript("cm", "6"), (1 / 2.54) ^ 6, "#,##0.0", "#,##0.#")
        Public WriteOnly Property SetDefaultImperial() As String
            Set
                ' The passed string is not read. Any value resets the imperial display to in⁶.
                DisplayImperial = InchesToSixth
            End Set
        End Property
        Public WriteOnly Property SetDefaultMetric() As String
            Set
                ' The passed string is not read. Any value resets the metric display to cm⁶.
                DisplayMetric = CentimetersToSixth
            End Set
        End Property
        Public Sub New()
            MyBase.new
            AllowableTypes.AddRange({InchesToSixth, CentimetersToSixth})
            IsUnit = True
            UnitName = "MomOfInertia"
            DisplayImperial = InchesToSixth
            DisplayMetric = CentimetersToSixth
        End Sub
        ''' <summary>
        ''' Constructor for a measurement
        ''' </summary>
        ''' <param name="_Source">Item that creates this entry (Usually Me)</param>
        ''' <param name="_Parameter">Variaable Name of Entry</param>
        ''' <param name="_Description">Human Readable Description</param>
        ''' <param name="memberName">Property name that created this entry</param>
        ''' <remarks>memberName is automatically filled in for the property name that this is created under. If a
        ''' procedure creates a <see cref="Measurement"/> member, (Scratchpad for example, then pass the procedure 
        ''' in the constructor.</remarks>
        Sub New(_Source As Object, _Parameter As String, _Description As String, <CallerMemberName> Optional memberName As String = Nothing)
            ' Sets up the display units itself instead of chaining to New(). A unit setting added
            ' to New() must be repeated here and in the next constructor.
            MyBase.new
            IsUnit = True
            UnitName = "MomOfInertia"
            DisplayImperial = InchesToSixth
            DisplayMetric = CentimetersToSixth
            SourceBase = memberName
            UIType = UITypes.Double
            [Parameter] = _Parameter
            Description = _Description
            ParentUserInput = _Source
        End Sub
        ''' <summary>
        ''' Constructor for a measurement
        ''' </summary>
        ''' <param name="_source">Item that creates this entry (Usually Me)</param>
        ''' <param name="_uiType">The Type of Entry</param>
        ''' <param name="_Parameter">Variaable Name of Entry</param>
        ''' <param name="_Description">Human Readable Description</param>
        ''' <param name="_toolTip">ToolTip Description if I ever get around to putting a ToolTip</param>
        ''' <param name="memberName">Property name that created this entry</param>
        ''' <remarks>memberName is automatically filled in for the property name that this is created under. If a
        ''' procedure creates a <see cref="Measurement"/> member, (Scratchpad for example, then pass the procedure 
        ''' in the constructor.</remarks>
        Sub New(_source As IUserInput, _uiType As UITypes, _Parameter As String, _Description As String, _toolTip As String, <CallerMemberName> Optional memberName As String = Nothing)
            MyBase.new
            IsUnit = True
            ' Always validates the parent, whatever tooltip is passed.
            ValidateParent = True
            UnitName = "MomOfInertia"
            DisplayImperial = InchesToSixth
            DisplayMetric = CentimetersToSixth
            SourceBase = memberName
            UIType = _uiType
            [Parameter] = _Parameter
            Description = _Description
            ToolTip = _toolTip
            ParentUserInput = _source
        End Sub
        Public Class From
            Public Shared Function InchesToSixth(value As Double) As LengthToSixth
                Dim retVal As New LengthToSixth
                retVal.InchesToSixth.Value = value
                Return retVal
            End Function
            Public Shared Function CentimetersToSixth(value As Double) As LengthToSixth
                Dim retVal As New LengthToSixth
                retVal.CentimetersToSixth.Value = value
                Return retVal
            End Function
        End Class
    End Class
    ''' <summary>
    ''' Whole-number entry with one unit, All, for both systems.
    ''' </summary>
    <Serializable> Public Class [Integer]
        Inherits Measurement

        ''' <summary>
        ''' Neither pattern has decimals, so 1234.6 displays as 1,235 through .NET rounding.
        ''' </summary>
        Public ReadOnly Property All As New CommonUnit(Me, "", 1, "#,##0", "#,##0")
        ''' <summary>
        ''' Constructor for a measurement
        ''' </summary>
        ''' <param name="parent">Item that creates this entry (Usually Me)</param>
        ''' <param name="Symbol">Variaable Name of Entry</param>
        ''' <param name="Description">Human Readable Description</param>
        ''' <param name="ToolTip">ToolTip Description if I ever get around to putting a ToolTip</param>
        ''' <param name="Sign">Positive, negative, or either</param>
        ''' <param name="parameter">Property name that created this entry</param>
        ''' <remarks>parameter is automatically filled in for the property name that this is created under. If a
        ''' procedure creates a <see cref="Measurement"/> member, (Scratchpad for example, then pass the procedure 
        ''' in the constructor.</remarks>
        Sub New(parent As Object, Symbol As String, Description As String, Optional ToolTip As String = Nothing, Optional Sign As Sign = Sign.Signed, <CallerMemberName> Optional parameter As String = Nothing)
            Me.New()
            ValidateParent = ToolTip IsNot Nothing
            ParentUserInput = parent
            SourceBase = parameter
            Me.Sign = Sign
            ' The same sign rule as the double entries, but with integer inputs: Int for Signed,
            ' IntU for anything else.
            UIType = If(Sign = Sign.Signed, UITypes.Int, UITypes.IntU)
            Me.Parameter = Symbol
            Me.Description = Description
            Me.ToolTip = ToolTip
        End Sub
        Public Sub New()
            MyBase.new
            AllowableTypes.AddRange({All})
            IsUnit = True
            UnitName = "Integer"
            DisplayImperial = All
            DisplayMetric = All
        End Sub
        Public Class From
            Public Shared Function All(value As Double) As [Integer]
                Dim retVal As New [Integer]
                retVal.All.Value = value
                Return retVal
            End Function
        End Class
    End Class
    ''' <summary>
    ''' Native unit inches.
    ''' </summary>
    <Serializable> Public Class Length
        Inherits Measurement

        Public ReadOnly Property Inches As New CommonUnit(Me, "in", 1, "#,##0.0000", "#,##0.####")
        Public ReadOnly Property Feet As New CommonUnit(Me, "ft", 12, "#,##0.0000", "#,##0.####")
        Public ReadOnly Property FeetFlex As New CommonUnit(Me, "ft", 12, "#,##0.####", "#,##0.####")
        ''' <summary>
        ''' 1 mi stores 63,360 in.
        ''' </summary>
        Public ReadOnly Property Miles As New CommonUnit(Me, "mi", 5280 * 12, "#,##0.0000", "#,##0.####")
        ''' <summary>
        ''' Uses the Feet factor with an ft²/ft label, so 1 ft²/ft stores 12.
        ''' </summary>
        Public ReadOnly Property WindAreaFeet As New CommonUnit(Me, $"ft{Superscript("2")}/ft", 12, "#,##0.0000", "#,##0.####")
        ''' <summary>
        ''' 25.4 mm stores 1 in.
        ''' </summary>
        Public ReadOnly Property Millimeters As New CommonUnit(Me, "mm", 1 / 25.4, "#,##0.000", "#,##0.###")
        ''' <summary>
        ''' 2.54 cm stores 1 in.
        ''' </summary>
        Public ReadOnly Property Centimeters As New CommonUnit(Me, "cm", 1 / 2.54, "#,##0.000", "#,##0.###")
        ''' <summary>
        ''' 1 m stores about 39.37 in.
        ''' </summary>
        Public ReadOnly Property Meters As New CommonUnit(Me, "m", 3.280829131138021 * 12, "#,##0.0000", "#,##0.####")
        ''' <summary>
        ''' Same factor as Meters. Both patterns drop trailing zeros.
        ''' </summary>
        Public ReadOnly Property MetersFlex As New CommonUnit(Me, "m", 3.280829131138021 * 12, "#,##0.####", "#,##0.####")
        ''' <summary>
        ''' 1 km stores about 39,370 in.
        ''' </summary>
        Public ReadOnly Property Kilometers As New CommonUnit(Me, "km", 1000 * 3.280829131138021 * 12, "#,##0.0000", "#,##0.####")
        ''' <summary>
        ''' Wind Area that has a direction, and length being the new unit
        ''' so
        ''' For ft.wind to LBS = 
        ''' </summary>
        ''' <remarks>So if 1 unit length. has a direction being Ft 
        ''' And if unit length has a cross section of 1 ft^2 then 
        ''' Then 1 Ft^3*Pcf = LBS</remarks>
        Public ReadOnly Property WindAreaMeters As New CommonUnit(Me, $"m{Superscript("2")}/m", 39.36994957365626, "#,##0.0000", "#,##0.####")
        Public WriteOnly Property SetDefaultImperial() As String
            Set
                Select Case Value
                    Case "Inches" : DisplayImperial = Inches
                    Case "Feet" : DisplayImperial = Feet
                    Case "Miles" : DisplayImperial = Miles
                    Case "WindAreaFeet" : DisplayImperial = WindAreaFeet
                End Select
            End Set
        End Property
        Public WriteOnly Property SetDefaultMetric() As String
            Set
                Select Case Value
                    Case "Millimeters" : DisplayMetric = Millimeters
                    Case "Centimeters" : DisplayMetric = Centimeters
                    Case "Meters" : DisplayMetric = Meters
                    Case "Kilometers" : DisplayMetric = Kilometers
                    Case "WindAreaMeters" : DisplayMetric = WindAreaMeters
                End Select
            End Set
        End Property
        Public WriteOnly Property SetDefaultFeetMeters As Boolean
            Set
                If Value Then DisplayImperial = Feet : DisplayMetric = Meters
            End Set
        End Property
        Public WriteOnly Property SetDefaultMilesKilometers As Boolean
            Set
                If Value Then DisplayImperial = Miles : DisplayMetric = Kilometers
            End Set
        End Property
        Public WriteOnly Property SetDefaultFeetMetersFlex As Boolean
            Set
                If Value Then DisplayImperial = FeetFlex : DisplayMetric = MetersFlex
            End Set
        End Property
        ''' <summary>
        ''' Constructor for a measurement
        ''' </summary>
        ''' <param name="parent">Item that creates this entry (Usually Me)</param>
        ''' <param name="Symbol">Variaable Name of Entry</param>
        ''' <param name="Description">Human Readable Description</param>
        ''' <param name="ToolTip">ToolTip Description if I ever get around to putting a ToolTip</param>
        ''' <param name="Sign">Positive, negative, or either</param>
        ''' <param name="parameter">Property name that created this entry</param>
        ''' <remarks>parameter is automatically filled in for the property name that this is created under. If a
        ''' procedure creates a <see cref="Measurement"/> member, (Scratchpad for example, then pass the procedure 
        ''' in the constructor.</remarks>
        Sub New(parent As Object, Symbol As String, Optional Description As String = "", Optional ToolTip As String = Nothing, Optional Sign As Sign = Sign.Signed, <CallerMemberName> Optional parameter As String = Nothing)
            Me.New()
            ValidateParent = ToolTip IsNot Nothing
            ParentUserInput = parent
            SourceBase = parameter
            Me.Sign = Sign
            UIType = If(Sign = Sign.Signed, UITypes.Double, UITypes.DoubleU)
            Me.Parameter = Symbol
            Me.Description = Description
            Me.ToolTip = ToolTip
        End Sub
        Public Sub New()
            MyBase.new
            AllowableTypes.AddRange({Inches, Feet, Miles, Millimeters, Centimeters, Meters, Kilometers, WindAreaFeet, WindAreaMeters})
            IsUnit = True
            UnitName = "Length"
            DisplayImperial = Inches
            ' Defaults are inches and millimeters. SetDefaultFeetMeters and the other Boolean
            ' setters switch both slots together.
            DisplayMetric = Millimeters
        End Sub
        Public Class From
            Public Shared Function Inches(value As Double) As Length
                Dim retVal As New Length
                retVal.Inches.Value = value
                Return retVal
            End Function
            Public Shared Function Feet(value As Double) As Length
                Dim retVal As New Length
                retVal.Feet.Value = value
                Return retVal
            End Function
            Public Shared Function Miles(value As Double) As Length
                Dim retVal As New Length
                retVal.Miles.Value = value
                Return retVal
            End Function
            Public Shared Function Millimeters(value As Double) As Length
                Dim retVal As New Length
                retVal.Millimeters.Value = value
                Return retVal
            End Function
            Public Shared Function Centimeters(value As Double) As Length
                Dim retVal As New Length
                retVal.Centimeters.Value = value
                Return retVal
            End Function
            Public Shared Function Meters(value As Double) As Length
                Dim retVal As New Length
                retVal.Meters.Value = value
                Return retVal
            End Function
            Public Shared Function Kilometers(value As Double) As Length
                Dim retVal As New Length
                retVal.Kilometers.Value = value
                Return retVal
            End Function
            Public Shared Function WindAreaFeet(value As Double) As Length
                Dim retVal As New Length
                retVal.WindAreaFeet.Value = value
                Return retVal
            End Function
            Public Shared Function WindAreaMeters(value As Double) As Length
                Dim retVal As New Length
                retVal.WindAreaMeters.Value = value
                Return retVal
            End Function
        End Class
    End Class
    ''' <summary>
    ''' Native unit lb•ft.
    ''' </summary>
    <Serializable> Public Class Moment
        Inherits Measurement
        ''' <summary>
        ''' The native unit shown with no decimals.
        ''' </summary>
        Public ReadOnly Property PoundFoot As New CommonUnit(Me, "lb•ft", 1, "#,##0", "#,##0")
        ''' <summary>
        ''' 1 Kip•in is 1000/12 lb•ft, so 12 Kip•in stores about 1000.
        ''' </summary>
        Public ReadOnly Property KipInch As New CommonUnit(Me, "Kip•in", 83.3333, "#,##0.00", "#,##0.##")
        ''' <summary>
        ''' Kip Inch  Places 1 (100.0)
        ''' </summary>
        Public ReadOnly Property KipInchPlace1 As New CommonUnit(Me, "Kip•in", 83.3333, "#,##0.0", "#,##0.#")
        Public ReadOnly Property KipInchPlace0 As New CommonUnit(Me, "Kip•in", 83.3333, "#,##0", "#,##0")

        ''' <summary>
        ''' 1 Kip•ft stores 1000 lb•ft.
        ''' </summary>
        Public ReadOnly Property KipFoot As New CommonUnit(Me, "Kip•ft", 1000, "#,##0.00", "#,##0.##")
        ''' <summary>
        ''' 12 lb•in stores about 1 lb•ft.
        ''' </summary>
        Public ReadOnly Property PoundInch As New CommonUnit(Me, "lb•in", 0.0833333, "#,##0.00", "#,##0.##")
        ''' <summary>
        ''' 1 N•m stores about 0.7376 lb•ft.
        ''' </summary>
        Public ReadOnly Property NewtonMeter As New CommonUnit(Me, "N•m", 0.7375583391906492, "#,##0", "#,##0")
        Public ReadOnly Property NewtonCentimeter As New CommonUnit(Me, "N•cm", 0.007375583391906492, "#,##0.00", "#,##0.##")
        ''' <summary>
        ''' 1 kN•m stores about 737.6 lb•ft.
        ''' </summary>
        Public ReadOnly Property KiloNewtonMeter As New CommonUnit(Me, "kN•m", 737.5583391906492, "#,##0.00", "#,##0.##")
        ''' <summary>
        ''' 100 kN•cm stores the same as 1 kN•m, about 737.6 lb•ft.
        ''' </summary>
        Public ReadOnly Property KiloNewtonCentimeter As New CommonUnit(Me, "kN•cm", 7.375583391906493, "#,##0.00", "#,##0.##")
        ''' <summary>
        ''' Kilo Newton Centimeter, Places 1 (100.0)
        ''' </summary>
        ''' <remarks></remarks>
        Public ReadOnly Property KiloNewtonCentimeterPlace1 As New CommonUnit(Me, "kN•cm", 7.375583391906493, "#,##0.0", "#,##0.#")
        ''' <summary>
        ''' Kilo Newton Centimeter, Places 0 (100)
        ''' </summary>
        Public ReadOnly Property KiloNewtonCentimeterPlace0 As New CommonUnit(Me, "kN•cm", 7.375583391906493, "#,##0", "#,##0")

        Public WriteOnly Property SetDefaultImperial() As String
            Set
                ' Keys here are member names such as "KipInch". Labels like "Kip•in" match
                ' nothing.
                Select Case Value
                    Case "PoundFoot" : DisplayImperial = PoundFoot
                    Case "PoundInch" : DisplayImperial = PoundInch
                    Case "KipInch" : DisplayImperial = KipInch
                    Case "KipFoot" : DisplayImperial = KipFoot
                End Select
            End Set
        End Property
        Public WriteOnly Property SetDefaultMetric() As String
            Set
                Select Case Value
                    Case "NewtonMeter" : DisplayMetric = NewtonMeter
                    Case "NewtonCentimeter" : DisplayMetric = NewtonCentimeter
                    Case "KiloNewtonMeter" : DisplayMetric = KiloNewtonMeter
                    Case "KiloNewtonCentimeter" : DisplayMetric = KiloNewtonCentimeter
                End Select
            End Set
        End Property
        Public WriteOnly Property SetDefaultKipFt_KNm As Boolean
            Set
                If Value Then DisplayImperial = KipFoot : DisplayMetric = KiloNewtonMeter
            End Set
        End Property
        Public WriteOnly Property SetDefaultKipIn_KNcm As Boolean
            Set
                If Value Then DisplayImperial = KipInch : DisplayMetric = KiloNewtonCentimeter
            End Set
        End Property
        Public WriteOnly Property SetDefaultKipIn_KNcmPlace1 As Boolean
            Set
                If Value Then DisplayImperial = KipInchPlace1 : DisplayMetric = KiloNewtonCentimeterPlace1
            End Set
        End Property
        Public WriteOnly Property SetDefaultKipIn_KNcmPlace0 As Boolean
            Set
                If Value Then DisplayImperial = KipInchPlace0 : DisplayMetric = KiloNewtonCentimeterPlace0
            End Set
        End Property
        Public Sub New()
            MyBase.New
            AllowableTypes.AddRange({PoundFoot, KipInch, KipFoot, PoundInch, NewtonMeter, KiloNewtonMeter, NewtonCentimeter, KiloNewtonCentimeter})
            IsUnit = True
            UnitName = "Moment"
            DisplayImperial = PoundFoot
            DisplayMetric = NewtonMeter
        End Sub
        ''' <summary>
        ''' Constructor for a measurement
        ''' </summary>
        ''' <param name="parent">Item that creates this entry (Usually Me)</param>
        ''' <param name="Symbol">Variaable Name of Entry</param>
        ''' <param name="Description">Human Readable Description</param>
        ''' <param name="ToolTip">ToolTip Description if I ever get around to putting a ToolTip</param>
        ''' <param name="Sign">Positive, negative, or either</param>
        ''' <param name="parameter">Property name that created this entry</param>
        ''' <remarks>parameter is automatically filled in for the property name that this is created under. If a
        ''' procedure creates a <see cref="Measurement"/> member, (Scratchpad for example, then pass the procedure 
        ''' in the constructor.</remarks>
        Sub New(parent As Object, Symbol As String, Description As String, Optional ToolTip As String = Nothing, Optional Sign As Sign = Sign.Signed, <CallerMemberName> Optional parameter As String = Nothing)
            Me.New()
            ValidateParent = ToolTip IsNot Nothing
            ParentUserInput = parent
            SourceBase = parameter
            Me.Sign = Sign
            UIType = If(Sign = Sign.Signed, UITypes.Double, UITypes.DoubleU)
            Me.Parameter = Symbol
            Me.Description = Description
            Me.ToolTip = ToolTip
        End Sub
        Public Class From
            Public Shared Function PoundInch(value As Double) As Moment
                Dim retval As New Moment
                retval.PoundInch.Value = value
                Return retval
            End Function
            Public Shared Function PoundFoot(value As Double) As Moment
                Dim retval As New Moment
                retval.PoundFoot.Value = value
                Return retval
            End Function
            Public Shared Function KipInch(value As Double) As Moment
                Dim retval As New Moment
                retval.KipInch.Value = value
                Return retval
            End Function
            Public Shared Function KipFoot(value As Double) As Moment
                Dim retval As New Moment
                retval.KipFoot.Value = value
                Return retval
            End Function
            Public Shared Function NewtonMeter(value As Double) As Moment
                Dim retval As New Moment
                retval.NewtonMeter.Value = value
                Return retval
            End Function
            Public Shared Function KiloNewtonMeter(value As Double) As Moment
                Dim retval As New Moment
                retval.KiloNewtonMeter.Value = value
                Return retval
            End Function
        End Class
    End Class
    ''' <summary>
    ''' Native unit in⁴.
    ''' </summary>
    <Serializable> Public Class MomOfInertia
        Inherits Measurement
        ''' <summary>
        ''' Inch^4
        ''' </summary>
        Public ReadOnly Property InchesToFourth As New CommonUnit(Me, Html.Superscript("in", "4"), 1, "#,##0.0", "#,##0.#")
        ''' <summary>
        ''' Same factor as InchesToFourth, with three places.
        ''' </summary>
        Public ReadOnly Property InchesToFourthPrecise As New CommonUnit(Me, Html.Superscript("in", "4"), 1, "#,##0.000", "#,##0.###")
        ''' <summary>
        ''' 1 ft⁴ stores 20,736 in⁴, shown in scientific form as 2.07E+04.
        ''' </summary>
        Public Property FeetToFourth As New CommonUnit(Me, Html.Superscript("ft", "4"), 12 ^ 4, "0.00E+00", "0.00E+00")
        ''' <summary>
        ''' mm^4
        ''' </summary>
        Public ReadOnly Property MillimetersToFourth As New CommonUnit(Me, Html.Superscript("mm", "4"), (1 / 25.4) ^ 4, "#,##0", "#,##0")
        ''' <summary>
        ''' cm^4
        ''' </summary>
        Public ReadOnly Property CentimetersToFourth As New CommonUnit(Me, Html.Superscript("cm", "4"), (1 / 2.54) ^ 4, "#,##0.0", "#,##0.#")
        ''' <summary>
        ''' Same factor as CentimetersToFourth, with three places.
        ''' </summary>
        Public ReadOnly Property CentimetersToFourthPrecise As New CommonUnit(Me, Html.Superscript("cm", "4"), (1 / 2.54) ^ 4, "#,##0.000", "#,##0.###")
        ''' <summary>
        ''' 1 m⁴ stores about 2.40E+06 in⁴.
        ''' </summary>
        Public ReadOnly Property MetersToFourth As New CommonUnit(Me, Html.Superscript("m", "4"), 3.280829131138021 ^ 4 * 12 ^ 4, "0.00E+00", "0.00E+00")
        Public WriteOnly Property SetDefaultImperial() As String
            Set
                Select Case Value
                    ' Keys begin with a space and must match exactly, for example " Inches^4".
                    ' "Inches^4" without the space matches nothing and leaves the display unit
                    ' unchanged.
                    Case " Inches^4" : DisplayImperial = InchesToFourth
                    Case " Feet^4" : DisplayImperial = FeetToFourth
                End Select
            End Set
        End Property
        Public WriteOnly Property SetDefaultMetric() As String
            Set
                Select Case Value
                    Case " Millimeters^4" : DisplayMetric = MillimetersToFourth
                    Case " Centimeters^4" : DisplayMetric = CentimetersToFourth
                    Case " Meters^4" : DisplayMetric = MetersToFourth
                End Select
            End Set
        End Property
        Public WriteOnly Property SetDefaultInCmPrecise As Boolean
            Set
                If Value Then DisplayImperial = InchesToFourthPrecise : DisplayMetric = CentimetersToFourthPrecise
            End Set
        End Property
        ''' <summary>
        ''' Constructor for a measurement
        ''' </summary>
        ''' <param name="parent">Item that creates this entry (Usually Me)</param>
        ''' <param name="Symbol">Variaable Name of Entry</param>
        ''' <param name="Description">Human Readable Description</param>
        ''' <param name="ToolTip">ToolTip Description if I ever get around to putting a ToolTip</param>
        ''' <param name="Sign">Positive, negative, or either</param>
        ''' <param name="parameter">Property name that created this entry</param>
        ''' <remarks>parameter is automatically filled in for the property name that this is created under. If a
        ''' procedure creates a <see cref="Measurement"/> member, (Scratchpad for example, then pass the procedure 
        ''' in the constructor.</remarks>
        Sub New(parent As Object, Symbol As String, Description As String, Optional ToolTip As String = Nothing, Optional Sign As Sign = Sign.Signed, <CallerMemberName> Optional parameter As String = Nothing)
            Me.New()
            ValidateParent = ToolTip IsNot Nothing
            ParentUserInput = parent
            SourceBase = parameter
            Me.Sign = Sign
            UIType = If(Sign = Sign.Signed, UITypes.Double, UITypes.DoubleU)
            Me.Parameter = Symbol
            Me.Description = Description
            Me.ToolTip = ToolTip
        End Sub
        Public Sub New()
            MyBase.new
            AllowableTypes.AddRange({InchesToFourth, FeetToFourth, MillimetersToFourth, CentimetersToFourth, MetersToFourth})
            IsUnit = True
            UnitName = "MomOfInertia"
            DisplayImperial = InchesToFourth
            ' The metric default is cm⁴.
            DisplayMetric = CentimetersToFourth
        End Sub
        Public Class From
            Public Shared Function InchesToFourth(value As Double) As MomOfInertia
                Dim retVal As New MomOfInertia
                retVal.InchesToFourth.Value = value
                Return retVal
            End Function
            Public Shared Function FeetToFourth(value As Double) As MomOfInertia
                Dim retVal As New MomOfInertia
                retVal.FeetToFourth.Value = value
                Return retVal
            End Function
            Public Shared Function MillimetersToFourth(value As Double) As MomOfInertia
                Dim retVal As New MomOfInertia
                retVal.MillimetersToFourth.Value = value
                Return retVal
            End Function
            Public Shared Function CentimetersToFourth(value As Double) As MomOfInertia
                Dim retVal As New MomOfInertia
                retVal.CentimetersToFourth.Value = value
                Return retVal
            End Function
            Public Shared Function MetersToFourth(value As Double) As MomOfInertia
                Dim retVal As New MomOfInertia
                retVal.MetersToFourth.Value = value
                Return retVal
            End Function
        End Class
    End Class
    ''' <summary>
    ''' The factors are the same as for Moment, per radian, with lb•ft/rad native.
    ''' </summary>
    <Serializable> Public Class SpringConstRotational
        Inherits Measurement
        Public ReadOnly Property PoundFootPerRadian As New CommonUnit(Me, "lb•ft/rad", 1, "#,##0", "#,##0")
        ''' <summary>
        ''' 12 Kip•in/rad stores about 1000 lb•ft/rad.
        ''' </summary>
        Public ReadOnly Property KipInchPerRadian As New CommonUnit(Me, "Kip•in/rad", 83.3333, "#,##0.00", "#,##0.##")
        Public ReadOnly Property KipFootPerRadian As New CommonUnit(Me, "Kip•ft/rad", 1000, "#,##0.00", "#,##0.##")
        Public ReadOnly Property PoundInchPerRadian As New CommonUnit(Me, "lb•in/rad", 0.0833333, "#,##0.00", "#,##0.##")
        Public ReadOnly Property NewtonMeterPerRadian As New CommonUnit(Me, "N•m/rad", 0.7375583391906492, "#,##0", "#,##0")
        Public ReadOnly Property NewtonCentimeterPerRadian As New CommonUnit(Me, "N•cm/rad", 0.007375583391906492, "#,##0.00", "#,##0.##")
        ''' <summary>
        ''' 1 kN•m/rad stores about 737.6 lb•ft/rad.
        ''' </summary>
        Public ReadOnly Property KiloNewtonMeterPerRadian As New CommonUnit(Me, "kN•m/rad", 737.5583391906492, "#,##0.00", "#,##0.##")
        Public ReadOnly Property KiloNewtonCentimeterPerRadian As New CommonUnit(Me, "kN•cm/rad", 7.375583391906493, "#,##0.00", "#,##0.##")
        Public WriteOnly Property SetDefaultImperial() As String
            Set
                Select Case Value
                    Case "PoundFootPerRadian" : DisplayImperial = PoundFootPerRadian
                    Case "PoundInchPerRadian" : DisplayImperial = PoundInchPerRadian
                    Case "KipInchPerRadian" : DisplayImperial = KipInchPerRadian
                End Select
            End Set
        End Property
        Public WriteOnly Property SetDefaultMetric() As String
            Set
                Select Case Value
                    Case "NewtonMeterPerRadian" : DisplayMetric = NewtonMeterPerRadian
                    Case "NewtonCentimeterPerRadian" : DisplayMetric = NewtonCentimeterPerRadian
                    Case "KiloNewtonMeterPerRadian" : DisplayMetric = KiloNewtonMeterPerRadian
                    Case "KiloNewtonCentimeterPerRadian" : DisplayMetric = KiloNewtonCentimeterPerRadian
                End Select
            End Set
        End Property
        Public WriteOnly Property SetDefaultKipFtPerRad_KNmPerRad As Boolean
            Set
                If Value Then DisplayImperial = KipFootPerRadian : DisplayMetric = KiloNewtonMeterPerRadian
            End Set
        End Property
        Public Sub New()
            MyBase.new
            AllowableTypes.AddRange({PoundFootPerRadian, KipInchPerRadian, KipFootPerRadian, PoundInchPerRadian, NewtonMeterPerRadian, KiloNewtonMeterPerRadian, NewtonCentimeterPerRadian, KiloNewtonCentimeterPerRadian})
            IsUnit = True
            UnitName = "Moment"
            DisplayImperial = PoundFootPerRadian
            DisplayMetric = NewtonMeterPerRadian
        End Sub
        ''' <summary>
        ''' Constructor for a measurement
        ''' </summary>
        ''' <param name="parent">Item that creates this entry (Usually Me)</param>
        ''' <param name="Symbol">Variaable Name of Entry</param>
        ''' <param name="Description">Human Readable Description</param>
        ''' <param name="ToolTip">ToolTip Description if I ever get around to putting a ToolTip</param>
        ''' <param name="Sign">Positive, negative, or either</param>
        ''' <param name="parameter">Property name that created this entry</param>
        ''' <remarks>parameter is automatically filled in for the property name that this is created under. If a
        ''' procedure creates a <see cref="Measurement"/> member, (Scratchpad for example, then pass the procedure 
        ''' in the constructor.</remarks>
        Sub New(parent As Object, Symbol As String, Description As String, Optional ToolTip As String = Nothing, Optional Sign As Sign = Sign.Signed, <CallerMemberName> Optional parameter As String = Nothing)
            Me.New()
            ValidateParent = ToolTip IsNot Nothing
            ParentUserInput = parent
            SourceBase = parameter
            Me.Sign = Sign
            UIType = If(Sign = Sign.Signed, UITypes.Double, UITypes.DoubleU)
            Me.Parameter = Symbol
            Me.Description = Description
            Me.ToolTip = ToolTip
        End Sub
        Public Class From
            Public Shared Function PoundFootPerRadian(value As Double) As SpringConstRotational
                Dim retval As New SpringConstRotational
                retval.PoundFootPerRadian.Value = value
                Return retval
            End Function
            Public Shared Function KipInchPerRadian(value As Double) As SpringConstRotational
                Dim retval As New SpringConstRotational
                retval.KipInchPerRadian.Value = value
                Return retval
            End Function
            Public Shared Function KipFootPerRadian(value As Double) As SpringConstRotational
                Dim retval As New SpringConstRotational
                retval.KipFootPerRadian.Value = value
                Return retval
            End Function
            Public Shared Function NewtonMeterPerRadian(value As Double) As SpringConstRotational
                Dim retval As New SpringConstRotational
                retval.NewtonMeterPerRadian.Value = value
                Return retval
            End Function
            Public Shared Function KiloNewtonMeterPerRadian(value As Double) As SpringConstRotational
                Dim retval As New SpringConstRotational
                retval.KiloNewtonMeterPerRadian.Value = value
                Return retval
            End Function
        End Class
    End Class
    ''' <summary>
    ''' Native unit psi.
    ''' </summary>
    <Serializable> Public Class Stress
        Inherits Measurement

        Public ReadOnly Property PSI As New CommonUnit(Me, "psi", 1, "#,##0.0", "#,##0.#")
        ''' <summary>
        ''' 36 ksi stores 36,000 psi.
        ''' </summary>
        Public ReadOnly Property KSI As New CommonUnit(Me, "ksi", 1000, "#,##0.00", "#,##0.##")
        ''' <summary>
        ''' 1 kPa stores about 0.145 psi.
        ''' </summary>
        Public ReadOnly Property KPa As New CommonUnit(Me, "Kpa", 0.145038, "#,##0.0", "#,##0.#")
        ''' <summary>
        ''' 250 MPa stores about 36,259 psi.
        ''' </summary>
        Public ReadOnly Property MPa As New CommonUnit(Me, "MPa", 145.0378911490627, "#,##0.0", "#,##0.#")
        Public WriteOnly Property SetDefaultImperial() As String
            Set
                Select Case Value
                    Case "PSI" : DisplayImperial = PSI
                    Case "KSI" : DisplayImperial = KSI
                End Select
            End Set
        End Property
        Public WriteOnly Property SetDefaultMetric() As String
            Set
                Select Case Value
                    Case "KPa" : DisplayMetric = KPa
                    Case "MPa" : DisplayMetric = MPa
                End Select
            End Set
        End Property
        Public WriteOnly Property SetDefaultKsiMPa As Boolean
            Set
                If Value Then DisplayImperial = KSI : DisplayMetric = MPa
            End Set
        End Property
        Public WriteOnly Property SetDefaultPsiKPa As Boolean
            Set
                If Value Then DisplayImperial = PSI : DisplayMetric = KPa
            End Set
        End Property
        ''' <summary>
        ''' Constructor for a measurement
        ''' </summary>
        ''' <param name="parent">Item that creates this entry (Usually Me)</param>
        ''' <param name="Symbol">Variaable Name of Entry</param>
        ''' <param name="Description">Human Readable Description</param>
        ''' <param name="ToolTip">ToolTip Description if I ever get around to putting a ToolTip</param>
        ''' <param name="Sign">Positive, negative, or either</param>
        ''' <param name="parameter">Property name that created this entry</param>
        ''' <remarks>parameter is automatically filled in for the property name that this is created under. If a
        ''' procedure creates a <see cref="Measurement"/> member, (Scratchpad for example, then pass the procedure 
        ''' in the constructor.</remarks>
        Sub New(parent As Object, Symbol As String, Description As String, Optional ToolTip As String = Nothing, Optional Sign As Sign = Sign.Signed, <CallerMemberName> Optional parameter As String = Nothing)
            Me.New()
            ValidateParent = ToolTip IsNot Nothing
            ParentUserInput = parent
            SourceBase = parameter
            Me.Sign = Sign
            UIType = If(Sign = Sign.Signed, UITypes.Double, UITypes.DoubleU)
            Me.Parameter = Symbol
            Me.Description = Description
            Me.ToolTip = ToolTip
        End Sub
        Public Sub New()
            MyBase.new
            AllowableTypes.AddRange({PSI, KSI, KPa, MPa})
            IsUnit = True
            UnitName = "Stress"
            ' The imperial default is ksi, not the native psi.
            DisplayImperial = KSI
            DisplayMetric = MPa
        End Sub
        Public Class From
            Public Shared Function PSI(value As Double) As Stress
                Dim retValue As New Stress
                retValue.PSI.Value = value
                Return retValue
            End Function
            Public Shared Function KSI(value As Double) As Stress
                Dim retValue As New Stress
                retValue.KSI.Value = value
                Return retValue
            End Function
            Public Shared Function KPa(value As Double) As Stress
                Dim retValue As New Stress
                retValue.KPa.Value = value
                Return retValue
            End Function
            Public Shared Function MPa(value As Double) As Stress
                Dim retValue As New Stress
                retValue.MPa.Value = value
                Return retValue
            End Function
        End Class
    End Class
    ''' <summary>
    ''' Text entry built on Entry(Of String), with one unit, All, used for both unit systems.
    ''' </summary>
    <Serializable> Public Class [String]
        Inherits Entry(Of String)

        ''' <summary>
        ''' As for the Boolean entry, the source path is the member name with ".DisplayValue"
        ''' appended.
        ''' </summary>
        Public Overrides ReadOnly Property Source As String
            Get
                Return $"{SourceBase}.DisplayValue"
            End Get
        End Property
        Public ReadOnly Property All As New CommonUnitString(Me)

        ''' <summary>
        ''' Constructor for a measurement
        ''' </summary>
        ''' <param name="parent">Item that creates this entry (Usually Me)</param>
        ''' <param name="Symbol">Variaable Name of Entry</param>
        ''' <param name="Description">Human Readable Description</param>
        ''' <param name="ToolTip">ToolTip Description if I ever get around to putting a ToolTip</param>
        ''' <param name="parameter">Property name that created this entry</param>
        ''' <remarks>parameter is automatically filled in for the property name that this is created under. If a
        ''' procedure creates a <see cref="Measurement"/> member, (Scratchpad for example, then pass the procedure 
        ''' in the constructor.</remarks>
        Sub New(parent As Object, Symbol As String, Description As String, Optional ToolTip As String = Nothing, <CallerMemberName> Optional parameter As String = Nothing)
            Me.New()
            ValidateParent = ToolTip IsNot Nothing
            ParentUserInput = parent
            SourceBase = parameter
            UIType = UITypes.String
            Me.Parameter = Symbol
            Me.Description = Description
            Me.ToolTip = ToolTip
        End Sub
        Sub New()
            MyBase.new
            AllowableTypes.AddRange({All})
            IsUnit = True
            UnitName = "String"
            UnitType = PublicUnits.Unit.String
            ' Starts as an empty string rather than Nothing.
            Value = ""
            DisplayImperial = All
            DisplayMetric = All
        End Sub
        ''' <summary>
        ''' Display output for short.TXT
        ''' </summary>
        ''' <param name="Units_Override">Overrides the units displayed.</param>
        ''' <returns></returns>
        Protected Overrides Function OutputShort(Units_Override As String) As ClsOutput_Collection
            Dim retVal As New ClsOutput_Collection
            ' The unit system label is always "ENGLISH" and the unit type always String.
            ' Units_Override is passed through unchanged.
            retVal.Add([Parameter], Description, Value, "ENGLISH", PublicUnits.Unit.String, Units_Override)
            Return retVal
        End Function
        Public Overrides Function ToString() As String
            Return [Parameter]
        End Function
        ''' <summary>
        ''' Converts to the parameter name, not to the text value. The + and &amp; operators below
        ''' also use the name, so "x" &amp; entry appends the name.
        ''' </summary>
        Public Shared Widening Operator CType(p1 As [String]) As String
            Return p1.Parameter
        End Operator
        ''' <summary>
        ''' + and &amp; both concatenate with the parameter name. A Nothing entry on either side is
        ''' dereferenced directly.
        ''' </summary>
        Public Shared Operator +(p1 As [String], s1 As String) As String
            Return p1.Parameter + s1
        End Operator
        Public Shared Operator +(s1 As String, p1 As [String]) As String
            Return s1 + p1.Parameter
        End Operator
        Public Shared Operator &(p1 As [String], s1 As String) As String
            Return p1.Parameter & s1
        End Operator
        Public Shared Operator &(s1 As String, p1 As [String]) As String
            Return s1 & p1.Parameter
        End Operator
        Public Class [From]
            Public Shared Function All(value As Boolean) As [String]
                Dim retVal As New [String]
                retVal.All.Value = value
                Return retVal
            End Function
        End Class

    End Class
    ''' <summary>
    ''' Native unit °F. The metric default is Celsius, which converts with an offset rather than a
    ''' factor.
    ''' </summary>
    <Serializable> Public Class Temperature
        Inherits Measurement
        Public ReadOnly Property Fahrenheit As New CommonUnit(Me, "°F", 1.0, "#,##0.0", "#,##0.#")
        ''' <summary>
        ''' Celsius takes a pair of functions instead of a factor, because the scale has an offset.
        ''' As with the Elevation lambdas, the first function (C to F) runs on the way in and the
        ''' second (F to C) on the way out, so 100 °C stores 212 in native °F.
        ''' </summary>
        Public ReadOnly Property Celsius As New CommonUnit(Me, "°C", AddressOf ValretroFunctions.TemperatureConvert_CtoF, AddressOf ValretroFunctions.TemperatureConvert_FtoC, "#,##0.0", "#,##0.#")
        ''' <summary>
        ''' Same setup as the other entries: units and defaults first, then the caller's settings,
        ''' then the sign rule for the input type.
        ''' </summary>
        Sub New(parent As Object, Symbol As String, Description As String, Optional ToolTip As String = Nothing, Optional Sign As Sign = Sign.Signed, <CallerMemberName> Optional parameter As String = Nothing)
            Me.New()
            ValidateParent = ToolTip IsNot Nothing
            ParentUserInput = parent
            SourceBase = parameter
            Me.Sign = Sign
            UIType = If(Sign = Sign.Signed, UITypes.Double, UITypes.DoubleU)
            Me.Parameter = Symbol
            Me.Description = Description
            Me.ToolTip = ToolTip
        End Sub
        Public Sub New()
            MyBase.new
            AllowableTypes.AddRange({Fahrenheit, Celsius})
            IsUnit = True
            UnitName = "Temperature"
            DisplayImperial = Fahrenheit
            DisplayMetric = Celsius
        End Sub
        Public Class From
            Public Shared Function Fahrenheit(value As Double) As Temperature
                Dim retVal As New Temperature
                retVal.Fahrenheit.Value = value
                Return retVal
            End Function
            Public Shared Function Celsius(value As Double) As Temperature
                Dim retVal As New Temperature
                retVal.Celsius.Value = value
                Return retVal
            End Function
        End Class
    End Class
    <Serializable> Public Class ThermalExpansion
        Inherits Measurement

        ''' <summary>
        ''' Both patterns are scientific with two decimals, so 6.5E-6 shows as 6.50E-06.
        ''' </summary>
        Public ReadOnly Property Fahrenheit As New CommonUnit(Me, "1/°F", 1.0, "0.00E+00", "0.00E+00")
        ''' <summary>
        ''' Native is per °F. A per-°C coefficient is multiplied by 5/9, so 1.2E-5 per °C stores
        ''' about 6.67E-6 per °F.
        ''' </summary>
        Public ReadOnly Property Celsius As New CommonUnit(Me, "1/°C", 1.0 * (5 / 9), "0.00E+00", "0.00E+00")
        Sub New(parent As Object, Symbol As String, Description As String, Optional ToolTip As String = Nothing, Optional Sign As Sign = Sign.Signed, <CallerMemberName> Optional parameter As String = Nothing)
            Me.New()
            ValidateParent = ToolTip IsNot Nothing
            ParentUserInput = parent
            SourceBase = parameter
            Me.Sign = Sign
            ' Only Signed, UnSigned and ScientificU set UIType here. Any other Sign value leaves
            ' UIType as the base class left it.
            Select Case Sign
                Case Sign.Signed
                    UIType = UITypes.Double
                Case Sign.UnSigned
                    UIType = UITypes.DoubleU
                ' ScientificU gets its own input type here. The other measurement classes map it
                ' to DoubleU.
                Case Sign.ScientificU
                    UIType = UITypes.ScientificU
            End Select
            Me.Parameter = Symbol
            Me.Description = Description
            Me.ToolTip = ToolTip
        End Sub
        Public Sub New()
            MyBase.new
            AllowableTypes.AddRange({Fahrenheit, Celsius})
            IsUnit = True
            UnitName = "Thermal Expansion"
            DisplayImperial = Fahrenheit
            DisplayMetric = Celsius
        End Sub
        Public Class From
            Public Shared Function Fahrenheit(value As Double) As ThermalExpansion
                Dim retVal As New ThermalExpansion
                retVal.Fahrenheit.Value = value
                Return retVal
            End Function
            Public Shared Function Celsius(value As Double) As ThermalExpansion
                Dim retVal As New ThermalExpansion
                retVal.Celsius.Value = value
                Return retVal
            End Function
        End Class
    End Class
    ''' <summary>
    ''' Native unit lb/ft.
    ''' </summary>
    <Serializable> Public Class UniformForce
        Inherits Measurement

        ''' <summary>
        ''' The native unit, shown to four places.
        ''' </summary>
        Public ReadOnly Property PoundPerFoot As New CommonUnit(Me, "lb/ft", 1, "#,##0.0000", "#,##0.####")
        ''' <summary>
        ''' 1 Kip/in stores 12,000 lb/ft.
        ''' </summary>
        Public ReadOnly Property KipPerInch As New CommonUnit(Me, "Kip/in", 1000 * 12, "#,##0.000", "#,##0.###")
        ''' <summary>
        ''' 1 lb/in stores 12 lb/ft.
        ''' </summary>
        Public ReadOnly Property PoundPerInch As New CommonUnit(Me, "lb/in", 1 * 12, "#,##0.00", "#,##0.##")
        ''' <summary>
        ''' 1 N/m stores about 0.0685 lb/ft.
        ''' </summary>
        Public ReadOnly Property NewtonPerMeter As New CommonUnit(Me, "N/m", 0.06852186150446357, "#,##0.00", "#,##0.##")
        ''' <summary>
        ''' 1 N/mm stores about 68.5 lb/ft, the same as 1 kN/m.
        ''' </summary>
        Public ReadOnly Property NewtonPerMilliMeter As New CommonUnit(Me, "N/mm", 68.52186150446357, "#,##0.000", "#,##0.###")
        ''' <summary>
        ''' 1 N/cm stores about 6.85 lb/ft.
        ''' </summary>
        Public ReadOnly Property NewtonPerCentiMeter As New CommonUnit(Me, "N/cm", 6.852186150446357, "#,##0.00", "#,##0.##")
        ''' <summary>
        ''' Multiplies newtons per meter by 1000 to get from kN/m to N/m.
        ''' </summary>
        Public ReadOnly Property KiloNewtonPerMeter As New CommonUnit(Me, "kN/m", 68.52186150446357, "#,##0.00", "#,##0.##")
        ''' <summary>
        ''' Multiplies newtons per meter by 1000000 to get from kN/mm to N/m.
        ''' </summary>
        Public ReadOnly Property KiloNewtonPerMillimeter As New CommonUnit(Me, "kN/mm", 68521.86150446357, "#,##0.000", "#,##0.###")
        Public WriteOnly Property SetDefaultImperial() As String
            Set
                ' Keys here are member names. An unlisted key leaves the display unit unchanged.
                Select Case Value
                    Case "PoundPerFoot" : DisplayImperial = PoundPerFoot
                    Case "PoundPerInch" : DisplayImperial = PoundPerInch
                    Case "KipPerInch" : DisplayImperial = KipPerInch
                End Select
            End Set
        End Property
        Public WriteOnly Property SetDefaultMetric() As String
            Set
                Select Case Value
                    Case "NewtonPerMeter" : DisplayMetric = NewtonPerMeter
                    Case "NewtonPerMilliMeter" : DisplayMetric = NewtonPerMilliMeter
                    Case "KiloNewtonPerMeter" : DisplayMetric = KiloNewtonPerMeter
                    Case "KiloNewtonPerMillimeter" : DisplayMetric = KiloNewtonPerMillimeter
                End Select
            End Set
        End Property
        Public WriteOnly Property SetDefaultKipPerInch_KNPerMillimeter
            Set
                If Value Then DisplayImperial = KipPerInch : DisplayMetric = KiloNewtonPerMillimeter
            End Set
        End Property
        Public WriteOnly Property SetDefaultLbPerIn_NPerCm
            Set
                If Value Then DisplayImperial = PoundPerInch : DisplayMetric = NewtonPerCentiMeter
            End Set
        End Property
        ''' <summary>
        ''' Constructor for a measurement
        ''' </summary>
        ''' <param name="parent">Item that creates this entry (Usually Me)</param>
        ''' <param name="Symbol">Variaable Name of Entry</param>
        ''' <param name="Description">Human Readable Description</param>
        ''' <param name="ToolTip">ToolTip Description if I ever get around to putting a ToolTip</param>
        ''' <param name="Sign">Positive, negative, or either</param>
        ''' <param name="parameter">Property name that created this entry</param>
        ''' <remarks>parameter is automatically filled in for the property name that this is created under. If a
        ''' procedure creates a <see cref="Measurement"/> member, (Scratchpad for example, then pass the procedure 
        ''' in the constructor.</remarks>
        Sub New(parent As Object, Symbol As String, Description As String, Optional ToolTip As String = Nothing, Optional Sign As Sign = Sign.Signed, <CallerMemberName> Optional parameter As String = Nothing)
            Me.New()
            ValidateParent = ToolTip IsNot Nothing
            ParentUserInput = parent
            SourceBase = parameter
            Me.Sign = Sign
            UIType = If(Sign = Sign.Signed, UITypes.Double, UITypes.DoubleU)
            Me.Parameter = Symbol
            Me.Description = Description
            Me.ToolTip = ToolTip
        End Sub
        Public Sub New()
            MyBase.new
            AllowableTypes.AddRange({PoundPerFoot, KipPerInch, PoundPerInch, NewtonPerMeter, KiloNewtonPerMeter, KiloNewtonPerMillimeter, NewtonPerMilliMeter})
            IsUnit = True
            UnitName = "Uniform Force"
            DisplayImperial = PoundPerFoot
            DisplayMetric = NewtonPerMeter
        End Sub
        Public Class [From]
            Public Shared Function PoundPerInch(value As Double) As UniformForce
                Dim retVal As New UniformForce
                retVal.PoundPerInch.Value = value
                Return retVal
            End Function
            Public Shared Function PoundPerFoot(value As Double) As UniformForce
                Dim retVal As New UniformForce
                retVal.PoundPerFoot.Value = value
                Return retVal
            End Function
            Public Shared Function KipPerInch(value As Double) As UniformForce
                Dim retVal As New UniformForce
                retVal.KipPerInch.Value = value
                Return retVal
            End Function

            Public Shared Function NewtonPerMeter(value As Double) As UniformForce
                Dim retVal As New UniformForce
                retVal.NewtonPerMeter.Value = value
                Return retVal
            End Function
            Public Shared Function KiloNewtonPerMeter(value As Double) As UniformForce
                Dim retVal As New UniformForce
                retVal.KiloNewtonPerMeter.Value = value
                Return retVal
            End Function
        End Class
    End Class
    ''' <summary>
    ''' Ratio result whose native value is the ratio itself. It adds a pass/fail rating chosen by
    ''' UnityType.
    ''' </summary>
    <Serializable> Public Class Unity
        Inherits Measurement

        ''' <summary>
        ''' Places3 and All have the same factor and patterns. Both second patterns keep trailing
        ''' zeros, so 0.5 shows as 0.500 in either.
        ''' </summary>
        Public ReadOnly Property Places3 As New CommonUnit(Me, "", 1, "#,##0.000", "#,##0.000")
        Public ReadOnly Property All As New CommonUnit(Me, "", 1, "#,##0.000", "#,##0.000")
        ''' <summary>
        ''' When this is not blank, Result returns it as is without looking at Value. Since
        ''' DynamicTextColor goes through Result, the override also decides the colour.
        ''' </summary>
        Public Property ResultOverride As String
        ''' <summary>
        ''' With these defaults the Standard rating passes any finite value up to and including 1.0
        ''' and fails anything above. For example 0.95 passes and 1.001 fails.
        ''' </summary>
        Public Property ResultPassCutoff As Double = 0.8
        Public Property ResultWarningCutoff As Double = 1.0
        Private Function ResultStandard() As String
            ' NaN and both infinities always rate FAIL, before any cutoff is compared.
            If Value.IsNotFinite Then Return "FAIL"
            If Value <= ResultPassCutoff Then Return "PASS"
            If Value <= ResultWarningCutoff Then Return "PASS"
            Return "FAIL"
        End Function
        Private Function ResultPlusMinus05() As String
            If Value.IsNotFinite Then Return "FAIL"
            ' The band is inclusive at both ends: 0.95 and 1.05 pass, 0.949 and 1.051 fail.
            If Value <= 1.05 AndAlso Value >= 0.95 Then Return "PASS"
            Return "FAIL"
        End Function
        Private Function ResultPlusMInus10() As String
            If Value.IsNotFinite Then Return "FAIL"
            ' The band is inclusive from 0.9 to 1.1, so 0.9 passes and 0.89 fails.
            If Value <= 1.1 AndAlso Value >= 0.9 Then Return "PASS"
            Return "FAIL"
        End Function
        Private Function ResultDifference() As String
            If Value.IsNotFinite Then Return "FAIL"
            ' Zero passes, and any negative difference such as -0.001 fails.
            If Value >= 0 Then Return "PASS"
            Return "FAIL"
        End Function
        Public ReadOnly Property Result As String
            Get
                ' The override is checked first, so it wins over every UnityType rule below.
                If IsNotBlank(ResultOverride) Then Return ResultOverride
                ' A UnityType value outside these four cases falls through to "NEUTRAL".
                Select Case UnityType
                    Case UnityTypes.Standard
                        Return ResultStandard()
                    Case UnityTypes.PlusMinus05
                        Return ResultPlusMinus05()
                    Case UnityTypes.PlusMinus10
                        Return ResultPlusMInus10()
                    Case UnityTypes.Difference
                        Return ResultDifference()
                End Select
                Return "NEUTRAL"
            End Get
        End Property
        Public property UnityType As UnityTypes

        Public Overrides ReadOnly Property DynamicTextColor(Optional OverrideValue As Object = Nothing) As System.Windows.Media.Color
            Get
                ' An override of any type other than Double gets the normal colour at once,
                ' without Result being read. A boxed Integer or Single counts as another type
                ' here.
                If OverrideValue IsNot Nothing Then
                    If OverrideValue.GetType IsNot GetType(Double) Then Return ColorNorm
                End If
                Dim val As Double = If(OverrideValue Is Nothing, Value, Convert.ToDouble(OverrideValue))
                ' The colour follows Result, so a ResultOverride text also sets the colour. An
                ' override value is rated by a copy that holds it, with the same rules and cutoffs.
                Dim Rated As String = If(OverrideValue Is Nothing, Result, (New Unity With {.UnityType = UnityType, .ResultPassCutoff = ResultPassCutoff, .ResultWarningCutoff = ResultWarningCutoff, .ResultOverride = ResultOverride, .NativeValue = val}).Result)
                If Rated.IsPass Then Return System.Windows.Media.Colors.Green
                If Rated.IsFail Then Return System.Windows.Media.Colors.Red
                Return ColorNorm
            End Get
        End Property
        Sub New(parent As Object, Symbol As String, Optional Description As String = "", Optional ToolTip As String = Nothing, Optional Sign As Sign = Sign.Signed, <CallerMemberName> Optional parameter As String = Nothing)
            Me.New()
            ValidateParent = ToolTip IsNot Nothing
            ParentUserInput = parent
            SourceBase = parameter
            Me.Sign = Sign
            UIType = If(Sign = Sign.Signed, UITypes.Double, UITypes.DoubleU)
            Me.Parameter = Symbol
            Me.Description = Description
            Me.ToolTip = ToolTip
        End Sub
        Sub New()
            MyBase.New
            AllowableTypes.AddRange({Places3})
            IsUnit = True
            UnitName = "Unity"
            UnitType = PublicUnits.Unit.Unity.Places3
            ' New entries use the Standard rating until UnityType is changed.
            UnityType = UnityTypes.Standard
            DisplayImperial = Places3
            DisplayMetric = Places3
        End Sub
        Public Class [From]
            Public Shared Function Places3(value As Double) As Unity
                Dim retVal As New Unity
                retVal.Places3.Value = value
                Return retVal
            End Function
            Public Shared Function All(value As Double) As Unity
                Dim retVal As New Unity
                retVal.All.Value = value
                Return retVal
            End Function
        End Class
    End Class
    ''' <summary>
    ''' An entry with no units of its own. No AllowableTypes, UnitName or display units are set
    ''' here.
    ''' </summary>
    <Serializable> Public Class None
        Inherits Measurement

        ''' <summary>
        ''' Constructor for a measurement
        ''' </summary>
        ''' <param name="_source">Item that creates this entry (Usually Me)</param>
        ''' <param name="_uiType">The Type of Entry</param>
        ''' <param name="_Parameter">Variaable Name of Entry</param>
        ''' <param name="_Description">Human Readable Description</param>
        ''' <param name="_toolTip">ToolTip Description if I ever get around to putting a ToolTip</param>
        ''' <param name="memberName">Property name that created this entry</param>
        ''' <remarks>memberName is automatically filled in for the property name that this is created under. If a
        ''' procedure creates a <see cref="Measurement"/> member, (Scratchpad for example, then pass the procedure 
        ''' in the constructor.</remarks>
        Sub New(_source As IUserInput, _uiType As UITypes, _Parameter As String, _Description As String, _toolTip As String, <CallerMemberName> Optional memberName As String = Nothing)
            ' Goes straight to the base constructor, so Sign and the display units stay as the
            ' base class set them.
            MyBase.new
            IsUnit = True
            SourceBase = memberName
            UIType = _uiType
            [Parameter] = _Parameter
            Description = _Description
            ToolTip = _toolTip
            ParentUserInput = _source
        End Sub
        ''' <summary>
        ''' Constructor for a measurement without a parent - For Output use.
        ''' </summary>
        ''' <param name="memberName">Property name that created this entry</param>
        ''' <remarks>memberName is automatically filled in for the property name that this is created under. If a
        ''' procedure creates a <see cref="Measurement"/> member, (Scratchpad for example, then pass the procedure 
        ''' in the constructor.</remarks>
        Sub New(_Parameter As String, _Description As String, <CallerMemberName> Optional memberName As String = Nothing)
            ' An output-only entry: no parent, input type or tooltip is set, only the name,
            ' description and source member.
            MyBase.new
            IsUnit = True
            SourceBase = memberName
            [Parameter] = _Parameter
            Description = _Description
        End Sub

    End Class
    ''' <summary>
    ''' Native unit ft/s.
    ''' </summary>
    <Serializable> Public Class Velocity
        Inherits Measurement
        Public ReadOnly Property fps As New CommonUnit(Me, "ft/s", 1, "#,##0.0", "#,##0.#")
        ''' <summary>
        ''' 5280 / 60 / 60 is about 1.4667, so 60 mph stores 88 ft/s.
        ''' </summary>
        Public ReadOnly Property mph As New CommonUnit(Me, "mph", 1 * 5280 / 60 / 60, "#,##0.0", "#,##0.#")
        ''' <summary>
        ''' 1 m/s stores about 3.281 ft/s.
        ''' </summary>
        Public ReadOnly Property mps As New CommonUnit(Me, "m/s", 3.280829131138021, "#,##0.000", "#,##0.###")
        ''' <summary>
        ''' 100 kph stores about 91.13 ft/s.
        ''' </summary>
        Public ReadOnly Property kph As New CommonUnit(Me, "kph", 0.9113414253161171, "#,##0.0", "#,##0.#")
        Public WriteOnly Property SetDefaultImperial() As String
            Set
                ' Keys here are the labels "mph" and "ft/s", not member names.
                Select Case Value
                    Case "mph" : DisplayImperial = mph
                    Case "ft/s" : DisplayImperial = fps
                End Select
            End Set
        End Property
        Public WriteOnly Property SetDefaultMetric() As String
            Set
                Select Case Value
                    Case "m/s" : DisplayMetric = mps
                    Case "kph" : DisplayMetric = kph
                End Select
            End Set
        End Property
        Public WriteOnly Property SetDefaultMPH_MeterPerSec As Boolean
            Set
                ' Goes through the string setters, so "mph" and "m/s" must stay in step with their
                ' Case entries there. Renaming either key makes this setter do nothing for that
                ' side.
                If Value Then SetDefaultImperial = "mph" : SetDefaultMetric = "m/s"
            End Set
        End Property
        ''' <summary>
        ''' Constructor for a measurement
        ''' </summary>
        ''' <param name="parent">Item that creates this entry (Usually Me)</param>
        ''' <param name="Symbol">Variaable Name of Entry</param>
        ''' <param name="Description">Human Readable Description</param>
        ''' <param name="ToolTip">ToolTip Description if I ever get around to putting a ToolTip</param>
        ''' <param name="Sign">Positive, negative, or either</param>
        ''' <param name="parameter">Property name that created this entry</param>
        ''' <remarks>parameter is automatically filled in for the property name that this is created under. If a
        ''' procedure creates a <see cref="Measurement"/> member, (Scratchpad for example, then pass the procedure 
        ''' in the constructor.</remarks>
        Sub New(parent As Object, Symbol As String, Description As String, Optional ToolTip As String = Nothing, Optional Sign As Sign = Sign.Signed, <CallerMemberName> Optional parameter As String = Nothing)
            Me.New()
            ValidateParent = ToolTip IsNot Nothing
            ParentUserInput = parent
            SourceBase = parameter
            Me.Sign = Sign
            UIType = If(Sign = Sign.Signed, UITypes.Double, UITypes.DoubleU)
            Me.Parameter = Symbol
            Me.Description = Description
            Me.ToolTip = ToolTip
        End Sub
        Public Sub New()
            MyBase.new
            AllowableTypes.AddRange({mph, fps, mps, kph})
            IsUnit = True
            UnitName = "Velocity"
            DisplayImperial = fps
            DisplayMetric = mps
        End Sub
        Public Class From
            ''' <summary>
            ''' The helper names differ from the unit names: FtPerSec sets fps, MilePerHour sets
            ''' mph.
            ''' </summary>
            Public Shared Function FtPerSec(value As Double) As Velocity
                Dim retVal As New Velocity
                retVal.fps.value = value
                Return retVal
            End Function
            Public Shared Function MilePerHour(value As Double) As Velocity
                Dim retVal As New Velocity
                retVal.mph.value = value
                Return retVal
            End Function
            Public Shared Function MeterPerSec(value As Double) As Velocity
                Dim retVal As New Velocity
                retVal.mps.Value = value
                Return retVal
            End Function
            Public Shared Function KmPerHr(value As Double) As Velocity
                Dim retVal As New Velocity
                retVal.kph.Value = value
                Return retVal
            End Function
        End Class
    End Class
    ''' <summary>
    ''' Native unit in³.
    ''' </summary>
    <Serializable> Public Class Volume
        Inherits Measurement
        Public ReadOnly Property CubicInches As New CommonUnit(Me, Html.Superscript("in", "3"), 1, "#,##0.00", "#,##0.##")
        Public ReadOnly Property CubicInchesPrecise As New CommonUnit(Me, Html.Superscript("in", "3"), 1, "#,##0.000", "#,##0.###")
        ''' <summary>
        ''' 1 ft³ stores 1,728 in³.
        ''' </summary>
        Public Property CubicFeet As New CommonUnit(Me, Html.Superscript("ft", "3"), 12 ^ 3, "#,##0.00", "#,##0.##")
        ''' <summary>
        ''' 16,387 mm³ stores about 1 in³.
        ''' </summary>
        Public ReadOnly Property CubicMillimeters As New CommonUnit(Me, Html.Superscript("mm", "3"), (1 / 25.4) ^ 3, "#,##0.00", "#,##0.##")
        ''' <summary>
        ''' 16.387 cm³ stores about 1 in³.
        ''' </summary>
        Public ReadOnly Property CubicCentimeters As New CommonUnit(Me, Html.Superscript("cm", "3"), (1 / 2.54) ^ 3, "#,##0.00", "#,##0.##")
        Public ReadOnly Property CubicCentimetersPrecise As New CommonUnit(Me, Html.Superscript("cm", "3"), (1 / 2.54) ^ 3, "#,##0.000", "#,##0.###")
        ''' <summary>
        ''' 1 m³ stores about 61,023 in³.
        ''' </summary>
        Public ReadOnly Property CubicMeters As New CommonUnit(Me, Html.Superscript("m", "3"), 61023.143471270894, "#,##0.00", "#,##0.##")
        Public WriteOnly Property SetDefaultImperial() As String
            Set
                Select Case Value
                    Case "Cubic Inches" : DisplayImperial = CubicInches
                    Case "Cubic Feet" : DisplayImperial = CubicFeet
                End Select
            End Set
        End Property
        Public WriteOnly Property SetDefaultMetric() As String
            Set
                Select Case Value
                    Case "Cubic Millimeters" : DisplayMetric = CubicMillimeters
                    Case "Cubic Centimeters" : DisplayMetric = CubicCentimeters
                    Case "Cubic Meters" : DisplayMetric = CubicMeters
                End Select
            End Set
        End Property
        Public WriteOnly Property SetDefaultInCmPrecise As Boolean
            Set
                If Value Then DisplayImperial = CubicInchesPrecise : DisplayMetric = CubicCentimetersPrecise
            End Set
        End Property
        ''' <summary>
        ''' Constructor for a measurement
        ''' </summary>
        ''' <param name="parent">Item that creates this entry (Usually Me)</param>
        ''' <param name="Symbol">Variaable Name of Entry</param>
        ''' <param name="Description">Human Readable Description</param>
        ''' <param name="ToolTip">ToolTip Description if I ever get around to putting a ToolTip</param>
        ''' <param name="Sign">Positive, negative, or either</param>
        ''' <param name="parameter">Property name that created this entry</param>
        ''' <remarks>parameter is automatically filled in for the property name that this is created under. If a
        ''' procedure creates a <see cref="Measurement"/> member, (Scratchpad for example, then pass the procedure 
        ''' in the constructor.</remarks>
        Sub New(parent As Object, Symbol As String, Description As String, Optional ToolTip As String = Nothing, Optional Sign As Sign = Sign.Signed, <CallerMemberName> Optional parameter As String = Nothing)
            Me.New()
            ValidateParent = ToolTip IsNot Nothing
            ParentUserInput = parent
            SourceBase = parameter
            Me.Sign = Sign
            UIType = If(Sign = Sign.Signed, UITypes.Double, UITypes.DoubleU)
            Me.Parameter = Symbol
            Me.Description = Description
            Me.ToolTip = ToolTip
        End Sub
        Public Sub New()
            MyBase.new
            AllowableTypes.AddRange({CubicInches, CubicFeet, CubicMillimeters, CubicCentimeters, CubicMeters})
            IsUnit = True
            UnitName = "Volume"
            DisplayImperial = CubicInches
            DisplayMetric = CubicCentimeters
        End Sub
        Public Class From
            Public Shared Function CubicInches(value As Double) As Volume
                Dim retVal As New Volume
                retVal.CubicInches.Value = value
                Return retVal
            End Function
            Public Shared Function CubicFeet(value As Double) As Volume
                Dim retVal As New Volume
                retVal.CubicFeet.Value = value
                Return retVal
            End Function
            Public Shared Function CubicMillimeters(value As Double) As Volume
                Dim retVal As New Volume
                retVal.CubicMillimeters.Value = value
                Return retVal
            End Function
            Public Shared Function CubicCentimeters(value As Double) As Volume
                Dim retVal As New Volume
                retVal.CubicCentimeters.Value = value
                Return retVal
            End Function
            Public Shared Function CubicMeters(value As Double) As Volume
                Dim retVal As New Volume
                retVal.CubicMeters.Value = value
                Return retVal
            End Function
        End Class
    End Class
    ''' <summary>
    ''' Native unit lb.
    ''' </summary>
    <Serializable> Public Class Weight
        Inherits Measurement
        ''' <summary>
        ''' Whole pounds only in both patterns.
        ''' </summary>
        Public ReadOnly Property Lb As New CommonUnit(Me, "lb", 1, "#,##0", "#,##0")
        ''' <summary>
        ''' 10 kg stores about 22.05 lb.
        ''' </summary>
        Public ReadOnly Property Kg As New CommonUnit(Me, "kg", 2.20462, "#,##0.0", "#,##0.#")
        Public WriteOnly Property SetDefaultImperial() As String
            Set
                Select Case Value
                    Case "Lb" : DisplayImperial = Lb
                End Select
            End Set
        End Property
        Public WriteOnly Property SetDefaultMetric() As String
            Set
                Select Case Value
                    Case "Kg" : DisplayMetric = Kg
                End Select
            End Set
        End Property
        ''' <summary>
        ''' Constructor for a measurement
        ''' </summary>
        ''' <param name="parent">Item that creates this entry (Usually Me)</param>
        ''' <param name="Symbol">Variaable Name of Entry</param>
        ''' <param name="Description">Human Readable Description</param>
        ''' <param name="ToolTip">ToolTip Description if I ever get around to putting a ToolTip</param>
        ''' <param name="Sign">Positive, negative, or either</param>
        ''' <param name="parameter">Property name that created this entry</param>
        ''' <remarks>parameter is automatically filled in for the property name that this is created under. If a
        ''' procedure creates a <see cref="Measurement"/> member, (Scratchpad for example, then pass the procedure 
        ''' in the constructor.</remarks>
        Sub New(parent As Object, Symbol As String, Description As String, Optional ToolTip As String = Nothing, Optional Sign As Sign = Sign.Signed, <CallerMemberName> Optional parameter As String = Nothing)
            Me.New()
            ValidateParent = ToolTip IsNot Nothing
            ParentUserInput = parent
            SourceBase = parameter
            Me.Sign = Sign
            UIType = If(Sign = Sign.Signed, UITypes.Double, UITypes.DoubleU)
            Me.Parameter = Symbol
            Me.Description = Description
            Me.ToolTip = ToolTip
        End Sub
        Public Sub New()
            MyBase.new
            AllowableTypes.AddRange({Lb, Kg})
            IsUnit = True
            UnitName = "Weight"
            DisplayImperial = Lb
            DisplayMetric = Kg
        End Sub
        Public Class From
            Public Shared Function Lb(value As Double) As Weight
                Dim retVal As New Weight
                retVal.Lb.Value = value
                Return retVal
            End Function
            Public Shared Function Kg(value As Double) As Weight
                Dim retVal As New Weight
                retVal.Kg.Value = Value
                Return retVal
            End Function
        End Class
    End Class
    ''' <summary>
    ''' Native unit psf.
    ''' </summary>
    <Serializable> Public Class WindPress
        Inherits Measurement

        Public ReadOnly Property Psf As New CommonUnit(Me, "psf", 1, "#,##0.00", "#,##0.##")
        ''' <summary>
        ''' 1 kPa stores about 20.89 psf.
        ''' </summary>
        Public ReadOnly Property KPa As New CommonUnit(Me, "kPa", 20.885531908422006, "#,##0.000", "#,##0.###")
        ''' <summary>
        ''' 1000 Pa stores the same as 1 kPa, about 20.89 psf.
        ''' </summary>
        Public ReadOnly Property Pa As New CommonUnit(Me, "Pa", 0.020885531908422007, "#,##0.000", "#,##0.###")
        Public WriteOnly Property SetDefaultImperial() As String
            Set
                Select Case Value
                    Case "psf" : DisplayImperial = Psf
                End Select
            End Set
        End Property
        ''' <summary>
        ''' Constructor for a measurement
        ''' </summary>
        ''' <param name="parent">Item that creates this entry (Usually Me)</param>
        ''' <param name="Symbol">Variaable Name of Entry</param>
        ''' <param name="Description">Human Readable Description</param>
        ''' <param name="ToolTip">ToolTip Description if I ever get around to putting a ToolTip</param>
        ''' <param name="Sign">Positive, negative, or either</param>
        ''' <param name="parameter">Property name that created this entry</param>
        ''' <remarks>parameter is automatically filled in for the property name that this is created under. If a
        ''' procedure creates a <see cref="Measurement"/> member, (Scratchpad for example, then pass the procedure 
        ''' in the constructor.</remarks>
        Sub New(parent As Object, Symbol As String, Description As String, Optional ToolTip As String = Nothing, Optional Sign As Sign = Sign.Signed, <CallerMemberName> Optional parameter As String = Nothing)
            Me.New()
            ValidateParent = ToolTip IsNot Nothing
            ParentUserInput = parent
            SourceBase = parameter
            Me.Sign = Sign
            UIType = If(Sign = Sign.Signed, UITypes.Double, UITypes.DoubleU)
            Me.Parameter = Symbol
            Me.Description = Description
            Me.ToolTip = ToolTip
        End Sub
        Public WriteOnly Property SetDefaultMetric() As String
            Set
                Select Case Value
                    Case "KPa" : DisplayMetric = KPa
                    Case "Pa" : DisplayMetric = Pa
                End Select
            End Set
        End Property
        Public WriteOnly Property SetDefaultPsfKPa As Boolean
            Set
                If Value Then DisplayImperial = Psf : DisplayMetric = KPa
            End Set
        End Property
        Public Sub New()
            MyBase.new
            AllowableTypes.AddRange({Psf, KPa, Pa})
            IsUnit = True
            UnitName = "WindPress"
            DisplayImperial = Psf
            ' The metric default is kPa, not Pa.
            DisplayMetric = KPa
        End Sub
        Public Class From
            Public Shared Function Psf(value As Double) As WindPress
                Dim retVal As New WindPress
                retVal.Psf.Value = value
                Return retVal
            End Function
            Public Shared Function KPa(value As Double) As WindPress
                Dim retVal As New WindPress
                retVal.KPa.Value = value
                Return retVal
            End Function
            Public Shared Function Pa(value As Double) As WindPress
                Dim retVal As New WindPress
                retVal.Pa.Value = value
                Return retVal
            End Function
        End Class
    End Class
End Class
