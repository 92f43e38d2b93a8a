Imports System.Windows
Imports System.Windows.Controls
Imports System.Windows.Data
Imports System.Windows.Documents

''' <summary>
''' Define in a TextBlock Control an Inline's collection property for data binding reason (XMAL, etc.).
''' </summary>
Module TextBlockExtensions
    ''' <summary>
    ''' Inline's collection property.
    ''' </summary>
    Public ReadOnly BindableInlinesProperty As DependencyProperty =
        DependencyProperty.RegisterAttached(
            "BindableInlines",
            GetType(IEnumerable(Of Inline)),
            GetType(TextBlockExtensions),
            New PropertyMetadata(Nothing, AddressOf OnBindableInlinesChanged))

    ''' <summary>
    ''' Get the Inline's collection associated with the specified dependency object.
    ''' </summary>
    ''' <param name="obj">Dependency object.</param>
    ''' <returns>Inline's collection.</returns>
    Public Function GetBindableInlines(obj As DependencyObject) As IEnumerable(Of Inline)
        Return DirectCast(obj.GetValue(BindableInlinesProperty), IEnumerable(Of Inline))
    End Function
    Public Sub SetBindableInlines(obj As DependencyObject, value As IEnumerable(Of Inline))
        obj.SetValue(BindableInlinesProperty, value)
    End Sub
    ''' <summary>
    ''' Non-TextBlock targets are ignored. Existing inlines are cleared first, so each new
    ''' collection replaces the old content instead of adding to it.
    ''' </summary>
    Private Sub OnBindableInlinesChanged(d As DependencyObject, e As DependencyPropertyChangedEventArgs)
        Dim text = TryCast(d, TextBlock)
        text?.Inlines?.Clear()
        If e.NewValue IsNot Nothing Then text?.Inlines?.AddRange(DirectCast(e.NewValue, IEnumerable))
    End Sub
End Module
