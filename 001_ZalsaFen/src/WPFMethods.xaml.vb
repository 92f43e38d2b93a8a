' Shows a modal dialog for choosing one method from a ClsMethodCollection, and works on a clone so
' that the caller's collection is replaced only when the user saves. Edit builds the window, and
' its constructor blocks in ShowDialog. On Loaded, one radio button is created per method, and
' each click runs ConditionsUpdate, which selects the checked method on the clone, lists its
' criteria in colour and enables Save only for a passing method or the first one. The constructor
' reads Saved after ShowDialog returns to decide whether to write the clone back through its ByRef
' parameter.
Imports ZalsaDex
Imports ZalsaDex.WPF
Imports System.Windows.Media.Brushes
Imports System.Windows
Imports System.Windows.Media

Public Class WPFMethods

#Region "Constructor"

    ''' <summary>
    ''' Working copy edited by the dialog; the caller's collection is touched only when the dialog
    ''' is saved.
    ''' </summary>
    Private Property Methods As ClsMethodCollection

    ''' <summary>
    ''' Set only by the Save button, so closing by Cancel or the window frame leaves it False and
    ''' the clone is discarded.
    ''' </summary>
    Private Property Saved As Boolean = False

    ''' <summary>
    ''' Private so the window is opened only through Edit; the ByRef parameter is chained from
    ''' Edit's own ByRef argument, so reassigning it here replaces the caller's variable.
    ''' </summary>
    Private Sub New(ByRef _methods As ClsMethodCollection)

        ' This call is required by the designer.
        InitializeComponent()

        ' Cloning keeps the SelectMethod calls made while browsing from reaching the caller's
        ' collection before Save.
        Methods = _methods.Clone()

        Title = If(IsMWFRS, "Main Wind Force Resisting System (MWFRS) Methods", "Components & Cladding (C&C) Methods")

        ' Blocks until the window closes, so the check below runs only after Save or Cancel has
        ' finished.
        ShowDialog()

        ' Swaps in the clone rather than copying values, so the caller's variable ends up
        ' referring to the edited copy.
        If Saved Then _methods = Methods

    End Sub

#End Region

