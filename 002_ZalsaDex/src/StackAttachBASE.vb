''' <summary>
''' Abstract base for an attachment on a riser stack: it holds a bottom-to-top elevation range, a
''' centre of gravity, and dead and live weights, and it turns them into member or joint loads,
''' elevation markers and UI entries. The read-only StackAttachLoadType string, "Uniform" by
''' default, picks the model. "Uniform" spreads the weight along the range with its COG at
''' mid-height; "Point" concentrates the weight at a single elevation. Property setters call
''' Validate, which re-checks elevations and raises change notices so that derived values refresh.
''' StackAttachDiscrete pins one elevation and takes its top and bottom from the riser element that
''' contains it, while the two Range classes add only protected constructors.
''' </summary>
<Serializable()>
Public MustInherit Class StackAttachBase
    Inherits WPFNotificationsBaseRiser
    Implements IElevationRange
    Implements IElevation
    Implements IElevations
    Implements IUserInput
    Implements ValretroFileIO.IFileIO
    Implements IWindArea
    Public Overridable ReadOnly Property UserInput As IEnumerable(Of IEntry) Implements IUserInput.UserInput
        Get
            Return UIEntries
        End Get
    End Property
    Public Overridable ReadOnly Property UIEntries As IEnumerable(Of IEntry)
    ''' <summary>
    ''' Returns an empty collection, so this level adds no help output whatever the arguments.
    ''' </summary>
    Public Overridable ReadOnly Property Help(Optional TOCLevel As Integer = 0, Optional HeaderTextHorizontalAlignment As System.Windows.HorizontalAlignment = System.Windows.HorizontalAlignment.Center) As ClsOutput_Collection Implements IUserInput.Help
        Get
            Return New ClsOutput_Collection
        End Get
    End Property
    'Constructor
    Public Sub New()
        MyBase.New
    End Sub
#Region "Description"
    Protected _Description As String = ""
    Public Overridable Property Description As String
        Get
            Return _Description
        End Get
        Set(value As String)
            _Description = value
            Validate()
        End Set
    End Property
    Public Overridable Property DescriptionUI As UIString = New UIString(Me, NameOf(Description), NameOf(Description), "Description of the stack attachment.") With {
        .Description = "Stack Attachment Description",
        .Justify = System.Windows.HorizontalAlignment.Center
    }
#End Region
#Region "Elevation -- COG"
    ''' <summary>
    ''' The top starts at RiserHt and the bottom at 0.0, so a new attachment spans that whole height
    ''' until the user edits it.
    ''' </summary>
    Protected _ElevTop As Double = RiserHt
    Public Overridable Property TopElev As Double Implements IElevationRange.TopElev
        Get
            Return _ElevTop
        End Get
        Set(value As Double)
            _ElevTop = value
            Validate()
        End Set
    End Property
    Public Overridable Property TopElevUI As UIEntry = New UIEntry(Me, "ElevTop", PublicConst.UITypes.DoubleU, PublicUnits.Unit.Elevation.Flex3, $"Top{Environment.NewLine}Elevation", ToolTips.TopElevation(Header)) With {
        .Description = "Top Elevation",
        .HeaderColor = System.Windows.Media.Brushes.Bisque
    }
    Protected _ElevBot As Double = 0.0
    Public Overridable Property ElevBot As Double Implements IElevationRange.ElevBot
        Get
            Return _ElevBot
        End Get
        Set(value As Double)
            _ElevBot = value
            Validate()
        End Set
    End Property
    Public Overridable Property BotElevUI As UIEntry = New UIEntry(Me, "ElevBot", PublicConst.UITypes.DoubleU, PublicUnits.Unit.Elevation.Flex3, $"Bottom{Environment.NewLine}Elevation", ToolTips.BottomElevation(Description)) With {
        .Description = "Bottom Elevation",
        .HeaderColor = System.Windows.Media.Brushes.Bisque
    }
    ''' <summary>
    ''' Used as the list of elevations this attachment marks, top first, then bottom.
    ''' </summary>
    Public Overridable Function List_Elev() As IEnumerable(Of Double) Implements IElevations.List_Elev
        Return {TopElev, ElevBot}
    End Function
    Protected _COG As Double
    Public Overridable Property Elevation As Double Implements IElevation.Elevation
        Get
            ' With "Uniform", the COG is recomputed on every read and cached, so a value set here
            ' lasts only until the next read. For example, top 50 and bottom 30 give 40. Other
            ' load types return whatever was last stored in _COG.
            Select Case StackAttachLoadType
                Case "Uniform"
                    _COG = 0.5 * (TopElev + ElevBot)
                    Return _COG
                Case Else
                    Return _COG
            End Select
        End Get
        Set(value As Double)
            _COG = value
        End Set
    End Property
    ''' <summary>
    ''' An alias of Elevation, which lets COGUI bind by the name "COG".
    ''' </summary>
    Public Overridable Property COG As Double
        Get
            Return Elevation
        End Get
        Set(value As Double)
            Elevation = value
        End Set
    End Property
    Public Property COGUI As UIEntry = New UIEntry(Me, "COG", PublicConst.UITypes.DoubleU, PublicUnits.Unit.Length.Ft_m_3places, "COG", "") With {
        .Description = "Elevation of Center of Gravity"
    }
#End Region
#Region "Load Type and Weight"
    ''' <summary>
    ''' Only a derived class can change this, since the property is read-only. Other members compare
    ''' against "Uniform" and "Point", and the Select Case branches treat any other value as the
    ''' Else case.
    ''' </summary>
    Protected _StackAttachLoadType As String = "Uniform"
    Public Overridable ReadOnly Property StackAttachLoadType As String
        Get
            Return _StackAttachLoadType
        End Get
    End Property
    ''' <summary>
    ''' Derived from the range: (TopElev - ElevBot) * 12. For example, 50 and 30 give 240. It is
    ''' shown disabled, so it cannot be typed in.
    ''' </summary>
    Public Overridable Property Length As Units.Length = New Units.Length(Me, $"Riser{Environment.NewLine}Length", "Length of the Riser", "", PublicConst.Sign.UnSigned) With {
        .SetEnable = Function(x As StackAttachBase) False,
        .BaseOverrideGet = Function(x As StackAttachBase) (x.TopElev - x.ElevBot) * 12.0,
        .SetDefaultFeetMeters = True
    }
    Public Overridable ReadOnly Property LoadTypeList As IEnumerable(Of String)
        Get
            Return {"Dead", "Live", "Operating"}
        End Get
    End Property
    Public Overridable Property LoadType As String = "Dead"
    Public Overridable Property LoadTypeUI As UIDropDown = New UIDropDown(Me, NameOf(LoadType), "Load Type", "Select the load type, which will dictate how the loads are considered within the load combinations.") With {.BindItemSource = NameOf(LoadTypeList)}
    Protected _WtUniformValue As Double = 0.0
    ''' <summary>
    ''' In "Uniform" the stored value is the source. Otherwise it is derived as total weight over
    ''' height, so a zero-height range gives infinity or NaN through double division.
    ''' </summary>
    Public Overridable Property WtUniformValue As Double
        Get
            If StackAttachLoadType = "Uniform" Then
                Return _WtUniformValue
            Else
                Return Weight.Lb.Value / (TopElev - ElevBot)
            End If
        End Get
        Set(value As Double)
            ' Raising Weight's change notice makes the total, which depends on this value, refresh
            ' in bindings.
            If StackAttachLoadType = "Uniform" Then
                _WtUniformValue = value
                Weight.RaisePropertyChanged()
            Else
                Weight.Lb.Value = value * (TopElev - ElevBot)
            End If
        End Set
    End Property
    Public Overridable Property WtUniform As Units.UniformForce = New Units.UniformForce(Me, $"Uniform{Environment.NewLine}Weight", "Uniform Weight", "The total weight per unit length.", PublicConst.Sign.Signed) With {
        .HeaderColor = System.Windows.Media.Brushes.Bisque,
        .BaseOverride = NameOf(WtUniformValue)
    }
