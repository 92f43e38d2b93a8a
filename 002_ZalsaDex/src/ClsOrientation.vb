' Holds one parent's orientation record for an attached component. It pairs a read-only parent
' number and parent angle with an editable child angle and projection, each wrapped in a unit
' entry that points back to this object. The tooltip lambdas receive this object and read its
' parent and child descriptions when they run, so the text names whatever component the owning
' collection passed in. UserInput exposes the four entries in display order, and Help wraps them
' in a standard help page. Validate re-checks the parent and pushes change notifications, while
' FileIO saves only the child values under keys that carry the parent number.
Imports devDept.Eyeshot.Translators
Imports ZalsaDex.General
Imports System.Windows
Imports System.Windows.Media

<Serializable>
Partial Public Class ClsOrientation
    Inherits WPFNotificationsBaseRiser
    Implements IUserInput

#Region "Constructors"

    ''' <summary>
    ''' Builds the four entries but never sets the descriptions, which are read-only and so stay
    ''' empty here, leaving the component names in every tooltip blank.
    ''' </summary>
    Public Sub New()

        MyBase.New

        'Parent
        ParentNumber = New Units.Integer(Me,
                                       "Parent Number",
                                       "Parent Number",
                                       "",
                                       PublicConst.Sign.UnSigned,
                                       "ParentNumber") With {
                                           .SetEnable = Function(x As ClsOrientation) False,
                                           .SetToolTip = Function(x As ClsOrientation) $"The Parent Number refers to the {x.ParentDescription} number."}

        ' SetEnable returns False for this entry and for the parent number, so both parent values
        ' are shown for reference and the user cannot edit them.
        ParentOrientation = New Units.Angular(Me,
                 "Parent Orientation",
                 "Parent Orientation",
                 "",
                 PublicConst.Sign.Signed,
                 "ParentOrientation") With {
                     .SetEnable = Function(x As ClsOrientation) False,
                     .SetToolTip = Function(x As ClsOrientation) $"The Parent Orientation refers to the {x.ParentDescription} orientation, with 0° representing the direction from the origin that is parallel to the X-Axis."}

        'Children
        ChildOrientation = New Units.Angular(Me,
                 "Orientation",
                 "Orientation of the Component",
                 "",
                 PublicConst.Sign.Signed,
                 "ChildOrientation") With {
                    .SetToolTip = Function(x As ClsOrientation) $"The {x.ChildDescription} orientation, with 0° representing the direction from the origin that is parallel to the X-Axis."}

        ' The projection is measured radially from the outside of the stack shell, and FileIO
        ' stores it through its Inches view.
        ChildProjection = New Units.Length(Me,
                    "Projection",
                    "Projection of the Component",
                    "",
                    PublicConst.Sign.Signed,
                    "ChildProjection") With {
                        .SetToolTip = Function(x As ClsOrientation) $"The radial distance from the outside of the stack shell to the end of the {x.ChildDescription}. " &
                                            $"If it is a tilted {x.ChildDescription} then the length is referring to the bottom chord of the {x.ChildDescription}. " &
                                            $"With this in mind, always enter a value > 0 in order to ensure a stable graphical representation of the {x.ChildDescription} is made on the screen. " &
                                            $"Please refer to the Reference Drawing on the {x.ChildDescription} form for a graphical representation."}

        ' Cleared last, once every entry exists, so that from here on Validate goes ahead instead
        ' of returning early.
        DisableValidation = False

    End Sub

    ''' <summary>
    ''' Performs the same entry setup as the parameterless constructor, then loads the number, both
    ''' descriptions and the child angle; the parent orientation entry is filled later by the
    ''' collection's Quantity setter when liner inputs exist.
    ''' </summary>
    Public Sub New(_Number As Integer,
                   _ParentDescription As String,
                   _ChildDescription As String,
                   _RiserOrientation As Double,
                   _OrientationDeg As Double)

        MyBase.New()

        'Parent
        ParentNumber = New Units.Integer(Me,
                                       "Parent Number",
                                       "Parent Number",
                                       "",
                                       PublicConst.Sign.UnSigned,
                                       "ParentNumber") With {
                                           .SetEnable = Function(x As ClsOrientation) False,
                                           .SetToolTip = Function(x As ClsOrientation) $"The Parent Number refers to the {x.ParentDescription} number."}

        ParentOrientation = New Units.Angular(Me,
                 "Parent Orientation",
                 "Parent Orientation",
                 "",
                 PublicConst.Sign.Signed,
                 "ParentOrientation") With {
                     .SetEnable = Function(x As ClsOrientation) False,
                     .SetToolTip = Function(x As ClsOrientation) $"The Parent Orientation refers to the {x.ParentDescription} orientation, with 0° representing the direction from the origin that is parallel to the X-Axis."}

        'Children
        ChildOrientation = New Units.Angular(Me,
                 "Orientation",
                 "Orientation of the Component",
                 "",
                 PublicConst.Sign.Signed,
                 "ChildOrientation") With {
                    .SetToolTip = Function(x As ClsOrientation) $"The {x.ChildDescription} orientation, with 0° representing the direction from the origin that is parallel to the X-Axis."}


        ChildProjection = New Units.Length(Me,
                    "Projection",
                    "Projection of the Component",
                    "",
                    PublicConst.Sign.Signed,
                    "ChildProjection") With {
                        .SetToolTip = Function(x As ClsOrientation) $"The radial distance from the outside of the stack shell to the end of the {x.ChildDescription}. " &
                                            $"If it is a tilted {x.ChildDescription} then the length is referring to the bottom chord of the {x.ChildDescription}. " &
                                            $"With this in mind, always enter a value > 0 in order to ensure a stable graphical representation of the {x.ChildDescription} is made on the screen. " &
                                            $"Please refer to the Reference Drawing on the {x.ChildDescription} form for a graphical representation."}


        ParentNumber.Value = _Number
        ' The descriptions are read-only auto-properties, so a constructor is the only place they
        ' can get text, and the tooltip lambdas read whatever was stored here.
        ParentDescription = _ParentDescription
        ChildDescription = _ChildDescription

        ' The angle is written through the Degrees view, so 90 passed here appears as "90" in the
        ' collection's ButtonText.
        Me.ChildOrientation.Degrees.Value = _OrientationDeg

        DisableValidation = False

    End Sub

#End Region

#Region " Properties "

    Private ReadOnly Property ParentDescription As String = ""

    Private _ParentNumber As Units.Integer
    Public Property ParentNumber As Units.Integer
        Get
            Return _ParentNumber
        End Get
        Set(value As Units.Integer)
            _ParentNumber = value
        End Set
    End Property

    Private _ParentOrientation As Units.Angular
    Public Property ParentOrientation As Units.Angular
        Get
            Return _ParentOrientation
        End Get
        Set(value As Units.Angular)
            _ParentOrientation = value
        End Set
    End Property

    Private ReadOnly Property ChildDescription As String = ""

    Private _ChildOrientation As Units.Angular
    Public Property ChildOrientation As Units.Angular
        Get
            Return _ChildOrientation
        End Get
        Set(value As Units.Angular)
            _ChildOrientation = value
        End Set
    End Property

    Private _ChildProjection As Units.Length
    Public Property ChildProjection As Units.Length
        Get
            Return _ChildProjection
        End Get
        Set(value As Units.Length)
            _ChildProjection = value
        End Set
    End Property

    ''' <summary>
    ''' Builds a new array on every read, in the order parent number, parent orientation, child
    ''' orientation, projection, and Help hands this sequence to the help builder.
    ''' </summary>
    Public ReadOnly Property UserInput As IEnumerable(Of IEntry) Implements IUserInput.UserInput
        Get
            Return {ParentNumber, ParentOrientation, ChildOrientation, ChildProjection}
        End Get
    End Property

#End Region

#Region " Help "

    ''' <summary>
    ''' Both optional parameters are passed unchanged to HelpBuilder.Standard.
    ''' </summary>
    Public ReadOnly Property Help(Optional TOCLevel As Integer = 0,
                                  Optional HeaderTextHorizontalAlignment As HorizontalAlignment = HorizontalAlignment.Center) As ClsOutput_Collection Implements IUserInput.Help
        Get

            Dim Out As New ClsOutput_Collection()

            With Out
                ' The left-aligned introduction and a blank line go into a separate collection,
                ' which the builder receives as extra content next to the entry list.
                .AddLineMulti("In the event that there are multiple risers, such as in the case of a liner array, attachments such as Nozzles and Breach could have a different orientation for each riser. This entry allows you to specify a unique orientation and projection for each of those components.", Nothing, HorizontalAlignment.Left, 12, General.HTMLFontStyle.Regular, 105)
                .AddBlank()

            End With

            Return HelpBuilders.HelpBuilder.Standard(UserInput, "Orientations", "Orientations", "", "Enter multiple orientations", Extensions.[With](Out), TOCLevel, HeaderTextHorizontalAlignment)

        End Get
    End Property

#End Region

#Region "Other Methods"

    ''' <summary>
    ''' Guards against re-entry by setting the flag before ValidateParent and the notifications, so
    ''' any Validate call they trigger returns at once; the flag is cleared at the end.
    ''' </summary>
    Public Overrides Sub Validate()

        If DisableValidation Then Exit Sub

        DisableValidation = True
        ValidateParent()
        ' Notifications go out for the parent number and both angles, but not for ChildProjection.
        RaisePropertyChanged("ParentNumber")
        RaisePropertyChanged("ChildOrientation")
        RaisePropertyChanged("ParentOrientation")
        DisableValidation = False

    End Sub

    Public Overrides Sub FileIO(Prefix As String)

        ' Only the child angle and projection are read or written here. The keys carry the liner
        ' number, e.g. prefix "Nz_" and number 3 give "Nz_Orientation_3", so numbers must be
        ' unique within a collection.
        ChildOrientation.Degrees.LineIO($"{Prefix}Orientation_{ParentNumber.Value}", 0)
        ' Passing the projection through its Inches view means the saved value is the inches
        ' figure, not whatever unit the entry displays.
        ChildProjection.Inches.LineIO($"{Prefix}Projection_{ParentNumber.Value}", 0)

    End Sub

#End Region

End Class
