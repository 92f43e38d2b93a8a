' Provides the shared base for structure types: a name, a tooltip, grid-selection settings, an
' optional key diagram built from a stored URI string, and default answers that subclasses may
' override (two layers, wind widths of 1, no dimension entities, no MWFRS panels). Subclasses must
' supply Ht, UIEntries and Help. The constructor builds a Help button that shows Help under the
' current HelpText, and UpdateHelp keeps that button's wording in step with HelpText.
Imports System.Windows

<Serializable()>
Public MustInherit Class ClsStructureBase
    Inherits ZalsaDex.WPFNotificationsBase
    Implements IStructureBase
    Implements ZalsaDex.IUserInput

#Region " Properties "

    Public Property Name As String Implements IStructureBase.Name
    Protected Property TTip As String
    Public Property GridSelectItem As New ZalsaDex.GridSelectImageSettings Implements ZalsaDex.IGridImageSelectionItem.GridSelectItem

#End Region

#Region " Basic Properties "

    Protected _KeyDiagram As String
    ''' <summary>
    ''' A new BitmapImage is built on every read. A blank _KeyDiagram gives Nothing, while a
    ''' non-blank string must form a valid absolute URI or the Uri constructor throws.
    ''' </summary>
    Public Overridable ReadOnly Property KeyDiagram As Windows.Media.ImageSource Implements IStructureBase.KeyDiagram
        Get
            If Not ZalsaDex.ValretroFunctions.IsBlank(_KeyDiagram) Then
                Return New Windows.Media.Imaging.BitmapImage(New Uri(_KeyDiagram))
            Else : Return Nothing
            End If
        End Get
    End Property

    Public Overridable Function GetLayers() As String() Implements IStructureBase.GetLayers
        Return {"Dimensions", "Other"}
    End Function

#End Region

#Region " Virtual Functions "

    ''' <summary>
    ''' Returns the structure height at the grade level, or at the parent structures base elevation.
    ''' </summary>
    ''' <param name="Output"></param>
    ''' <returns></returns>
    Public MustOverride Function Ht(Optional Output As ZalsaDex.ClsOutput_Collection = Nothing) As Double Implements IStructureBase.Ht

    'IUserInput
    Public MustOverride ReadOnly Property UIEntries() As IEnumerable(Of ZalsaDex.IEntry) Implements ZalsaDex.IUserInput.UserInput
    'IUserInput
    Public MustOverride ReadOnly Property Help(Optional TOCLevel As Integer = 0, Optional HeaderTextHorizontalAlignment As HorizontalAlignment = HorizontalAlignment.Center) As ZalsaDex.ClsOutput_Collection Implements ZalsaDex.IUserInput.Help

    ''' <summary>
    ''' Returns 1 whatever direction is passed; a subclass with a real plan size overrides this and
    ''' L_WidthParToWind.
    ''' </summary>
    Public Overridable Function B_WidthNormToWind(WindDirection As String) As Double Implements IStructureBase.B_WidthNormToWind
        Return 1
    End Function

    Public Overridable Function L_WidthParToWind(WindDirection As String) As Double Implements IStructureBase.L_WidthParToWind
        Return 1
    End Function

    Public Overridable Function HtAboveGrade() As ZalsaDex.Units.Length Implements IStructureBase.HtAboveGrade
        ' The value comes from BaseOverrideGet rather than a stored number: Ht plus the global
        ' base distance, times 12, so Ht 20 with Base_Dist 5 yields 300.
        Return New ZalsaDex.Units.Length(Me, ZalsaDex.Html.Subscript("h", "grade"), "Mean Structure Height Above Grade: Ht+" & MainMenuGlobal.ASCE.Settings.Base_Dist, "", ZalsaDex.PublicConst.Sign.None, "HtAboveGrade") With {.BaseOverrideGet = Function(x As ClsStructureBase) (x.Ht + ZalsaDex.GlobalVars.RefElevs.Base_Dist) * 12, .SetDefaultFeetMeters = True}
    End Function

    Public Overridable Function DimensionsEntities(TextSize As Double) As devDept.Eyeshot.EntityList Implements IStructureBase.DimensionsEntities
        Return New devDept.Eyeshot.EntityList
    End Function

#End Region

    ''' <summary>
    ''' Initializers run before the constructor body, so the Help button is first built with the
    ''' text "Structure".
    ''' </summary>
    Protected Property HelpText As String = "Structure"
    Public ReadOnly Property HelpButton As String = "Help"
    Public Property HelpButtonUI As ZalsaDex.UIButton
    Protected Sub New()
        HelpButtonUI = New ZalsaDex.UIButton(Me, "HelpButton", "Help", "Click to obtain help on how to enter " & HelpText & ".", "HelpButtonUI") With {.Description = "Help on " & HelpText, .ClickMethod = AddressOf HelpButtonClick, .ExcludedInputEcho = True}
    End Sub
    Private Sub HelpButtonClick()
        ZalsaDex.WPFOutput.ViewHelp(HelpText & " Help", Help)
    End Sub
    ''' <summary>
    ''' Description and ToolTip are rebuilt here because the button received the old HelpText as
    ''' fixed strings when it was created.
    ''' </summary>
    Protected Sub UpdateHelp(newText As String)
        HelpText = newText
        HelpButtonUI.Description = "Help on " & HelpText
        HelpButtonUI.ToolTip = "Click to obtain help on how to enter " & HelpText & "."
    End Sub
    Public Overridable Function PanelsMWFRS(WindDirection As String, BasePoint As devDept.Geometry.Point3D) As ClsPanel_Collection Implements IStructureBase.PanelsMWFRS
        ' Returns Nothing by default, so callers must allow for structures without MWFRS panels.
        Return Nothing
    End Function


End Class
