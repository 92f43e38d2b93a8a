' Holds one editable value for the edit-values dialog, together with its UI type, unit, header,
' tooltip, description and edit flag, and presents it to the dialog as a single entry through
' IUserInput. Assigning SingleItem runs Validate, which checks elevation values and then raises
' change notification. UserInput builds a new entry on each read, and that entry binds back to
' SingleItem by property name.
Imports System.Windows
Imports ZalsaDex.PublicMethodes.WPFPublicMethods
Imports ZalsaDex.PublicUnits

Partial Public Class EditValues


    <Serializable>
    Partial Private Class SingleInputClass
        Inherits WPFNotificationsBase
        Implements IUserInput
        ''' <summary>
        ''' Typed Object so that any UI type can bind to it; the property setter is the path that
        ''' validates it.
        ''' </summary>
        Private _SingleItem As Object
        Private _UiType As PublicConst.UITypes
        Private _UnitType As ClsUnit
        Private _HeaderText, _ToolTip, _Description As String
        Private _EnableEdit As Boolean


        Public Sub New()
            ' Editing is enabled unless a caller turns it off.
            EnableEdit = True
        End Sub

        Public Property SingleItem As Object
            Get
                Return _SingleItem
            End Get

            Set(ByVal value As Object)
                _SingleItem = value
                ' Validate runs after the store so it checks the new value, and because it also
                ' raises PropertyChanged, every assignment notifies the UI.
                Validate()
            End Set
        End Property

        Public Property UiType As PublicConst.UITypes
            Get
                Return _UiType
            End Get
            Set(ByVal value As PublicConst.UITypes)
                _UiType = value
            End Set
        End Property

        Public Property UnitType As ClsUnit
            Get
                Return _UnitType
            End Get
            Set(ByVal value As ClsUnit)
                _UnitType = value
            End Set
        End Property

        Public Property HeaderText As String
            Get
                Return _HeaderText
            End Get
            Set(ByVal value As String)
                _HeaderText = value
            End Set
        End Property

        Public Property ToolTip As String
            Get
                Return _ToolTip
            End Get
            Set(ByVal value As String)
                _ToolTip = value
            End Set
        End Property


        Public Property Description As String
            Get
                Return _Description
            End Get
            Set(ByVal value As String)
                _Description = value
            End Set
        End Property

        Public Property EnableEdit As Boolean
            Get
                Return _EnableEdit
            End Get
            Set(ByVal value As Boolean)
                _EnableEdit = value
            End Set
        End Property

        ''' <summary>
        ''' The enable delegate reads EnableEdit from the instance it is given at evaluation time,
        ''' so a later change to EnableEdit still affects the entry.
        ''' </summary>
        Public ReadOnly Property UserInput As IEnumerable(Of IEntry) Implements IUserInput.UserInput
            Get
                ' Create the result. The enable binding is resolved through SourceBase on this
                ' class, so SourceBase is the path to this entry, "UserInput[0]".
                Return {New UIEntry(Me, NameOf(SingleItem), UiType, UnitType, HeaderText, ToolTip, $"{NameOf(UserInput)}[0]") With {.Description = Description, .SetEnable = Function(x As SingleInputClass) x.EnableEdit}}
            End Get
        End Property

        Public ReadOnly Property Help(Optional ByVal TOCLevel As Integer = 0, Optional ByVal HeaderTextHorizontalAlignment As HorizontalAlignment = HorizontalAlignment.Center) As ClsOutput_Collection Implements IUserInput.Help
            Get
                ' Help is always Nothing for this input, whatever arguments are passed, so callers
                ' must allow for no help content.
                Return Nothing
            End Get
        End Property

        Public Overrides Sub Validate()
            If UnitType IsNot Nothing AndAlso
                    UnitType.Name.In(PublicUnits.Unit.Elevation.Flex3.Name, PublicUnits.Unit.Elevation.Places3.Name) Then
                ' This runs only for the two elevation units listed; a value CDbl cannot convert
                ' throws here, and a value of Nothing converts to 0.
                ValidateElevation(NameOf(SingleItem), CDbl(SingleItem), HeaderText)
            End If
            ' Raised for every unit, including units that skip the elevation check.
            RaisePropertyChanged(NameOf(SingleItem))
        End Sub

    End Class

End Class
