Imports System.ComponentModel
Imports System.Windows

''' <summary>
''' Store the row in the brittle fracture chart MDMT
''' </summary>
Public Class BrittleFractureRow
    Inherits WPFNotificationsBase
    Implements IUserInput

    Private _Thickness As Double
    Private _MDMT As Double

    Public Sub New()
        ' Both entries are read-only because SetEnable always returns False.
        ThicknessUI = New UIEntry(Me, NameOf(Thickness), PublicConst.UITypes.DoubleU, PublicUnits.Unit.Length.In_mm, NameOf(Thickness), "Thickness of material", NameOf(ThicknessUI)) With {
            .SetEnable = Function(x) False
        }
        MDMTUI = New UIEntry(Me, NameOf(MDMT), PublicConst.UITypes.DoubleU, PublicUnits.Unit.Temperature, "Minimum Design Metal Temperature", "Minimum Design Metal Temperature (MDMT) for the specified thickness", NameOf(MDMTUI)) With {
            .SetEnable = Function(x) False
        }
    End Sub

    Public Property EnableEdit As Boolean
    ''' <summary>
    ''' Thickness, Assume in mm for now.
    ''' </summary>
    ''' <returns></returns>
    Public Property Thickness As Double
        Get
            Return _Thickness
        End Get
        Set(value As Double)
            ' Every assignment revalidates the row. A thickness of zero or below is flagged as an
            ' error, and MDMT has no rule of its own.
            _Thickness = value
            Validate()
        End Set
    End Property
    Public Property ThicknessUI As UIEntry

    ''' <summary>
    ''' Minimum Design Metal Temperture, Assume in C
    ''' </summary>
    ''' <returns></returns>
    Public Property MDMT As Double
        Get
            Return _MDMT
        End Get
        Set(value As Double)
            _MDMT = value
            Validate()
        End Set
    End Property
    Public Property MDMTUI As UIEntry

    Public ReadOnly Property UserInput As IEnumerable(Of IEntry) Implements IUserInput.UserInput
        Get
            ' Help is built from this array, so this order is the order the fields appear in the
            ' help.
            Return {ThicknessUI, MDMTUI}
        End Get
    End Property

    'Copy everthing inside between Begin and End Copy Help
    'Begin Copy Help Body**************************************
    Public Overloads ReadOnly Property Help(Optional TOCLevel As Integer = 0,
                          Optional HeaderTextHorizontalAlignment As HorizontalAlignment = HorizontalAlignment.Center) _
                        As ClsOutput_Collection Implements IUserInput.Help
        Get
            Return HelpBuilders.HelpBuilder.Standard(UserInput, "Brittle Fracture", "Material Brittle Fracture characteristics", "", "The brittle fracture characteristics ",
                            Nothing, TOCLevel, HeaderTextHorizontalAlignment)
        End Get
    End Property

    'End Copy Help Body**************************************

    Public Overrides Sub Validate()
        ' Re-entrancy guard: any nested call to Validate made while the rules run returns at once
        ' instead of recursing.
        If DisableValidation Then Exit Sub
        DisableValidation = True
        ' Errors are cleared first so each run reports only the rules that fail now.
        ClearErrorsAll()
        'Copy in the following code into any class that implements IUserInput

        Header = "Material Brittle Fracture"

        'Add in rules and checks here
        ValueMeets(NameOf(Thickness), Thickness, ">", 0, PublicUnits.Unit.Length.In_mm, Header, "", True, False, 0.01)

        ' Reset only after all rules have run, so the next property set validates again.
        DisableValidation = False
    End Sub
End Class

<Serializable>
Public Class BrittleFractureRowCol
    Inherits WPFNotificationsCollectionBase(Of BrittleFractureRow)
    Implements IUserInputs

    Public Overrides Function Edit() As Boolean
        ' Opens the rows in an editable grid window of 1050 by 450.
        Return WPFUserInputDG.Edit(Me, "Material Brittle Fracture Characteristics", 1050, 450, True, False, Nothing)
    End Function
End Class
