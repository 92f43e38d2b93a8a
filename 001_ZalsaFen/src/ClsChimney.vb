Imports System.Windows
Imports System.Windows.Media
Imports ZalsaDex
Imports ZalsaDex.General

''' <summary>
''' Describes one vertical segment of a chimney or similar structure, holding its top elevation,
''' diameter, cross-section shape and additional width, and works out the segment's wind force and
''' its moment at grade. The bottom elevation is taken from the next element in the parent
''' ClsChimney_Collection, so a segment depends on its position among its neighbours. Each input
''' setter calls Validate, which uses DisableValidation to stop nested calls. The results build in a
''' chain: H and Diameter give HD_Ratio, Diameter and Qz give Dqz, Shape and Dqz pick the Cf points,
''' and HD_Ratio interpolates Cf. From there, Af·Cf+Ae gives Atot, ForceOther turns Atot into F, and
''' F times mid-height gives Mgrade.
''' </summary>
<Serializable>
Public Class ClsChimney
    Inherits WPFNotificationsBase

    Implements IUserInput
    Implements ValretroFileIO.IFileIO
    Implements IElevationRange, IElevation

    Sub New()
        ' Shape goes through its setter, which calls Validate, so this default is checked the same
        ' way as a user's choice.
        Shape = "Round Moderately Smooth"
        Header = "Chimney"
        ' Set last so that validation is switched on once the defaults are in place.
        DisableValidation = False
    End Sub

    Sub New(_Elev_Top As Double, _Elev_Bot As Double, _Diameter As Double, _Shape As String)
        ElevTop = _Elev_Top
        ElevBot = _Elev_Bot
        ' The value is taken as feet, because it is written through the Feet view.
        Diameter.Feet.Value = _Diameter
        ' An unlisted shape is replaced by Round Moderately Smooth before it reaches the setter.
        ' The setter's own check has no such fallback.
        Shape = _Shape.MustBeIn(ShapeList, "Round Moderately Smooth")
        ' Cleared after all the assignments, so the element is left with validation switched on
        ' whatever the setters did along the way.
        DisableValidation = False
    End Sub

    Sub New(_Elev_Top As Double, _Elev_Bot As Double, _Diameter As Double, _Shape As String, _QzOverride As Double)
        Me.New(_Elev_Top, _Elev_Bot, _Diameter, _Shape)
        ' QzOverride is ReadOnly, so only this constructor can give it a value. A nonzero value
        ' replaces the code-derived qz inside Qz, and zero keeps QzParam.
        QzOverride = _QzOverride
    End Sub

