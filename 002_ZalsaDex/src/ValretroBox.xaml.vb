' A WPF dialog that stands in for the standard message box. It shows a caption, message text with
' clickable links, a chosen set of buttons with a default, a status image and the host program's
' icon, and it reports which button was pressed. Callers use the shared Show, which runs
' ShowInternal on the application dispatcher. ShowInternal builds the window, relabels the Yes, No
' and Cancel buttons, and blocks on ShowDialog. Each button handler stores its MessageBoxResult in
' the result field and closes the window. The shared constructor loads the icon once per process,
' and if that fails the app image is left as it is.
Imports System.Runtime.CompilerServices
Imports System.Windows
Imports System.Windows.Documents
Imports System.Windows.Media.Imaging
Imports System.Windows.Navigation
Imports System.Text.RegularExpressions
Imports System.Windows.Threading

Public Class ValretroBox
    ''' <summary>
    ''' Set only by the button handlers. If the window closes any other way, it keeps its default
    ''' value, MessageBoxResult.None, and ShowInternal returns that.
    ''' </summary>
    Private result As MessageBoxResult

    Private Shared Property IconSource As BitmapSource
    ''' <summary>
    ''' Runs once, before the first instance. It looks for the entry assembly's file in the
    ''' executing assembly's directory and extracts the icon associated with that file. Any
    ''' exception is swallowed, so IconSource stays Nothing and instances simply skip setting
    ''' AppImage.
    ''' </summary>
    Shared Sub New()
        Try
            Dim assemblyLocation As String = System.Reflection.Assembly.GetExecutingAssembly().CodeBase
            Dim uriBuilder As UriBuilder = New UriBuilder(assemblyLocation)
            ' CodeBase is a file URI, so UriBuilder is used to turn it into a file-system path
            ' before GetDirectoryName can work on it.
            Dim assemblyPath As String = uriBuilder.Path
            Dim directoryPath As String = System.IO.Path.GetDirectoryName(assemblyPath)
            ' With no entry assembly the name is empty, and Combine then yields just the
            ' directory. Any failure from that path ends in the empty Catch.
            Dim hostName As String = If(System.Reflection.Assembly.GetEntryAssembly()?.ManifestModule?.Name, "")
            Dim hostIconLocation As String = System.IO.Path.Combine(directoryPath, hostName)
            Dim windowsIcon As System.Drawing.Icon = System.Drawing.Icon.ExtractAssociatedIcon(hostIconLocation)
            ' Int32Rect.Empty takes the whole icon rather than a cropped region.
            IconSource = System.Windows.Interop.Imaging.CreateBitmapSourceFromHIcon(windowsIcon.Handle, System.Windows.Int32Rect.Empty, BitmapSizeOptions.FromEmptyOptions())
        Catch ex As Exception
        End Try
    End Sub

    Sub New(
        messageBoxText As String, Optional caption As String = "", Optional button As MessageBoxButton = MessageBoxButton.OK,
        Optional icon As MessageBoxImage = MessageBoxImage.None, Optional defaultResult As MessageBoxResult = MessageBoxResult.None)
        InitializeComponent()
        WPFHelpers.UpdateOwner(Me)

        titleText.Text = caption
        ' Fills the message block with plain text and Hyperlink inlines before the buttons are set
        ' up.
        ProcessLinkFromText(messageBoxText)

        ' Only the buttons in the requested set are made visible here. Any other button keeps the
        ' visibility it was given in markup.
        Select Case button
            Case MessageBoxButton.OK
                ButtonOK.Visibility = Visibility.Visible
            Case MessageBoxButton.OKCancel
                ButtonOK.Visibility = Visibility.Visible
                ButtonCancel.Visibility = Visibility.Visible
            Case MessageBoxButton.YesNo
                ButtonYes.Visibility = Visibility.Visible
                ButtonNo.Visibility = Visibility.Visible
            Case MessageBoxButton.YesNoCancel
                ButtonYes.Visibility = Visibility.Visible
                ButtonNo.Visibility = Visibility.Visible
                ButtonCancel.Visibility = Visibility.Visible
        End Select
        Select Case defaultResult
            Case MessageBoxResult.OK
                ButtonOK.IsDefault = True
            Case MessageBoxResult.No
                ButtonNo.IsDefault = True
            Case MessageBoxResult.Yes
                ButtonYes.IsDefault = True
            Case MessageBoxResult.Cancel
                ButtonCancel.IsDefault = True
            ' With no explicit default, the least committal visible choice gets Enter. For
            ' example, YesNoCancel defaults to Cancel, while YesNo, which has no Cancel, defaults
            ' to Yes.
            Case MessageBoxResult.None
                Select Case button
                    Case MessageBoxButton.OK
                        ButtonOK.IsDefault = True
                    Case MessageBoxButton.OKCancel
                        ButtonCancel.IsDefault = True
                    Case MessageBoxButton.YesNo
                        ButtonYes.IsDefault = True
                    Case MessageBoxButton.YesNoCancel
                        ButtonCancel.IsDefault = True
                End Select
        End Select

        ' MessageBoxImage.Warning, Error/Stop and Information share values with Exclamation, Hand
        ' and Asterisk, so they land in the same cases. Anything else collapses the image.
        Select Case icon
            Case MessageBoxImage.Exclamation
                SetImage("Exclamation.png")
            Case MessageBoxImage.Hand
                SetImage("Stop.png")
            Case MessageBoxImage.Question
                SetImage("Question.png")
            Case MessageBoxImage.Asterisk
                SetImage("Info.png")
            Case Else
                StatusImage.Visibility = Visibility.Collapsed
        End Select

        If IconSource IsNot Nothing Then
            AppImage.Source = IconSource
        End If
    End Sub
    Private Sub ValretroBox_Loaded(sender As Object, e As RoutedEventArgs) Handles Me.Loaded
        ' Set once the window has loaded, so it grows to fit the message and the visible buttons.
        SizeToContent = SizeToContent.WidthAndHeight
    End Sub

    Private Sub ProcessLinkFromText(messageBoxText As String)
        ' A fixed support mail address is turned into a mailto link. The second Replace collapses
        ' the doubled prefix created when the text already carried mailto:.
        messageBoxText = messageBoxText.Replace("support@company.example", "mailto:support@company.example").Replace("mailto:mailto:", "mailto:")
        ' The trailing \b makes the greedy \S+ back off to a word character, so a closing period
        ' or parenthesis after a link stays in the plain text.
        Dim regexObj As New Regex("\b(?:https?://|mailto:)\S+\b", RegexOptions.IgnoreCase Or RegexOptions.Compiled)

        Dim matchResults = regexObj.Matches(messageBoxText)
        Dim aryMatches = matchResults.Cast(Of Object).Select(Function(m) CType(m, Match)).Select(Function(m) m.Value).ToArray()
        Dim count = aryMatches.Count()

        If count = 0 Then
            message.Text = messageBoxText
        Else
            ' Splitting on the matched strings gives one more piece than there are matches. Piece
            ' i is the text before match i, and the last piece is the tail added after the loop.
            ' For example, "A L1 B L2 C" yields three pieces, and the loop runs for i = 0 and 1.
            Dim arySplit = messageBoxText.Split(aryMatches, StringSplitOptions.None)
            For i = 0 To arySplit.Count() - 2 ' -2 to account for ending string/message
                message.Inlines.Add(arySplit(i))

                ' The display text drops the scheme and any query string. For a non-mail link, a
                ' "<title>" marker (no whitespace, so the regex keeps it inside the match)
                ' replaces the display text with what follows it, with %20 turned into spaces.
                Dim address = aryMatches(i).Replace("mailto:", "").Replace("http://", "").Replace("https://", "").Split("?".ToCharArray())(0)
                If (Not address.Contains("@")) Then
                    If address.Contains("<title>") Then
                        address = address.Split(New String() {"<title>"}, StringSplitOptions.None)(1).Replace("%20", " ")
                    End If
                End If

                ' The navigation target is everything before the title marker, so the title never
                ' reaches the Uri.
                Dim url = aryMatches(i).Split(New String() {"<title>"}, StringSplitOptions.None)(0)
                Dim link As New Hyperlink() With {.NavigateUri = New Uri(url)}
                link.Inlines.Add(address)
                ' The tooltip shows the real target, since the visible text may be a title.
                link.ToolTip = url
                AddHandler link.RequestNavigate, AddressOf Hyperlink_RequestNavigate

                message.Inlines.Add(link)
            Next

            message.Inlines.Add(arySplit(arySplit.Count() - 1))
        End If
    End Sub
    ''' <summary>
    ''' Walks the finished inlines and detaches the handler from each Hyperlink added by
    ''' ProcessLinkFromText.
    ''' </summary>
    Private Sub Window_Closed(sender As Object, e As EventArgs) Handles Me.Closed
        ' Unregister any event handlers here to avoid memory leaks.
        For Each element As Inline In message.Inlines
            If TypeOf element Is Hyperlink Then
                RemoveHandler CType(element, Hyperlink).RequestNavigate, AddressOf Hyperlink_RequestNavigate
            End If
        Next
    End Sub
    Private Sub Hyperlink_RequestNavigate(sender As Object, e As RequestNavigateEventArgs)
        ' Hands the link string to Process.Start, which opens it with whatever program the system
        ' associates with it, such as a browser or mail client.
        Process.Start(e.Uri.ToString())
    End Sub
    Private Sub SetImage(name As String)
        ' A pack URI into the ZalsaDex assembly's embedded resources. Only the file name varies
        ' with the chosen icon.
        Dim myUri As New Uri("pack://application:,,,/ZalsaDex;component/Forms/ValretroBox/Icons/" & name)
        Dim myBitmapImage As New BitmapImage(myUri)
        StatusImage.Source = myBitmapImage
    End Sub

    '''<summary>Shows a message box with the given message, caption, buttons, icon, and default button.</summary>
    ''' <param name="messageBoxText">The message text to show to the user.</param>
    ''' <param name="caption">Optional caption of the message box.</param>
    ''' <param name="button">What buttons to show on the message box.</param>
    ''' <param name="icon">The icon to show on the message box.</param>
    ''' <param name="defaultResult">Which message box result, if any, to act as the default choice.</param>
    ''' <returns>A MessageBoxResult indicating user selection.</returns>
    Shared Function Show(
        messageBoxText As String, Optional caption As String = "", Optional button As MessageBoxButton = MessageBoxButton.OK,
        Optional icon As MessageBoxImage = MessageBoxImage.None, Optional DefaultResult As MessageBoxResult = MessageBoxResult.None,
        Optional YesButtonText As String = "Yes",
        Optional NoButtonText As String = "No",
        Optional CancelButtonText As String = "Cancel"
    ) As MessageBoxResult
        ' Dispatcher.Invoke runs the dialog synchronously on the UI thread. Show can therefore be
        ' called from a worker thread, and that caller waits until the dialog closes and receives
        ' its result.
        Return System.Windows.Application.Current.Dispatcher.Invoke(Of MessageBoxResult)(Function() ShowInternal(messageBoxText, caption, button, icon, DefaultResult, YesButtonText, NoButtonText, CancelButtonText))
    End Function
    Private Shared Function ShowInternal(
        messageBoxText As String, Optional caption As String = "", Optional button As MessageBoxButton = MessageBoxButton.OK,
        Optional icon As MessageBoxImage = MessageBoxImage.None, Optional DefaultResult As MessageBoxResult = MessageBoxResult.None,
        Optional YesButtonText As String = "Yes",
        Optional NoButtonText As String = "No",
        Optional CancelButtonText As String = "Cancel") As MessageBoxResult

        ' The constructor leaves button captions alone, so the custom texts are applied afterward,
        ' including to buttons that stay hidden.
        Dim win = New ValretroBox(messageBoxText, caption, button, icon, DefaultResult)
        With win
            .ButtonYes.Content = YesButtonText
            .ButtonNo.Content = NoButtonText
            .ButtonCancel.Content = CancelButtonText
        End With
        ' Blocks until a button handler or the user closes the window, and only then is result
        ' read.
        win.ShowDialog()
        Return win.result
    End Function
    Private Sub ButtonOK_Click(sender As Object, e As RoutedEventArgs) Handles ButtonOK.Click
        ' Each handler records its result before Close, so ShowInternal sees it once ShowDialog
        ' returns.
        result = MessageBoxResult.OK
        Close()
    End Sub

    Private Sub ButtonYes_Click(sender As Object, e As RoutedEventArgs) Handles ButtonYes.Click
        result = MessageBoxResult.Yes
        Close()
    End Sub

    Private Sub ButtonNo_Click(sender As Object, e As RoutedEventArgs) Handles ButtonNo.Click
        result = MessageBoxResult.No
        Close()
    End Sub

    Private Sub ButtonCancel_Click(sender As Object, e As RoutedEventArgs) Handles ButtonCancel.Click
        result = MessageBoxResult.Cancel
        Close()
    End Sub

    Private Sub Header_MouseDown(sender As Object, e As Input.MouseButtonEventArgs) Handles Header.MouseDown
        ' The header serves as the drag handle for moving the window.
        MyBase.DragMove()
    End Sub
End Class
