''' <summary>
''' Tool-tip content for a toolbar button: the header in bold, the description below it and the
''' keyboard shortcut last. Font is the header's font family, HelpFont that of the other lines.
''' </summary>
Public Class UCToolTip
    Inherits UserControl

    Private ReadOnly HeaderText As New TextBlock With {.FontWeight = FontWeights.Bold, .FontSize = 14}
    Private ReadOnly DescriptionText As New TextBlock With {.TextWrapping = TextWrapping.Wrap, .MaxWidth = 300, .Margin = New Thickness(0, 4, 0, 0)}
    Private ReadOnly ShortcutText As New TextBlock With {.Margin = New Thickness(0, 4, 0, 0), .FontStyle = FontStyles.Italic}

    Sub New()
        Dim panel As New StackPanel With {.Margin = New Thickness(2)}
        panel.Children.Add(HeaderText)
        panel.Children.Add(DescriptionText)
        panel.Children.Add(ShortcutText)
        Content = panel
    End Sub

    Public Property Header As String
        Get
            Return HeaderText.Text
        End Get
        Set(value As String)
            HeaderText.Text = value
        End Set
    End Property

    Public Property Description As String
        Get
            Return DescriptionText.Text
        End Get
        Set(value As String)
            DescriptionText.Text = value
        End Set
    End Property

    ''' <summary>
    ''' Shown as "Shortcut: Ctrl+W"; an empty shortcut hides the line.
    ''' </summary>
    Public Property Shortcut As String
        Get
            Return _Shortcut
        End Get
        Set(value As String)
            _Shortcut = value
            ShortcutText.Text = If(String.IsNullOrEmpty(value), "", $"Shortcut: {value}")
            ShortcutText.Visibility = If(String.IsNullOrEmpty(value), Visibility.Collapsed, Visibility.Visible)
        End Set
    End Property
    Private _Shortcut As String

    Public Property Font As FontFamily
        Get
            Return HeaderText.FontFamily
        End Get
        Set(value As FontFamily)
            HeaderText.FontFamily = value
        End Set
    End Property

    Public Property HelpFont As FontFamily
        Get
            Return DescriptionText.FontFamily
        End Get
        Set(value As FontFamily)
            DescriptionText.FontFamily = value
            ShortcutText.FontFamily = value
        End Set
    End Property
End Class