#Region "All the properties of the class"
    ''' <summary>
    ''' Both interfaces read the same value, so the element's single elevation is its top.
    ''' </summary>
    Public Property ElevTop As Double Implements IElevationRange.TopElev, IElevation.Elevation
        Set(value As Double)
            _ElevTop = value
            Validate()
        End Set
        Get
            Return _ElevTop
        End Get
    End Property
    Private _ElevTop As Double
    Public Property ElevTopUI As New UIEntry(Me, NameOf(ElevTop), PublicConst.UITypes.TextBox, PublicUnits.Unit.Length.Ft_m_3places,
                                             Html.Subscript("EL", "top"), "The top elevation of the element being entered.", "ElevTopUI") With {
        .Description = "Top Elevation of Element"
        }


    ''' <summary>
    ''' The stored _ElevBot is used only by FileIO. Every read goes through the neighbour lookup in
    ''' the getter.
    ''' </summary>
    Public Property ElevBot As Double Implements IElevationRange.ElevBot
        Set(value As Double)
            _ElevBot = value
            Validate()
        End Set
        Get
            ' The stored _ElevBot is not read here. The bottom is the top of the next element in
            ' the parent collection. With no parent, or no next element, the Nothing converts to
            ' 0, so that element reaches grade.
            Dim _chimney_collection = Parents.GetParent(Of ClsChimney_Collection)(Me)
            Return If(_chimney_collection?.Next(Me)?.ElevTop, 0)
        End Get
    End Property
    Private _ElevBot As Double
    Public Property ElevBotUI As New UIEntry(Me, NameOf(ElevBot), PublicConst.UITypes.TextBox, PublicUnits.Unit.Length.Ft_m_3places,
                                             Html.Subscript("EL", "bot"), "The bottom elevation of the element being entered.", "ElevBotUI") With {
        .Description = "Bottom Elevation of Element",
        .SetEnable = Function(x As ClsChimney) False
        }

    ''' <summary>
    ''' Most formulas read this value in feet (HD_Ratio, Dqz). Af reads it in inches so that its
    ''' area comes out in square inches.
    ''' </summary>
    Public Property Diameter As New Units.Length(Me, "D", "Least Horizontal Dimension",
                                                 "Diameter of circular cross section and least horizontal dimension of square, hexagonal, or octagonal cross section.",
                                                 PublicConst.Sign.Plus, "Diameter") With {.SetDefaultFeetMeters = True}

    ''' <summary>
    ''' Hd_Limits and Surface match these exact strings. A renamed entry falls into their Case Else
    ''' branches and silently gets square-section values.
    ''' </summary>
    Public ReadOnly Property ShapeList As IEnumerable(Of String) = {"Square Wind Normal to Face", "Square Wind on Diagonal",
                                                                    "Hexagonal", "Octagonal", "Round Moderately Smooth",
                                                                    "Round Rough", "Round Very Rough"}

    Public Property Shape As String
        Get
            Return _Shape
        End Get
        Set(value As String)
            ' Passing Nothing as the fallback lets MustBeIn decide what happens with a string that
            ' is not in ShapeList.
            _Shape = value.MustBeIn(ShapeList, Nothing)
            Validate()
        End Set
    End Property
    Private _Shape As String

    Public Property ShapeUI As New UIDropDown(Me, NameOf(Shape), "Shape",
                                               "The cross section of the element under consideration. The round shapes define the" _
                                              & " roughness in terms of any protruding elements on the cylinder.  D' is defined as the" _
                                              & " protruding element such as ribs and spoilers, and D is the diameter of the cylinder. " _
                                              & " Moderately smooth (D'/D<0.02), Rough (0.02 ≤ D'/D < 0.08), Very Rough (D'/D=0.08).", "ShapeUI") With {
        .Description = "Cross Section Shape",
        .BindItemSource = NameOf(ShapeList),
        .Justify = 0
        }

    ''' <summary>
    ''' Atot adds Ae, which is built from this width, without multiplying by Cf. This is why the
    ''' help text says the shape factor is 1.
    ''' </summary>
    Public Property Width_Addl As New Units.Length(Me, Html.Subscript("W", "addl"), "",
                                                   "The additional width to be considered for the shape.  This is how additional areas such" _
                                                   & " as ladders, platforms, piping, etc.. Would be accounted for in the wind load calculations.  The" _
                                                   & " value entered here is multiplied by the wind pressure with a shape factor of 1, and so if you" _
                                                   & " wish to use any other shape factor please include that consideration in the additional area entered.",
                                                   PublicConst.Sign.Plus, "Width_Addl") With {.SetDefaultFeetMeters = True}

    Public ReadOnly Property UserInput As IEnumerable(Of IEntry) Implements IUserInput.UserInput
        Get
            ' These are the editable entries, and Help passes the same list to
            ' HelpBuilder.Standard. Cf is left out because its setter discards values.
            Return {ElevTopUI, ElevBotUI, Diameter, ShapeUI, Width_Addl}
        End Get
    End Property

    Public ReadOnly Property HelpFlexibleGust As Object = "Stack design codes such as ASME STS-1 require that since stacks/chimneys are slender and flexible" _
                                                         & " gust factors that the flexible gust factor always be used, even though ASCE 7 may not always" _
                                                         & " require it.  We recommend checking this option unless there is sound justification to uncheck. "

    Public ReadOnly Property HelpGenerateCone As Object = "Although a conical or tapered section can not be entered, clicking this option a conical" _
                                                           & " or tapered stack/chimney/pole can be simulated by a series of stepped diameter cylinders."


    Public ReadOnly Property Help(Optional ByVal TOCLevel As Integer = Nothing,
                                  Optional ByVal HeaderTextHorizontalAlignment As HorizontalAlignment = HorizontalAlignment.Center
                                  ) As ClsOutput_Collection Implements IHelp.Help

        Get
            ' The output is built in order: an introduction, then the two option texts reused from
            ' HelpFlexibleGust and HelpGenerateCone, then a video, each followed by a blank line.
            Dim output As New ClsOutput_Collection

            output.AddLineMulti("This tool can be used to specify a chimney, tower or some vertical tubular type structure.  The Chimney is broken" _
                                & " up into elements, and then each element is specified below.  The elements could be broken up based upon" _
                                & " some physical geometrical feature, such as a location for a diameter change or some external object (Platform, etc..)" _
                                & " attached to the structure.  The elements could also be broken up in some regular spacing (10 ft or 3 m) to get wind" _
                                & " pressures at more elevations and get a more accurate wind load calculation.  ",
                                Nothing, HorizontalAlignment.Left, 12, HTMLFontStyle.NoChange, 105)
            output.AddBlank()


            output.AddLine("Always Use Flexible Gust Factor (Checkbox):", Colors.Blue, HorizontalAlignment.Left, 12, HTMLFontStyle.NoChange)
            output.AddLineMulti(HelpFlexibleGust, Nothing, HorizontalAlignment.Left, 12, HTMLFontStyle.NoChange, 105)
            output.AddBlank()


            output.AddLine("Generate Cone (Button):", Colors.Blue, HorizontalAlignment.Left, 12, HTMLFontStyle.NoChange)
            output.AddLineMulti(HelpGenerateCone, Nothing, HorizontalAlignment.Left, 12, HTMLFontStyle.NoChange, 105)
            output.AddBlank()

            output.AddVideo("G7_pWd7nmEY")
            output.AddBlank()

            ' The extra content is wrapped into the standard help layout, together with the
            ' UserInput entries.
            Return HelpBuilders.HelpBuilder.Standard(UserInput, "Chimney", "Chimney Help", "", "", output.[With](), TOCLevel, HeaderTextHorizontalAlignment)

        End Get
    End Property

    Public Overrides Sub Validate()
        ' Guards against re-entry, because the calls below can set properties that call Validate
        ' again.
        If DisableValidation Then Exit Sub
        DisableValidation = True

        ' Errors are cleared first, so that only failures found in this pass remain.
        MyBase.ClearErrorsAll()
        ' Diameter must exceed 0, because HD_Ratio divides by it.
        Diameter.Feet.ValueMeets(">", 0, "Chimney", False, False, 0.01)
        ' When no ASCE object is loaded, the settings check is skipped.
        MainMenuGlobal.ASCE?.Settings.ValidateCriteria()
        MyBase.ValidateParent()

        ' ElevBot has no stored value that drives it, so its change is raised here together with
        ' ElevTop.
        RaisePropertyChanged("ElevTop")
        RaisePropertyChanged("ElevBot")
        EyeShotWind1.UpdateEyeshot()
        ' Reset only after every step, so that any Validate call triggered by those steps exits
        ' early.
        DisableValidation = False
    End Sub

    Public ReadOnly Property Surface As String
        Get
            ' Only the round shapes have a roughness class. Every other shape reports "All".
            Select Case Shape
                Case "Round Moderately Smooth" : Return "Moderately Smooth"
                Case "Round Rough" : Return "Rough (D'/D=0.02)"
                Case "Round Very Rough" : Return "Very Rough (D'/D=0.08)"
                Case Else : Return "All"
            End Select
        End Get
    End Property

    Public Overrides Sub FileIO(prefix As String)
        ' The stored backing fields are written, not the getters. A file therefore keeps the
        ' entered bottom elevation, not the one taken from the neighbour.
        ValretroFileIO.LineIO(prefix & "Elev_Top", _ElevTop, 0)
        ValretroFileIO.LineIO(prefix & "Elev_Bot", _ElevBot, 0)
        ' Diameter is read and written in feet, and falls back to 0 when the entry is missing.
        Diameter.Feet.LineIO(prefix & "Diameter", 0)

        ' A file without a Shape entry loads as Square Wind Normal to Face, not as the constructor
        ' default.
        ValretroFileIO.LineIO(prefix & "Shape", Shape, "Square Wind Normal to Face")
        Width_Addl.Feet.LineIO(prefix & "Width_Addl", 0)
    End Sub

    ''' <summary>
    ''' Worked example: h = 100 ft and D = 4 ft give a ratio of 25, so Cf takes the third Hd_Limits
    ''' value. With D = 0 the division has no finite result, which is why Validate requires D &gt;
    ''' 0.
    ''' </summary>
    Public Property HD_Ratio As New Units.Dimensionless(Me, $"{H()}/{Diameter}", "Structure Height to width ratio", "", PublicConst.Sign.Plus, "HD_Ratio") With {
        .BaseOverrideGet = Function(x As ClsChimney) x.H() / x.Diameter.Feet
        }
    ''' <summary>
    ''' Returns Cf at h/D = 1, 7 and 25, in that order. For round shapes, D·√qz above 2.5 selects
    ''' the first set of values. Case Else covers "Square Wind Normal to Face".
    ''' </summary>
    Private Function Hd_Limits() As List(Of Double)
        Dim output As New List(Of Double)
        Select Case Shape
            Case "Square Wind on Diagonal" : output.AddRange({1.0, 1.1, 1.5})
            Case "Octagonal", "Hexagonal" : output.AddRange({1.0, 1.2, 1.4})
            ' For round shapes with D·√qz ≤ 2.5, every roughness gives 0.7, 0.8 and 1.2. Worked
            ' example: D = 2 ft and qz = 25 psf give 2·5 = 10, which is above 2.5, so the
            ' moderately smooth shape uses 0.5, 0.6 and 0.7.
            Case "Round Moderately Smooth" : If Dqz.PoundPerFoot > 2.5 Then output.AddRange({0.5, 0.6, 0.7}) Else output.AddRange({0.7, 0.8, 1.2})
            Case "Round Rough" : If Dqz.PoundPerFoot > 2.5 Then output.AddRange({0.7, 0.8, 0.9}) Else output.AddRange({0.7, 0.8, 1.2})
            Case "Round Very Rough" : If Dqz.PoundPerFoot > 2.5 Then output.AddRange({0.8, 1.0, 1.2}) Else output.AddRange({0.7, 0.8, 1.2})
            Case Else : output.AddRange({1.3, 1.4, 2.0})
        End Select
        Return output
    End Function
    Public Property Cf As Double
        Get
            ' Cf is clamped at both ends and linear between the points. For example, a square face
            ' with h/D = 16 gives 1.4 + (16−7)/18·0.6 = 1.7. Assigned values are ignored.
            Dim limits = Hd_Limits()
            If HD_Ratio.Places2 >= 25.0 Then Return limits(2)
            ' The branches use strict > tests. At exactly 7 the lower interpolation ends on
            ' limits(1), which is the same value, so Cf has no jump at the break points.
            If HD_Ratio.Places2 > 7.0 Then Return Interpolate_LinLin(7.0, HD_Ratio.Places2, 25.0, limits(1), limits(2), True)
            ' Worked example: a hexagon with h/D = 4 gives 1.0 + (4−1)/6·0.2 = 1.1.
            If HD_Ratio.Places2 > 1.0 Then Return Interpolate_LinLin(1.0, HD_Ratio.Places2, 7.0, limits(0), limits(1), True)
            Return limits(0)
        End Get
        Set(value As Double)

        End Set
    End Property
    ''' <summary>
    ''' The field only displays Cf, because any value written to it is discarded by the setter.
    ''' </summary>
    Public Property CfUI As New UIEntry(Me, NameOf(Cf), PublicConst.UITypes.TextBox, PublicUnits.Unit.None.Places3,
                                        Html.Subscript("C", "f"), $"Shape Factor per {Ref.Ch29.Chimney.Ref}", "CfUI") With {
        .Description = "Shape Factor"
        }


    Private ReadOnly Hoverride As Double

    Private Function H() As Parameter
        ' When no ASCE object is loaded, Hoverride is used in place of the structure height.
        Dim _h As Double = If(Not Hoverride.IsZero(0.0001) OrElse MainMenuGlobal.ASCE Is Nothing, Hoverride, MainMenuGlobal.ASCE.Structure.Ht(Nothing))
        ' Whichever height is chosen is wrapped in a Parameter, so it can appear in the HD_Ratio
        ' label as well as in the calculation.
        Return New Parameter("h", "Overall Structure Height", _h, PublicUnits.Unit.Elevation.Places3, "ENGLISH")
    End Function

    ''' <summary>
    ''' Kz is taken at ElevTop. When ASCE or its Standard is missing, the value is Nothing, and the
    ''' parameter and description fall back to an empty Parameter.
    ''' </summary>
    Public Property Kz As New Units.Dimensionless(Me, "", "", "", PublicConst.Sign.Plus, "Kz") With {
        .BaseOverrideGet = Function(x As ClsChimney) MainMenuGlobal.ASCE?.Standard?.Kz(False, False, x.ElevTop, "").Value,
        .SetParameter = Function(x As ClsChimney) If(MainMenuGlobal.ASCE?.Standard?.Kz(False, False, x.ElevTop, ""), New Parameter),
        .SetDescription = Function(x As ClsChimney) If(MainMenuGlobal.ASCE?.Standard?.Kz(False, False, x.ElevTop, ""), New Parameter)
    }

    Private ReadOnly Property G As Parameter
        Get
            ' When ASCE or its Standard is absent, this falls back to an empty Parameter. Here it
            ' is used only in the text label of F.
            Return If(MainMenuGlobal.ASCE?.Standard?.G("", 1), New Parameter)
        End Get
    End Property

    Public ReadOnly Property QzParam As Parameter
        Get
            ' qz is taken at the element's top elevation, where Kz is largest within the element.
            Return If(MainMenuGlobal.ASCE?.Standard?.Qz(False, ElevTop, False, ""), New Parameter)
        End Get
    End Property
    Private ReadOnly QzOverride As Double

    Public Property Qz As New Units.WindPress(Me, Html.Subscript("q", "z"), QzParam.Description, "", PublicConst.Sign.Plus, "Qz") With {
        .BaseOverrideGet = Function(x As ClsChimney) If(x.QzOverride = 0, x.QzParam?.Value, x.QzOverride)
        }

    Public ReadOnly Property Dqz As New Units.UniformForce(Me, $"{Diameter}•{Qz}", "Parameter used for shape factor", "", PublicConst.Sign.Plus, "Dqz") With {
        .BaseOverrideGet = Function(x As ClsChimney) x.Diameter.Feet * x.Qz.Psf ^ 0.5
    }

    Public ReadOnly Property Af As New Units.Area(Me, Html.Subscript("A", "f"), $"Wind Area of Element: ({ElevTopUI}-{ElevBotUI})•{Diameter}", "", PublicConst.Sign.Plus, "Af") With {
      .SetDefaultFeetMeters = True,
      .BaseOverrideGet = Function(x As ClsChimney) (x.ElevTop - x.ElevBot) * 12 * x.Diameter.Inches()
      }


    Public ReadOnly Property Ae As New Units.Area(Me, Html.Subscript("A", "e"), $"Additional Area: ({ElevTopUI}-{ElevBotUI})•{Width_Addl}", "", PublicConst.Sign.Plus, "Ae") With {
            .SetDefaultFeetMeters = True,
            .BaseOverrideGet = Function(x As ClsChimney) (x.ElevTop - x.ElevBot) * 12 * x.Width_Addl.Inches()
            }

    Public ReadOnly Property Atot As New Units.Area(Me, Html.Subscript("A", "tot"), $"Total Area: {Af}•{CfUI}+{Ae}", "", PublicConst.Sign.Plus, "Atot") With {
        .BaseOverrideGet = Function(x As ClsChimney) x.Af.SquareInches * x.Cf + x.Ae.SquareInches,
        .SetDefaultFeetMeters = True
    }

    Public ReadOnly Property F As Units.Force
        Get
            ' A new Force is built on every read, so it always reflects the current inputs. The
            ' shape factor is already inside Atot.
            Return New Units.Force(Me, "F", $"Wind Force: {Qz}•{G}•{Atot}", "", PublicConst.Sign.Plus, "F") With {
                .BaseOverrideGet = Function(x As ClsChimney) MainMenuGlobal.ASCE?.Standard?.ForceOther(x.ElevTop, 1, x.Atot.SquareFeet, False, "F", Nothing, Nothing, Nothing).Value
                }
        End Get
    End Property


    Public ReadOnly Property Mgrade As Units.Moment
        Get
            ' Like F, the moment is rebuilt on every read. The force is assumed to act at
            ' mid-height, so its lever arm from grade is the average of the two elevations.
            Return New Units.Moment(Me, Html.Subscript("M", "grade"), $"Moment @ Grade: {F}•({ElevTopUI}+{ElevBotUI})•0.5", "", PublicConst.Sign.NonNegative, "Mgrade") With {
                .BaseOverrideGet = Function(x As ClsChimney) x.F.Pounds * (x.ElevBot + x.ElevTop) * 0.5
                }
        End Get
    End Property

#End Region


End Class
