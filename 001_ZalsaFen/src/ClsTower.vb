' Holds the input for a trussed tower: top and bottom elevations, solidity ratio, top and bottom
' face widths, plan geometry and member shape, each paired with a UI entry or dropdown that names
' its property. Setting an elevation, the geometry or the shape goes through a setter that calls
' Validate. Validate clears errors, checks the elevation order and numeric limits, validates the
' parent and redraws the Eyeshot view. It guards itself with DisableValidation so that setters it
' reaches do not re-enter it. FileIO reads or writes every value under prefixed keys, and
' UserInput lists the entries that Help is built from.
Imports System.Windows

<Serializable()>
Public Class ClsTower
    Inherits ZalsaDex.WPFNotificationsBase
    Implements ZalsaDex.IUserInput
    Implements ZalsaDex.ValretroFileIO.IFileIO
    Implements ZalsaDex.IElevationRange
#Region " Properties "
    'Elevation
    Private _Elev_Top As Double
    ''' <summary>
    ''' The value is stored before Validate runs, so the range check sees the new top elevation
    ''' against ElevBot.
    ''' </summary>
    Property TopElev As Double Implements ZalsaDex.IElevationRange.TopElev
        Get
            Return _Elev_Top
        End Get
        Set(Value As Double)
            _Elev_Top = Value
            Validate()
        End Set
    End Property
    ''' <summary>
    ''' Read by the SetEnable lambda on Elev_TopUI, so setting this False disables the top elevation
    ''' entry; changing it does not itself trigger validation.
    ''' </summary>
    Public Property TopElevEnable As Boolean = True
    Private _Elev_TopUI As ZalsaDex.UIEntry
    Public Property Elev_TopUI As ZalsaDex.UIEntry
        Get
            Return _Elev_TopUI
        End Get
        Set(ByVal Value As ZalsaDex.UIEntry)
            _Elev_TopUI = Value
        End Set
    End Property

    'Elevation
    Private _Elev_Bot As Double
    Property ElevBot() As Double Implements ZalsaDex.IElevationRange.ElevBot
        Get
            Return _Elev_Bot
        End Get
        Set(Value As Double)
            _Elev_Bot = Value
            Validate()
        End Set
    End Property
    Private _Elev_BotUI As ZalsaDex.UIEntry
    Public Property Elev_BotUI As ZalsaDex.UIEntry
        Get
            Return _Elev_BotUI
        End Get
        Set(ByVal Value As ZalsaDex.UIEntry)
            _Elev_BotUI = Value
        End Set
    End Property

    Public Property SolidityRatio As ZalsaDex.Units.Dimensionless
    Public Property TopWidth As ZalsaDex.Units.Length
    Public Property BotWidth As ZalsaDex.Units.Length

    ''' <summary>
    ''' The first item is the fallback that the Geometry setter uses for unlisted values.
    ''' </summary>
    Private _GeometryList As IEnumerable(Of String) = {"Triangular", "Square"}
    ReadOnly Property GeometryList As IEnumerable(Of String)
        Get
            Return _GeometryList
        End Get
    End Property

    Private _Geometry As String
    Public Property Geometry As String
        Get
            Return _Geometry
        End Get
        Set(ByVal Value As String)
            ' A value not in GeometryList is replaced with its first entry, so "Hex" is stored as
            ' "Triangular" instead of raising an error.
            If Not ZalsaDex.Extensions.In(Value, GeometryList) Then
                Value = GeometryList(0)
            End If
            _Geometry = Value
            Validate()
        End Set
    End Property

    Private _GeometryUI As ZalsaDex.UIDropDown
    Public Property GeometryUI As ZalsaDex.UIDropDown
        Get
            Return _GeometryUI
        End Get
        Set(ByVal Value As ZalsaDex.UIDropDown)
            _GeometryUI = Value
        End Set
    End Property

    Private _ShapeList As IEnumerable(Of String) = {"Round", "FLAT"}
    ReadOnly Property ShapeList As IEnumerable(Of String)
        Get
            Return _ShapeList
        End Get
    End Property

    Private _Shape As String
    Public Property Shape As String
        Get
            Return _Shape
        End Get
        Set(ByVal Value As String)
            ' This uses the same fallback as Geometry: an unlisted value such as "Square" is
            ' stored as "Round".
            If Not ZalsaDex.Extensions.In(Value, ShapeList) Then
                Value = ShapeList(0)
            End If
            _Shape = Value
            Validate()
        End Set
    End Property

    Private _ShapeUI As ZalsaDex.UIDropDown
    Public Property ShapeUI As ZalsaDex.UIDropDown
        Get
            Return _ShapeUI
        End Get
        Set(ByVal Value As ZalsaDex.UIDropDown)
            _ShapeUI = Value
        End Set
    End Property
#End Region

#Region " IUserInput "

    ReadOnly Property UserInput() As IEnumerable(Of ZalsaDex.IEntry) Implements ZalsaDex.IUserInput.UserInput
        Get
            ' Seven entries in display order; Help is generated from this same list, so it
            ' documents exactly these entries.
            Return {Elev_TopUI, Elev_BotUI, SolidityRatio, TopWidth, BotWidth, GeometryUI, ShapeUI}
        End Get
    End Property

#End Region

#Region " Methods "

    Public ReadOnly Property Help(Optional TOCLevel As Integer = 0, Optional HeaderTextHorizontalAlignment As HorizontalAlignment = HorizontalAlignment.Center) As ZalsaDex.ClsOutput_Collection Implements ZalsaDex.IUserInput.Help
        Get
            Dim h As New ZalsaDex.ClsOutput_Collection
            ' The video goes into the output collection that is passed to the standard builder
            ' together with UserInput.
            h.AddVideo("wwvF6UDs7To")
            Return ZalsaDex.HelpBuilders.HelpBuilder.Standard(UserInput, "Tower", "Tower", "", "A tower is a truss that is either square or triangular in geometry (plan) and can be comprised of round or rectangular members.", h, TOCLevel, HeaderTextHorizontalAlignment)
        End Get
    End Property

    ''' <summary>
    ''' Checks only the elevation range and ignores DisableValidation, so it can run on its own;
    ''' raising TopElev afterwards makes bound controls re-read the property and its error state.
    ''' </summary>
    Public Overloads Sub ValidateMicro()
        ClearErrorsAll()
        ValidationElevationRange("TopElev", TopElev, "ElevBot", ElevBot, "Tower")
        RaisePropertyChanged("TopElev")
        Call EyeShotWind1.UpdateEyeshot()
    End Sub

    Public Overrides Sub Validate()
        ' The flag also acts as a re-entry guard: while this runs, any setter that calls Validate
        ' returns here at once instead of recursing.
        If DisableValidation Then Exit Sub
        DisableValidation = True

        ClearErrorsAll()

        ValidateMicro()

        'Numeric Limitations
        SolidityRatio.Places4.AcceptableRange(0, 1, 0.1, 0.75, ">", "<=", ">=", "<=")

        ' Bottom width must be at least the top width, so a tower can taper upward or stay
        ' straight but not widen toward its top; a top of 4 with a bottom of 3 fails.
        BotWidth.Feet.ValueMeets(">=", TopWidth.Feet, , True, True)

        'Not Zero
        TopWidth.Feet.ValueMeets(">", 0)
        BotWidth.Feet.ValueMeets(">", 0)

        ' The settings check runs only once the global ASCE object exists, so validation before it
        ' is set up skips this step.
        If MainMenuGlobal.ASCE IsNot Nothing Then MainMenuGlobal.ASCE.Settings.ValidateCriteria()

        MyBase.ValidateParent()

        Call EyeShotWind1.UpdateEyeshot()

        DisableValidation = False
    End Sub

    Public Sub New()
        Elev_TopUI = New ZalsaDex.UIEntry(Me, "TopElev", ZalsaDex.PublicConst.UITypes.Numeric, ZalsaDex.PublicUnits.Unit.Length.Ft_m_3places, "Top" & System.Environment.NewLine & "Elevation", "The top elevation of the element being entered.", "Elev_TopUI") With {.SetEnable = Function(x As ClsTower) x.TopElevEnable}
        Elev_BotUI = New ZalsaDex.UIEntry(Me, "ElevBot", ZalsaDex.PublicConst.UITypes.Numeric, ZalsaDex.PublicUnits.Unit.Length.Ft_m_3places, "Bottom" & System.Environment.NewLine & "Elevation", "The bottom elevation of the element being entered.", "Elev_BotUI")

        SolidityRatio = New ZalsaDex.Units.Dimensionless(Me, "Solidity" & System.Environment.NewLine & "Ratio", "Solidity", "The solidity factor, which is the ratio of the solid member area divided by the total gross area of the section.  For example, a solidity of 25% is entered as 0.25 and would indicate that the element is 25% comprised of solid members and then 75% is open air.", , "SolidityRatio")

        TopWidth = New ZalsaDex.Units.Length(Me, "Top" & System.Environment.NewLine & "Width", "Top Width", "The top width (center to center) of one face of the tower section.", , "TopWidth") With {.SetDefaultFeetMeters = True}
        BotWidth = New ZalsaDex.Units.Length(Me, "Bottom" & System.Environment.NewLine & "Width", "Bottom Width", "The bottom width (center to center) of one face of the tower section.  If the tower is straight (Not Tapered) then the bottom width is the same as the top width.", , "BotWidth") With {.SetDefaultFeetMeters = True}

        ' The dropdowns get their options by binding BindItemSource to the list property names, so
        ' GeometryList and ShapeList must keep those names.
        GeometryUI = New ZalsaDex.UIDropDown(Me, "Geometry", "Geometry", "The geometry of the tower when looking at it in the plan view.  ASCE 7 has provisions for triangular or square geometry.", "GeometryUI") With {.BindItemSource = "GeometryList"}
        ShapeUI = New ZalsaDex.UIDropDown(Me, "Shape", "Member" & System.Environment.NewLine & "Shape", "The shape of the members that comprise the tower, either round or flat.  If the truss is comprised of both flat and round members, then it is recommended that flat being selected since that will result in a more conservative analysis.  The shape dictates the shape factor used to calculate the wind loads, and flat produced higher shape factors than round.", "ShapeUI") With {.BindItemSource = "ShapeList"}
        ' The defaults go through the setters, and DisableValidation is cleared only after every
        ' entry and default is in place.
        Geometry = "Square"
        Shape = "Round"
        Header = "Trussed Tower"
        DisableValidation = False
    End Sub

    ''' <summary>
    ''' Seeds a tower from raw numbers: widths are taken in feet, solidity through its four-place
    ''' unit, and the elevations through their validating setters.
    ''' </summary>
    Public Sub New(ByVal _Elev_Top As Double, ByVal _Elev_Bot As Double, ByVal _SolidityRatio As Double, ByVal _TopWidth As Double, ByVal _BotWidth As Double, ByVal _Geometry As String, ByVal _Shape As String) 'Shell constructor.
        Elev_TopUI = New ZalsaDex.UIEntry(Me, "TopElev", ZalsaDex.PublicConst.UITypes.Numeric, ZalsaDex.PublicUnits.Unit.Length.Ft_m_3places, "Top" & System.Environment.NewLine & "Elevation", "The top elevation of the element being entered.", "Elev_TopUI") With {.SetEnable = Function(x As ClsTower) x.TopElevEnable}
        Elev_BotUI = New ZalsaDex.UIEntry(Me, "ElevBot", ZalsaDex.PublicConst.UITypes.Numeric, ZalsaDex.PublicUnits.Unit.Length.Ft_m_3places, "Bottom" & System.Environment.NewLine & "Elevation", "The bottom elevation of the element being entered.", "Elev_BotUI")

        SolidityRatio = New ZalsaDex.Units.Dimensionless(Me, "Solidity" & System.Environment.NewLine & "Ratio", "Solidity", "The solidity factor, which is the ratio of the solid member area divided by the total gross area of the section.  For example, a solidity of 25% is entered as 0.25 and would indicate that the element is 25% comprised of solid members and then 75% is open air.", , "SolidityRatio")
        TopWidth = New ZalsaDex.Units.Length(Me, "Top" & System.Environment.NewLine & "Width", "Top Width", "The top width (center to center) of one face of the tower section.", , "TopWidth") With {.SetDefaultFeetMeters = True}
        BotWidth = New ZalsaDex.Units.Length(Me, "Bottom" & System.Environment.NewLine & "Width", "Bottom Width", "The bottom width (center to center) of one face of the tower section.  If the tower is straight (Not Tapered) then the bottom width is the same as the top width.", , "BotWidth") With {.SetDefaultFeetMeters = True}

        GeometryUI = New ZalsaDex.UIDropDown(Me, "Geometry", "Geometry", "The geometry of the tower when looking at it in the plan view.  ASCE 7 has provisions for triangular or square geometry.", "GeometryUI") With {.BindItemSource = "GeometryList"}
        ShapeUI = New ZalsaDex.UIDropDown(Me, "Shape", "Member" & System.Environment.NewLine & "Shape", "The shape of the members that comprise the tower, either round or flat.  If the truss is comprised of both flat and round members, then it is recommended that flat being selected since that will result in a more conservative analysis.  The shape dictates the shape factor used to calculate the wind loads, and flat produced higher shape factors than round.", "ShapeUI") With {.BindItemSource = "ShapeList"}

        TopElev = _Elev_Top
        ElevBot = _Elev_Bot
        SolidityRatio.Places4.Value = _SolidityRatio
        TopWidth.Feet.Value = _TopWidth
        BotWidth.Feet.Value = _BotWidth
        Dim tmpListGeo As New List(Of String) From {"Square", "Triangular"}
        ' An unknown geometry becomes "Square" here, unlike the setter's own fallback of
        ' "Triangular".
        Geometry = If(ZalsaDex.Extensions.In(_Geometry, tmpListGeo), _Geometry, "Square")
        Dim tmpListShape As New List(Of String) From {"Round", "FLAT"}
        ' An unknown shape is passed on as "Square", which is not in ShapeList, so the Shape
        ' setter ends up storing "Round".
        Shape = If(ZalsaDex.Extensions.In(_Shape, tmpListShape), _Shape, "Square")
        DisableValidation = False
    End Sub

    ''' <summary>
    ''' Keys are the prefix plus fixed names, so renaming one would stop existing files from
    ''' supplying that value; 0 and an empty string are given as the defaults.
    ''' </summary>
    Public Overrides Sub FileIO(prefix As String) Implements ZalsaDex.ValretroFileIO.IFileIO.FileIO
        Const DefaultDbl As Double = 0.0#
        Const DefaultSng As String = ""
        ' The backing elevation fields are passed instead of TopElev and ElevBot, so loading them
        ' does not call Validate. If LineIO takes its value ByRef, VB writes the Geometry and
        ' Shape properties below back through their setters, so those values still pass the list
        ' check.
        ZalsaDex.ValretroFileIO.LineIO(prefix & "Elev_Top", _Elev_Top, DefaultDbl)
        ZalsaDex.ValretroFileIO.LineIO(prefix & "Elev_Bot", _Elev_Bot, DefaultDbl)
        Call SolidityRatio.Places4.LineIO(prefix & "SolidityRatio", DefaultDbl)
        Call TopWidth.Feet.LineIO(prefix & "TopWidth", DefaultDbl)
        Call BotWidth.Feet.LineIO(prefix & "BotWidth", DefaultDbl)

        ZalsaDex.ValretroFileIO.LineIO(prefix & "Geometry", Geometry, DefaultSng)
        ZalsaDex.ValretroFileIO.LineIO(prefix & "Shape", Shape, DefaultSng)

    End Sub


#End Region

End Class