#Region "Help"

    ''' <summary>
    ''' Chooses the wording by whether the name of the method at index 1 is found in MWFRSAll; the
    ''' null-conditional operators give Nothing instead of throwing when Methods or that element is
    ''' Nothing.
    ''' </summary>
    Private ReadOnly Property IsMWFRS As Boolean
        Get
            Return MWFRSAll.Contains(Methods?(1)?.Name)
        End Get
    End Property

    ''' <summary>
    ''' Builds a fresh introduction on every read; the two branches differ only in the heading and
    ''' the opening paragraph.
    ''' </summary>
    Private ReadOnly Property HelpHeader As ClsOutput_Collection
        Get

            Dim _Header As New ClsOutput_Collection

            If IsMWFRS Then

                With _Header

                    .AddHdr(0, "MWFRS Method", "Main Wind Force Resisting System Help", "", "NEUTRAL", HorizontalAlignment.Center, Nothing, 12, General.HTMLFontStyle.HDR1)
                    .AddBlank()

                    .AddLineMulti("This is the form that allows the user to select which Main Wind Force Resisting System (MWFRS method is to be used in the calculations.   ASCE has several methods that can be used, and in order to use each method several criteria must be met.  This form helps indicate which methods have the criteria met and which have not.  This is done using a simple system:", Nothing, HorizontalAlignment.Left, 12, General.HTMLFontStyle.Normal, 105)
                    .AddBlank()
                    .AddLine("Green = All criteria have been met and the method can be selected.", Colors.Green, HorizontalAlignment.Left, 12, General.HTMLFontStyle.Normal)
                    .AddLine("Red = One or more of the criteria have NOT been met, and so the method can not be selected.", Colors.Red, HorizontalAlignment.Left, 12, General.HTMLFontStyle.Normal)
                    .AddBlank()
                    .AddLineMulti("A description of each method can be obtained by hovering the mouse over the method, and then a description will be displayed that explains the basis for the method.  ", Nothing, HorizontalAlignment.Left, 12, General.HTMLFontStyle.Normal, 105)
                    .AddBlank()

                    .AddLineMulti("", Nothing, HorizontalAlignment.Left, 12, General.HTMLFontStyle.Normal, 105)

                    .AddLineMulti("Click on an option to select it, and also get a list of the criteria in the box to the right.  Criteria which are green mean that it is being met, and criteria that are red are those which are not being met.  If one ore more criteria are not met (Red) then the option can not be saved.", Nothing, HorizontalAlignment.Left, 12, General.HTMLFontStyle.Normal, 105)
                    .AddBlank()

                    .AddLineMulti("The description of each method are as follows:", Nothing, HorizontalAlignment.Left, 12, General.HTMLFontStyle.Normal, 105)
                    .AddBlank()

                End With

            Else

                With _Header

                    .AddHdr(0, "C&C Method", "Components and Cladding Help", "", "NEUTRAL", HorizontalAlignment.Center, Nothing, 12, General.HTMLFontStyle.HDR1)
                    .AddBlank()

                    .AddLineMulti("This is the form that allows the user to select which Components and Cladding (C&C) method is to be used in the calculations.   ASCE Chapter 30 has several methods that can be used, and in order to use each method several criteria must be met.  This form helps indicate which methods have the criteria met and which have not.  This is done using a simple system:", Nothing, HorizontalAlignment.Left, 12, General.HTMLFontStyle.Normal, 105)
                    .AddBlank()
                    .AddLine("Green = All criteria have been met and the method can be selected.", Colors.Green, HorizontalAlignment.Left, 12, General.HTMLFontStyle.Normal)
                    .AddLine("Red = One or more of the criteria have NOT been met, and so the method can not be selected.", Colors.Red, HorizontalAlignment.Left, 12, General.HTMLFontStyle.Normal)
                    .AddBlank()
                    .AddLineMulti("A description of each method can be obtained by hovering the mouse over the method, and then a description will be displayed that explains the basis for the method.  ", Nothing, HorizontalAlignment.Left, 12, General.HTMLFontStyle.Normal, 105)
                    .AddBlank()

                    .AddLineMulti("", Nothing, HorizontalAlignment.Left, 12, General.HTMLFontStyle.Normal, 105)

                    .AddLineMulti("Click on an option to select it, and also get a list of the criteria in the box to the right.  Criteria which are green mean that it is being met, and criteria that are red are those which are not being met.  If one ore more criteria are not met (Red) then the option can not be saved.", Nothing, HorizontalAlignment.Left, 12, General.HTMLFontStyle.Normal, 105)
                    .AddBlank()

                    .AddLineMulti("The description of each method are as follows:", Nothing, HorizontalAlignment.Left, 12, General.HTMLFontStyle.Normal, 105)
                    .AddBlank()

                End With

            End If

            Return _Header

        End Get

    End Property

    ''' <summary>
    ''' Appends the header and then, in collection order, each method's name in blue followed by its
    ''' tooltip text, so the help matches the tooltips shown on the radio buttons.
    ''' </summary>
    Private ReadOnly Property Help As ClsOutput_Collection
        Get

            Dim _help As New ClsOutput_Collection

            With _help

                .Add(HelpHeader)

                For Each _method In Methods
                    .AddLine(_method.Name, Colors.Blue, HorizontalAlignment.Left, 12, General.HTMLFontStyle.Normal)
                    .AddLineMulti(_method.ToolTip, Nothing, HorizontalAlignment.Left, 12, General.HTMLFontStyle.Normal, 105)
                    .AddBlank()
                Next

            End With

            Return _help

        End Get
    End Property

    Private Sub BtnHelp_Click(sender As Object, e As RoutedEventArgs) Handles BtnHelp.Click
        WPFOutput.ViewHelp(If(IsMWFRS, "Main Wind Force Resisting System (MWFRS) Methods", "Components and Cladding (C&C) Methods"), Help)
    End Sub

#End Region

#Region "Form Control"

    ''' <summary>
    ''' Constructing the window already shows it modally, so by the time Saved is read the dialog
    ''' has closed and the caller's collection has been replaced if it was saved; returns True only
    ''' after Save.
    ''' </summary>
    Public Shared Function Edit(ByRef _methods As ClsMethodCollection) As Boolean

        Dim _frm As New WPFMethods(_methods)

        Return _frm.Saved

    End Function

    Private Sub WPFMethods_Load(sender As Object, e As EventArgs) Handles Me.Loaded

        Dim _methodnumber = 0

        For Each _method In Methods
            ' The name radio{n} encodes the method's index so ConditionsUpdate can find the button
            ' for Methods(n); the shared GroupName keeps only one button checked at a time.
            Dim _radio As New Controls.RadioButton With {
                .Name = $"radio{_methodnumber}",
                .Content = _method.Name,
                .GroupName = "methods",
                .Foreground = _method.ForegroundColor,
                .ToolTip = _method.ToolTip
            }

            AddHandler _radio.Click, AddressOf ConditionsUpdate

            _methodnumber += 1

            ' Reference comparison: only the very object held as SelectedItem is pre-checked; if
            ' none matches, no button starts checked and the criteria pane stays empty.
            If _method Is Methods.SelectedItem Then _radio.IsChecked = True

            SpMethods.Children.Add(_radio)

        Next

        ' Runs once with no event args so that the criteria pane and the Save button reflect the
        ' initial selection before any click.
        ConditionsUpdate(Me, Nothing)

    End Sub

    ''' <summary>
    ''' Detaches the click handlers added when the window loaded; only the radio buttons in
    ''' SpMethods received one.
    ''' </summary>
    Private Sub Window_Closed(sender As Object, e As EventArgs) Handles Me.Closed
        For Each _object As UIElement In SpMethods.Children
            If TypeOf _object Is Controls.RadioButton Then
                RemoveHandler CType(_object, Controls.RadioButton).Click, AddressOf ConditionsUpdate
            End If
        Next
    End Sub

    ''' <summary>
    ''' Rebuilds the criteria pane from scratch; unchecked entries are skipped, so with one checked
    ''' button only that method is shown.
    ''' </summary>
    Private Sub ConditionsUpdate(sender As Object, e As RoutedEventArgs)

        ' Delete the current condidtions
        SpConditions.Children.Clear()

        ' Loop through the methods and check if it is being used or not.

        For _i As Integer = 0 To Methods.Count - 1

            ' Looks up the button by the name given at load time, which relies on button n and
            ' Methods(n) keeping the same order.
            Dim _radio = CType(GetChildControl(Me, $"radio{_i}"), Controls.RadioButton)

            Dim _method = Methods(_i)

            If Not _radio.IsChecked Then Continue For

            ' Any method after the first with no Conditions text is skipped entirely, which leaves
            ' it unselected and the Save button unchanged.
            If _i > 0 And _method.Conditions Is Nothing Then Continue For

            ' A banner appears only when there are two or more sets of criteria, and it states
            ' whether every set or just one must pass.
            If (_method.MethodCriteriaCol.Count > 1) Then

                Dim _message As String

                If _method.MethodCriteriaCol.AllCriteriaMustBeMet Then

                    _message = "--------- All Sets of Criteria Must be met ---------"

                Else

                    _message = "--------- At least One Set of Criteria Must be met. ---------"

                End If

                Dim _TBAll As New Controls.TextBlock With {.Text = _message, .Foreground = Goldenrod}

                SpConditions.Children.Add(_TBAll)

            End If

            ' Records the choice on the clone by name; this is what the caller receives if the
            ' dialog is saved.
            Methods.SelectMethod(Methods(_i).Name)

            CriteriaTitle.Foreground = _method.ForegroundColor
            CriteriaTitle.Text = _method.Name

            ' if this is not the first one (which should always work) then show the conditions

            If _i > 0 Then

                ' Conditions holds entries separated by '#', each either 'text|colour' or a bare
                ' heading; for example 'Group A#h <= 60|Green' gives a black '***** Group A *****'
                ' line followed by a green 'h <= 60' line.
                For Each _condition In _method.Conditions.Split("#")

                    Dim _status = _condition.Split("|")

                    Dim _Textblock As Controls.TextBlock

                    If Not _status.Count = 1 Then

                        _Textblock = New Controls.TextBlock With {.Text = _status(0), .Foreground = SetColor(_status(1))}

                    Else

                        _Textblock = New Controls.TextBlock With {.Text = $"***** {_status(0)} *****", .Foreground = Black}

                    End If

                    SpConditions.Children.Add(_Textblock)

                Next

            End If

            ' The first method can always be saved; any other method can be saved only when
            ' IsFailing is False.
            If (_i = 0 OrElse Not _method.IsFailing) Then

                BtnSave.IsEnabled = True

                BtnSave.ToolTip = "Close the window and save the method that is currently selected."

            Else

                BtnSave.IsEnabled = False
                BtnSave.ToolTip = "This method can not be selected because it does not meet all necessary criteria."

            End If

        Next

    End Sub

    ''' <summary>
    ''' Saved must be set before Close so that the constructor sees it once ShowDialog returns.
    ''' </summary>
    Private Sub BtnSave_Click(sender As Object, e As EventArgs) Handles BtnSave.Click

        Saved = True
        Close()

    End Sub

    ''' <summary>
    ''' Closing without setting Saved leaves the caller's collection as it was.
    ''' </summary>
    Private Sub BtnCancel_Click(sender As Object, e As EventArgs) Handles BtnCancel.Click
        Close()
    End Sub

    ''' <summary>
    ''' Maps the colour word from a condition entry to a brush; only the exact strings 'Red' and
    ''' 'Green' are recognised, and anything else, including an empty string, falls back to black.
    ''' </summary>
    Private Function SetColor(_ColorName As String) As SolidColorBrush
        Select Case _ColorName
            Case "Red"
                Return Red
            Case "Green"
                Return Green
            Case Else
                Return Black
        End Select
    End Function

#End Region

End Class
