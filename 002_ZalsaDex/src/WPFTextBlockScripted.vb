' Turns text with <sub>/<sup> markup into WPF Inline runs and builds form rows inside a Grid.
' Parse splits the text into plain and scripted Runs. WPFInlineConverter passes that result
' through a binding into ScriptTextBlock's Inlines property, whose change callback refills the
' TextBlock. Four converters reduce a ReadOnlyObservableCollection of ValidationError, each cast
' to CustomErrorType, to a message, a border value, a background flag or a background value, all
' driven by the lowest Severity value. The AddXToCell routines create a control, bind it through
' an IEntry and pass it to AddObjToGridCell, which places it and an optional Border in the given
' grid cell.
Imports System.Collections.ObjectModel
Imports System.Globalization
Imports System.Windows
Imports System.Windows.Controls
Imports System.Windows.Controls.Primitives
Imports System.Windows.Data
Imports System.Windows.Documents
Imports System.Windows.Input
Imports System.Windows.Media

''' <summary>
''' Convert string into a collection of Inlines (subscript/superscript syntax to WPF's TextBlock).
''' </summary>
Public Class WPFInlineConverter
    Implements IValueConverter

    ''' <summary>
    ''' Parses with "sub" as the first tag tried and a script font size of 12. Parse switches to
    ''' "sup" by itself when only superscript tags are present.
    ''' </summary>
    Function Convert(value As Object, targetType As Type, parameter As Object, culture As CultureInfo) As Object Implements IValueConverter.Convert
        If value Is Nothing Then
            Return Binding.DoNothing
        End If
        ' Only an exact String is converted. Anything else returns Binding.DoNothing, which leaves
        ' the target's current inlines unchanged.
        If value.GetType IsNot GetType(String) Then Return Binding.DoNothing

        Dim InLines As New List(Of Inline)

        WPF2.Parse(CStr(value), InLines, "sub", 12)
        Return InLines
    End Function

    Function ConvertBack(value As Object, targetType As Type, parameter As Object, culture As CultureInfo) As Object Implements IValueConverter.ConvertBack
        'return null here to prevent the textbox update the textblock of cell
        Return Binding.DoNothing
    End Function
End Class

''' <summary>
''' Builds one tooltip-style text from all validation errors: "Issues:" followed by a line per
''' distinct severity and message pair.
''' </summary>
Public Class ErrorCollectionConverter
    Implements IValueConverter

    Public Function Convert(value As Object, targetType As System.Type, parameter As Object, culture As System.Globalization.CultureInfo) As Object Implements IValueConverter.Convert
        Try

            ' A value that is not a ValidationError collection yields Nothing rather than a
            ' message.
            Dim Errors = TryCast(value, ReadOnlyObservableCollection(Of ValidationError))
            If Errors Is Nothing Then
                Return Nothing
            End If

            ' Create a list to store error messages
            Dim errorMessages = New List(Of String)()

            For Each err As ValidationError In Errors
                ' If any ErrorContent is not a CustomErrorType, this cast throws and the catch
                ' below returns Nothing for the whole message.
                Dim CustomError = CType(err.ErrorContent, CustomErrorType)
                ' Each entry starts with a newline, so the joined result puts "Issues:" on its own
                ' first line and each error on a line of its own.
                errorMessages.Add(String.Format("{0} - {1}: {2}", Environment.NewLine, CustomError.Severity, CustomError.ValidationMessage))
            Next

            ' Join all error messages into a single string
            Dim combinedMessage As String = "Issues:"
            ' Distinct drops repeats while keeping first-seen order. For example, two identical
            ' Error messages from different rules appear once.
            For Each msg As String In errorMessages.Distinct()
                combinedMessage &= msg
            Next
            ' Return the combined message
            Return combinedMessage
        Catch ex As Exception
            Return Nothing
        End Try
    End Function

    Public Function ConvertBack(value As Object, targetType As System.Type, parameter As Object, culture As System.Globalization.CultureInfo) As Object Implements IValueConverter.ConvertBack
        Return Binding.DoNothing
    End Function
End Class

''' <summary>
''' Chooses the border value for the most severe error, taken as the lowest Severity number across
''' the collection.
''' </summary>
Public Class ErrorColorCollectionConverter
    Implements IValueConverter

    Public Function Convert(value As Object, targetType As System.Type, parameter As Object, culture As System.Globalization.CultureInfo) As Object Implements IValueConverter.Convert
        Try
            Dim Errors = TryCast(value, ReadOnlyObservableCollection(Of ValidationError))
            If Errors Is Nothing Then
                ' A missing or wrong-typed value is shown with the Error border, the same as a
                ' failed cast in the catch.
                Return CustomErrorType.BorderColor(Severity.Error)
            End If
            ' 99 is the starting value, so any real severity below it replaces it. An empty
            ' collection keeps 99, and that number is what gets cast to Severity.
            Dim LevelMax As Integer = 99
            For Each err As ValidationError In Errors
                Dim CustomError = CType(err.ErrorContent, CustomErrorType)
                ' Keeps the minimum. For example, severities 2, 0 and 1 leave LevelMax at 0.
                If CustomError.Severity < LevelMax Then
                    LevelMax = CustomError.Severity
                End If
            Next
            Return CustomErrorType.BorderColor(CType(LevelMax, Severity))
        Catch ex As Exception
            Return CustomErrorType.BorderColor(Severity.Error)
        End Try
    End Function

    Public Function ConvertBack(value As Object, targetType As System.Type, parameter As Object, culture As System.Globalization.CultureInfo) As Object Implements IValueConverter.ConvertBack
        Return Binding.DoNothing
    End Function
End Class

''' <summary>
''' Returns a Boolean telling whether the background should be overridden: true when the lowest
''' severity is at or below CustomErrorType.BackGroundColorLevel.
''' </summary>
Public Class ErrorBackgroundOverrideConverter
    Implements IValueConverter

    Public Function Convert(value As Object, targetType As System.Type, parameter As Object, culture As System.Globalization.CultureInfo) As Object Implements IValueConverter.Convert
        Try
            ' Only Nothing gives False directly. A value of another type makes the CType below
            ' throw, and the catch then returns True.
            If value Is Nothing Then
                Return False
            End If
            Dim Errors = CType(value, ReadOnlyObservableCollection(Of ValidationError))
            Dim LevelMax As Integer = 99
            For Each err As ValidationError In Errors
                Dim CustomError = CType(err.ErrorContent, CustomErrorType)
                If CustomError.Severity < LevelMax Then
                    LevelMax = CustomError.Severity
                End If
            Next
            ' For example, if BackGroundColorLevel were 1, a lowest severity of 0 or 1 gives True
            ' and 2 gives False.
            Return LevelMax <= CustomErrorType.BackGroundColorLevel
        Catch ex As Exception
            ' Any failure, including a non-CustomErrorType ErrorContent, turns the override on.
            Return True
        End Try
    End Function

    Public Function ConvertBack(value As Object, targetType As System.Type, parameter As Object, culture As System.Globalization.CultureInfo) As Object Implements IValueConverter.ConvertBack
        Return Binding.DoNothing
    End Function
End Class

''' <summary>
''' Same minimum-severity scan as the border converter, but it maps the result through
''' BackGroundColor instead.
''' </summary>
Public Class ErrorBackgroundColorConverter
    Implements IValueConverter

    Public Function Convert(value As Object, targetType As System.Type, parameter As Object, culture As System.Globalization.CultureInfo) As Object Implements IValueConverter.Convert
        Try
            Dim Errors = TryCast(value, ReadOnlyObservableCollection(Of ValidationError))
            If Errors Is Nothing Then
                Return CustomErrorType.BackGroundColor(Severity.Error)
            End If
            Dim LevelMax As Integer = 99
            For Each err As ValidationError In Errors
                Dim CustomError = CType(err.ErrorContent, CustomErrorType)
                If CustomError.Severity < LevelMax Then
                    LevelMax = CustomError.Severity
                End If
            Next

            ' As with the border converter, an empty collection passes 99 cast to Severity.
            Return CustomErrorType.BackGroundColor(CType(LevelMax, Severity))
        Catch ex As Exception
            Return CustomErrorType.BackGroundColor(Severity.Error)
        End Try
    End Function

    Public Function ConvertBack(value As Object, targetType As System.Type, parameter As Object, culture As System.Globalization.CultureInfo) As Object Implements IValueConverter.ConvertBack
        Return Binding.DoNothing
    End Function
End Class

''' <summary>
''' Inherit from TextBlock the Inline property especially for scripting texts.
''' </summary>
Public Class ScriptTextBlock
    Inherits TextBlock

    ''' <summary>
    ''' A new dependency property, so a binding can target the inline collection. TextBlock.Inlines
    ''' itself is a plain collection property and cannot be bound.
    ''' </summary>
    Public Shared ReadOnly InlinesProperty As DependencyProperty =
        DependencyProperty.Register("Inlines",
                                    GetType(IEnumerable(Of Inline)),
                                    GetType(ScriptTextBlock),
                                    New PropertyMetadata(Nothing, AddressOf OnInlinesChanged))

    ''' <summary>
    ''' Each new value fully replaces the TextBlock's inlines, including any Run created by an
    ''' earlier Text assignment; a Nothing value only clears them.
    ''' </summary>
    Private Shared Sub OnInlinesChanged(d As DependencyObject, e As DependencyPropertyChangedEventArgs)
        Dim text = TryCast(d, TextBlock)
        text?.Inlines?.Clear()
        If e.NewValue IsNot Nothing Then text?.Inlines?.AddRange(DirectCast(e.NewValue, IEnumerable))
    End Sub
End Class

Public Module WPF2
    ''' <summary>
    ''' Looks up three named parts of the toolbar's template and paints the ones found LightCyan. A
    ''' part the template lacks is skipped. The template must already be applied for FindName to
    ''' return anything.
    ''' </summary>
    Sub UpdateStyle(ByVal toolBar As ToolBar)

        Dim g As Grid = TryCast(toolBar.Template.FindName("OverflowGrid", toolBar), Grid)
        If g IsNot Nothing Then
            g.Background = Brushes.LightCyan
        End If

        Dim b As Primitives.ToggleButton = TryCast(toolBar.Template.FindName("OverflowButton", toolBar), Primitives.ToggleButton)
        If b IsNot Nothing Then
            b.Background = Brushes.LightCyan
        End If

        Dim p As Primitives.ToolBarOverflowPanel = TryCast(toolBar.Template.FindName("PART_ToolBarOverflowPanel", toolBar), Primitives.ToolBarOverflowPanel)
        If p IsNot Nothing Then
            p.Background = Brushes.LightCyan
        End If
    End Sub
    ''' <summary>
    ''' The text box spans one column; the combo, check and toggle variants below span two. All of
    ''' them use UI.HeaderColor as the border background.
    ''' </summary>
    Sub AddTextBoxToCell(_Grid As Grid, ByRef UI As IEntry, ByVal RowIndex As Integer, ByVal ColIndex As Integer, ByVal IsBorder As Boolean)
        Dim Obj = New TextBox With {
            .Style = UI.TextBoxStyle
        }
        ' Handled through AddHandler at preview time, so clicks reach
        ' TextBoxValidator.SelectAllOnPreviewMouseLeftButtonDown before the text box processes
        ' them.
        Obj.AddHandler(UIElement.PreviewMouseDownEvent, New MouseButtonEventHandler(AddressOf TextBoxValidator.SelectAllOnPreviewMouseLeftButtonDown))
        Obj.SetBinding(TextBox.TextProperty, UI.Binding)
        AddObjToGridCell(_Grid, Obj, RowIndex, ColIndex, IsBorder, 1, UI.HeaderColor)
    End Sub
    Sub AddComboToCell(_Grid As Grid, ByRef UI As IEntry, ByVal RowIndex As Integer, ByVal ColIndex As Integer, ByVal IsBorder As Boolean)

        ' The style is derived from the "UIComboBox" resource plus the entry's enabled and tooltip
        ' setters (see GetStyles).
        Dim myStyle As Style = GetStyles(GetType(ComboBox), "UIComboBox", UI)
        Dim Obj = New ComboBox With {
            .Style = myStyle
        }
        Obj.SetBinding(ComboBox.SelectedValueProperty, UI.Binding)
        ' Both the selected value and the item list come from the entry's bindings, so the list
        ' follows the source.
        Obj.SetBinding(ComboBox.ItemsSourceProperty, UI.BindItemSource)
        AddObjToGridCell(_Grid, Obj, RowIndex, ColIndex, IsBorder, 2, UI.HeaderColor)
    End Sub
    Sub AddCheckToCell(_Grid As Grid, ByRef UI As IEntry, ByVal RowIndex As Integer, ByVal ColIndex As Integer, ByVal IsBorder As Boolean)

        Dim myStyle As Style = GetStyles(GetType(CheckBox), "UICheckBox", UI)
        Dim Obj = New CheckBox With {
            .Style = myStyle
        }
        Obj.SetBinding(CheckBox.IsCheckedProperty, UI.Binding)
        AddObjToGridCell(_Grid, Obj, RowIndex, ColIndex, IsBorder, 2, UI.HeaderColor)
    End Sub

    Sub AddButtonToCell(_Grid As Grid, UI As IEntry, ByVal RowIndex As Integer, ByVal ColIndex As Integer, ByVal IsBorder As Boolean)

        Dim myStyle As Style = GetStyles(GetType(ToggleButton), "UIToggleButton", UI)
        Dim Obj = New ToggleButton With {
            .Style = myStyle
        }
        ' Content and command are bound by path names taken from the entry, resolved against the
        ' element's DataContext.
        Obj.SetBinding(ToggleButton.ContentProperty, New Binding(UI.Source))
        Obj.SetBinding(ToggleButton.CommandProperty, New Binding(UI.PassingMethod))
        AddObjToGridCell(_Grid, Obj, RowIndex, ColIndex, IsBorder, 2, UI.HeaderColor)
    End Sub
    ''' <summary>
    ''' Recursive splitter. For "a&lt;sub&gt;2&lt;/sub&gt;b" with alt "sub", splitting on
    ''' "&lt;sub&gt;" gives "a" and "2&lt;/sub&gt;b". "a" becomes a plain Run. The second piece
    ''' splits on "&lt;/sub&gt;" into "2", which becomes a Run at fontSizeScript with Subscript
    ''' alignment, and "b", a plain Run. Text with only &lt;sup&gt; falls to the later branch and is
    ''' parsed again with alt "sup".
    ''' </summary>
    Sub Parse(TextContent As String, InLines As List(Of Inline), alt As String, Optional ByVal fontSizeScript As Double = 12)
        If TextContent?.Contains("<" + alt + ">") Then
            ' At most 99 pieces are split; any later text stays inside the last piece. Empty
            ' pieces add no Run, so adjacent tags produce no empty Runs.
            Dim parts As String() = TextContent.Split(New String() {"<" + alt + ">"}, 99, StringSplitOptions.None)

            'first part before sub
            If parts.Count > 0 AndAlso parts(0).Length > 0 Then
                ' A leading piece may still hold the other tag kind, so it is parsed again with
                ' that tag.
                If parts(0).Contains("<sub>") Then
                    Parse(parts(0), InLines, "sub", fontSizeScript)
                ElseIf parts(0).Contains("<sup>") Then
                    Parse(parts(0), InLines, "sup", fontSizeScript)
                Else
                    InLines.Add(New Run(parts(0)))
                End If
            End If

            'middle part
            If parts.Count > 1 Then
                For i As Integer = 1 To parts.Count - 1
                    Dim iPart As String = parts(i)
                    ' Empty entries are dropped here, so a tag closed at once, as in
                    ' "<sub></sub>", adds no scripted Run.
                    Dim subParts As String() = iPart.Split(New String() {"</" + alt + ">"}, 99, StringSplitOptions.RemoveEmptyEntries)
                    ' Chosen from alt, so a recursive call with "sup" raises the text while "sub"
                    ' lowers it.
                    Dim va As BaselineAlignment = If(alt = "sub", BaselineAlignment.Subscript, BaselineAlignment.Superscript)
                    If subParts.Count > 0 Then
                        InLines.Add(New Run(subParts(0)) With {.FontSize = fontSizeScript, .BaselineAlignment = va})
                    End If
                    If subParts.Count > 1 Then
                        ' Text after a closing tag may open another script, including the other
                        ' kind, so it goes back through Parse.
                        If subParts(1).Contains("<sub>") Then
                            Parse(subParts(1), InLines, "sub", fontSizeScript)
                        ElseIf subParts(1).Contains("<sup>") Then
                            Parse(subParts(1), InLines, "sup", fontSizeScript)
                        Else
                            InLines.Add(New Run(subParts(1)))
                        End If
                    End If
                Next
            End If

        ElseIf TextContent?.Contains("<sub>") Then
            Parse(TextContent, InLines, "sub", fontSizeScript)
        ElseIf TextContent?.Contains("<sup>") Then
            Parse(TextContent, InLines, "sup", fontSizeScript)
        Else
            ' With no tags at all, the whole text, Nothing included, becomes a single plain Run.
            InLines.Add(New Run(TextContent))
        End If

    End Sub
    ''' <summary>
    ''' Builds the inlines once at creation time, so later changes to the source string are not
    ''' shown; the dynamic variant below binds instead.
    ''' </summary>
    Sub AddTextBlockToCell(_Grid As Grid, TextContent As String, ByVal RowIndex As Integer, ByVal ColIndex As Integer, ByVal IsBorder As Boolean, BackgroundColor As Brush, Optional ByVal fontSizeScript As Double = 12)

        Dim InLines As New List(Of Inline)

        Parse(TextContent, InLines, "sub", fontSizeScript)

        Dim Obj = New TextBlock
        Obj.Inlines.AddRange(InLines)
        AddObjToGridCell(_Grid, Obj, RowIndex, ColIndex, IsBorder, 1, BackgroundColor)
    End Sub
    Sub AddTextBlockDynamicToCell(_Grid As Grid, UIStatic As String, UIDynamic As String, ByVal RowIndex As Integer, ByVal ColIndex As Integer, ByVal IsBorder As Boolean, BackgroundColor As Brush)

        ' Text shows UIStatic until the binding delivers a value; OnInlinesChanged then clears
        ' that run and inserts the parsed inlines.
        Dim Obj = New ScriptTextBlock
        Obj.Text = UIStatic
        Obj.Style = DirectCast(Application.Current?.TryFindResource("ScriptTextBlock"), Style)
        ' Removes the red validation adornment, and the binding below turns off every validation
        ' route.
        System.Windows.Controls.Validation.SetErrorTemplate(Obj, Nothing)

        ' One-way binding on path UIDynamic that updates on each property change.
        ' WPFInlineConverter turns the string into inlines for InlinesProperty.
        Dim b As New Binding(UIDynamic) With {
                .UpdateSourceTrigger = UpdateSourceTrigger.PropertyChanged,
                .NotifyOnValidationError = False,
                .ValidatesOnExceptions = False,
                .ValidatesOnDataErrors = False,
                .Converter = New WPFInlineConverter,
                .Mode = BindingMode.OneWay
                }

        Obj.SetBinding(ScriptTextBlock.InlinesProperty, b)
        AddObjToGridCell(_Grid, Obj, RowIndex, ColIndex, IsBorder, 1, BackgroundColor)
    End Sub
    ''' <summary>
    ''' Title row: red text on light green, always bordered and spanning four columns.
    ''' </summary>
    Sub AddTitleToCell(_Grid As Grid, UI As IEntry, ByVal RowIndex As Integer, ByVal ColIndex As Integer)
        Dim Obj = New TextBlock With {
            .Text = UI.Description,
            .ToolTip = UI.ToolTip,
            .Foreground = Brushes.Red,
            .Background = Brushes.LightGreen,
            .TextAlignment = TextAlignment.Left,
            .HorizontalAlignment = HorizontalAlignment.Stretch,
            .Margin = New Thickness(1),
            .Padding = New Thickness(9, 4, 9, 4)
        }
        AddObjToGridCell(_Grid, Obj, RowIndex, ColIndex, True, 4, Brushes.LightGreen)
    End Sub

    ''' <summary>
    ''' Same layout as the title, but black on white.
    ''' </summary>
    Sub AddDescriptionToCell(_Grid As Grid, UI As IEntry, ByVal RowIndex As Integer, ByVal ColIndex As Integer)
        Dim Obj = New TextBlock With {
            .Text = UI.Description,
            .ToolTip = UI.ToolTip,
            .Foreground = Brushes.Black,
            .Background = Brushes.White,
            .TextAlignment = TextAlignment.Left,
            .HorizontalAlignment = HorizontalAlignment.Stretch,
            .Margin = New Thickness(1),
            .Padding = New Thickness(9, 4, 9, 4)
        }
        AddObjToGridCell(_Grid, Obj, RowIndex, ColIndex, True, 4, Brushes.White)
    End Sub

    ''' <summary>
    ''' Returns a style for objType based on the named application resource, with the entry's
    ''' enabled and tooltip setters added. Without an Application (for example, in a designer or a
    ''' test), an empty Style is returned instead.
    ''' </summary>
    Function GetStyles(objType As Type, styleTemplate As String, UI As IEntry) As Style
        If Application.Current Is Nothing Then Return New Style
        ' TryFindResource gives Nothing when the key is missing, and the new style then has no
        ' base style.
        Dim BaseStyle As Style = DirectCast(Application.Current.TryFindResource(styleTemplate), Style)
        Dim nStyle As New Style(objType, BaseStyle)
        With nStyle
            .Setters.Add(UI.EnabledSetter)
            .Setters.Add(UI.ToolTipSetter)
        End With
        Return nStyle
    End Function

    ''' <summary>
    ''' Places Obj at RowIndex/ColIndex with a column span when SpanCols is above 1. When IsBorder
    ''' is set, a light-gray Border with BackgroundColor is placed in the same cells.
    ''' </summary>
    Private Sub AddObjToGridCell(_Grid As Grid, Obj As UIElement, ByVal RowIndex As Integer, ByVal ColIndex As Integer, ByVal IsBorder As Boolean, ByVal SpanCols As Integer, BackgroundColor As Brush)
        If IsBorder Then
            Dim b As New System.Windows.Controls.Border With {
                .BorderThickness = New Thickness(0.5),
                .BorderBrush = Brushes.LightGray,
                .Background = BackgroundColor
            }
            Grid.SetRow(b, RowIndex)
            Grid.SetColumn(b, ColIndex)
            If SpanCols > 1 Then
                Grid.SetColumnSpan(b, SpanCols)
            End If
            ' The border is added before Obj, so at equal Z-index it renders underneath and acts
            ' as the cell background.
            _Grid.Children.Add(b)

        End If

        Grid.SetRow(Obj, RowIndex)
        Grid.SetColumn(Obj, ColIndex)
        If SpanCols > 1 Then
            Grid.SetColumnSpan(Obj, SpanCols)
        End If
        ' The grid takes Obj as a child. Adding an element that already has a parent throws, so
        ' each call needs a new control.
        _Grid.Children.Add(Obj)

    End Sub


End Module