#End Region
#Region "Weight + weights COG"
    Protected _WeightValue As Double
    ''' <summary>
    ''' This mirrors WtUniformValue: "Point" keeps the total as the source, and other types compute
    ''' it as lb/ft times length. For example, 20 lb/ft over 20 ft gives 400 lb.
    ''' </summary>
    Public Overridable Property WeightValue As Double
        Get
            If StackAttachLoadType = "Point" Then
                Return _WeightValue
            Else
                Return WtUniform.PoundPerFoot * Length.Feet
            End If
        End Get
        Set(value As Double)
            If StackAttachLoadType = "Point" Then
                _WeightValue = value
                WtUniform.RaisePropertyChanged()
            Else
                ' The setter spreads a total back into lb/ft, so a zero Length.Feet gives infinity
                ' or NaN.
                WtUniform.PoundPerFoot.Value = value / Length.Feet
            End If
        End Set
    End Property
    ''' <summary>
    ''' For "Uniform", the description shows the product that produces the total, uniform weight
    ''' times length.
    ''' </summary>
    Public Overridable Property Weight As Units.Weight = New Units.Weight(Me, "Weight", "Total Weight", $"Total weight of {Description}", PublicConst.Sign.UnSigned) With {
        .BaseOverride = NameOf(WeightValue),
        .SetDescription = Function(x As StackAttachBase) If(x.StackAttachLoadType = "Uniform", $"Total Weight: {x.WtUniform}•{x.Length}", "Total Weight")
    }
    ''' <summary>
    ''' Yields a per-foot value only for "Point", as total weight divided by length. Every other
    ''' type gives 0.0.
    ''' </summary>
    Public Overridable ReadOnly Property WtLiveUniform As Double
        Get
            Select Case StackAttachLoadType
                Case "Point"
                    Return Weight.Lb.Value / Length.Feet
                Case Else
                    Return 0.0
            End Select
        End Get
    End Property
    Public Overridable Property WtLiveUniformUI As UIEntry = New UIEntry(Me, NameOf(WtLiveUniform), PublicConst.UITypes.Double, PublicUnits.Unit.Weight.LbPerFt_KgPerm, $"Uniform{Environment.NewLine}Live Load", "")
    ''' <summary>
    ''' Non-zero only in the "Uniform" branch, as WtLiveUniform times length. Any other load type
    ''' returns 0.0.
    ''' </summary>
    Public Overridable ReadOnly Property WeightLive As Double
        Get
            Select Case StackAttachLoadType
                Case "Uniform"
                    Return WtLiveUniform * Length.Feet
                Case Else
                    Return 0.0
            End Select
        End Get
    End Property
    Public Overridable Property WeightLiveUI As UIEntry = New UIEntry(Me, NameOf(WeightLive), PublicConst.UITypes.DoubleU, PublicUnits.Unit.Weight.Lb_Kg.Places0, "Live Load", "")
    ''' <summary>
    ''' The weight-times-elevation moment that a caller can sum with others to locate a combined
    ''' COG.
    ''' </summary>
    Public ReadOnly Property WtCOG As Double
        Get
            Return Weight.Lb * Elevation
        End Get
    End Property
    Public Property WtCOGUI As UIEntry = New UIEntry(Me, NameOf(WtCOG), PublicConst.UITypes.DoubleU, PublicUnits.Unit.None.Places5, "Wt•COG", "") With {
        .Description = $"{Weight}•{COGUI})"
    }
    Public ReadOnly Property WtCOGLive As Double
        Get
            Return WeightLive * Elevation
        End Get
    End Property
    Public Property WtCOGLiveUI As UIEntry = New UIEntry(Me, NameOf(WtCOGLive), PublicConst.UITypes.DoubleU, PublicUnits.Unit.None.Places5, "Wt•COG", "") With {
        .Description = $"{Weight}•{COGUI})"
    }
    ''' <summary>
    ''' A "Uniform" attachment becomes a member load in lb/ft from TopElev down to ElevBot. Any
    ''' other type becomes a single joint load at Elevation. Both are tagged "Dead" and labelled
    ''' with Header.
    ''' </summary>
    Public Overridable Function MemberJointLoads() As ClsRisMembJointLoad_Collection
        Dim Output As New ClsRisMembJointLoad_Collection
        If StackAttachLoadType = "Uniform" Then
            Output.AddMembUni_lb_per_ft(Header, TopElev, ElevBot, WtUniform.PoundPerFoot, "Dead", WtUniform.PoundPerFoot, Header, True)
            'True is to override validation to allow larger elevation to list first, not user selectable
        Else
            Output.AddJointLd(Header, Elevation, Weight.Lb, "Dead", Weight.Lb, Header, True)
        End If
        Return Output
    End Function
    ''' <summary>
    ''' Same shape as MemberJointLoads, but it carries the live-load values under the "Live" tag.
    ''' </summary>
    Public Overridable Function MemberJointLoadsLive() As ClsRisMembJointLoad_Collection
        Dim Output As New ClsRisMembJointLoad_Collection
        If StackAttachLoadType = "Uniform" Then
            Output.AddMembUni_lb_per_ft(Header, TopElev, ElevBot, WtLiveUniform, "Live", WtLiveUniform, Header, True)
        Else
            Output.AddJointLd(Header, Elevation, WeightLive, "Live", WeightLive, Header, True)
        End If
        Return Output
    End Function
    ''' <summary>
    ''' The dynamic case reuses the dead-load set unchanged.
    ''' </summary>
    Public Overridable Function MemberJointLoadsDynamic() As ClsRisMembJointLoad_Collection
        Return MemberJointLoads()
    End Function
#End Region
#Region "Validate and Get Elevations"
    ''' <summary>
    ''' Every property setter above runs this. "Uniform" checks the top/bottom pair, "Point" checks
    ''' only the COG, and other types skip the checks. Both paths then raise notices for Weight and
    ''' for all entries, because many displayed values are derived.
    ''' </summary>
    Public Overrides Sub Validate()
        Select Case StackAttachLoadType
            Case "Uniform"
                ValidationElevationRange("ElevTop", TopElev, NameOf(ElevBot), ElevBot, Header)
                ValidationElevationRange("ElevTop", _ElevTop, NameOf(ElevBot), _ElevBot, Header)
            Case "Point"
                ValidateElevation("COG", Elevation, Header)
            Case Else
        End Select
        RaisePropertyChanged(NameOf(Weight))
        IEntryHelper.RaisePropertyChangedAll(Me)
    End Sub
    Public Overridable ReadOnly Property UIEntries1 As IEnumerable(Of IEntry)
    Protected Overridable ReadOnly Property ElevationDescription As String
        Get
            Return $"{Header}"
        End Get
    End Property
    Public Property LayerElevation As String = "Elevations Stack"
    ''' <summary>
    ''' Gives two markers, top and bottom, for "Uniform" and one marker at Elevation otherwise. All
    ''' of them go on the LayerElevation layer.
    ''' </summary>
    Public Overridable ReadOnly Property ElevationEntities As ElevationEntities
        Get
            Select Case StackAttachLoadType
                Case "Uniform"
                    Return New ElevationEntities From {
                        New ElevationEntity(TopElev, ElevationDescription, LayerElevation),
                        New ElevationEntity(ElevBot, ElevationDescription, LayerElevation)
                    }
                Case Else
                    Return New ElevationEntities From {
                        New ElevationEntity(Elevation, ElevationDescription, LayerElevation)
                    }
            End Select
        End Get
    End Property
    ''' <summary>
    ''' Writes nothing at this level.
    ''' </summary>
    Public Overrides Sub FileIO(Prefix As String)
    End Sub
#End Region
    ''' <summary>
    ''' Picks the riser elements lying inside this attachment's range, using the match-tolerant
    ''' comparisons on both ends. With a range of 30 to 50, an element from 35 to 45 is kept, but
    ''' one from 45 to 55 is not.
    ''' </summary>
    Public Function RiserElems() As IEnumerable(Of ClsRisElem)
        Return Riser.RisElems.Where(Function(x) ValretroFunctions.ElevLessOrMatch(x.TopElev, TopElev) AndAlso ValretroFunctions.ElevMoreOrMatch(x.ElevBot, ElevBot))
    End Function
    Public Overridable Sub UpdateWindArea() Implements IWindArea.UpdateWindArea
    End Sub
    ''' <summary>
    ''' Returns an empty collection, so the base contributes no wind-area output.
    ''' </summary>
    Public Overridable Function OutputWindArea(TOCLevel As Integer) As ClsOutput_Collection Implements IWindArea.OutputWindArea
        Return New ClsOutput_Collection
    End Function
End Class
''' <summary>
''' A point-like attachment. The user enters a single Elevation, and the top and bottom are read
''' from the riser element that contains it.
''' </summary>
<Serializable()>
Public MustInherit Class StackAttachDiscrete
    Inherits StackAttachBase
    Implements IElevation
    Protected Sub New()
        MyBase.New
    End Sub
    Protected _Elevation As Double
    ''' <summary>
    ''' Shadows hides the base Elevation only for calls through this type or IElevation, which is
    ''' re-implemented here. Code holding a StackAttachBase reference still reaches the base
    ''' property and its _COG, which the setter keeps at the same value.
    ''' </summary>
    Public Overridable Shadows Property Elevation As Double Implements IElevation.Elevation
        Get
            Return _Elevation
        End Get
        Set(value As Double)
            _Elevation = value
            MyBase.Elevation = value
            ' Validate is not overridden here, so this runs the base checks against the base
            ' Elevation, which is the _COG value that was just set.
            MyBase.Validate()
        End Set
    End Property
    ''' <summary>
    ''' Reads the shadowed _Elevation. The setter ignores the value, so the COG is changed through
    ''' Elevation.
    ''' </summary>
    Public Overrides Property COG As Double
        Get
            Return _Elevation
        End Get
        Set(value As Double)
        End Set
    End Property
    Public Overridable Property ElevUI As UIEntry = New UIEntry(Me, NameOf(Elevation), PublicConst.UITypes.DoubleU, PublicUnits.Unit.Elevation.Flex3, "Elevation", "") With {.SetToolTip = Function(x As StackAttachDiscrete) $"Enter the elevation for the {Header}.  The elevation must be between the top and bottom of the stack. "}
    ''' <summary>
    ''' Bounds on both sides are inclusive, so an elevation on a shared boundary goes to whichever
    ''' element comes first. With elements 0–20 then 20–40, an elevation of 20 picks 0–20. If
    ''' nothing contains the elevation, the last element is used. That default is evaluated before
    ''' the search, so an empty RisElems throws.
    ''' </summary>
    Protected Function GetRisElem() As ClsRisElem
        Return Riser.RisElems _
            .FirstOrDefault(Function(x) x.TopElev >= Elevation AndAlso x.ElevBot <= Elevation, Riser.RisElems.Last)
    End Function
    ''' <summary>
    ''' Follows the containing riser element and ignores assignments, so the range always moves with
    ''' Elevation. The matching UI entry is disabled.
    ''' </summary>
    Public Overrides Property TopElev As Double
        Get
            Return GetRisElem().TopElev
        End Get
        Set(value As Double)
        End Set
    End Property
    Public Overrides Property TopElevUI As UIEntry = New UIEntry(Me, "ElevTop", PublicConst.UITypes.DoubleU, PublicUnits.Unit.Elevation.Flex3, $"Top{Environment.NewLine}Elevation", ToolTips.TopElevation(Header)) With {
        .Description = "Top Elevation",
        .HeaderColor = System.Windows.Media.Brushes.Bisque,
        .SetEnable = Function(x As StackAttachDiscrete) False
    }
    Public Overrides Property ElevBot As Double
        Get
            Return GetRisElem().ElevBot
        End Get
        Set(value As Double)
        End Set
    End Property
    Public Overrides Property BotElevUI As UIEntry = New UIEntry(Me, "ElevBot", PublicConst.UITypes.DoubleU, PublicUnits.Unit.Elevation.Flex3, $"Bottom{Environment.NewLine}Elevation", ToolTips.BottomElevation(Description)) With {
        .Description = "Bottom Elevation",
        .HeaderColor = System.Windows.Media.Brushes.Bisque,
        .SetEnable = Function(x As StackAttachDiscrete) False
    }
    ''' <summary>
    ''' Reports only the single elevation, not the element's top and bottom.
    ''' </summary>
    Public Overrides Function List_Elev() As IEnumerable(Of Double)
        Return {Elevation}
    End Function
End Class
''' <summary>
''' Adds no members. Its protected constructor limits creation to derived classes.
''' </summary>
<Serializable()>
Public MustInherit Class StackAttachRangeSingle
    Inherits StackAttachBase
    Protected Sub New()
        MyBase.New
    End Sub
End Class
''' <summary>
''' Like StackAttachRangeSingle, this adds only a protected constructor.
''' </summary>
<Serializable()>
Public MustInherit Class StackAttachRangeDouble
    Inherits StackAttachBase
    Protected Sub New()
        MyBase.New
    End Sub
End Class
