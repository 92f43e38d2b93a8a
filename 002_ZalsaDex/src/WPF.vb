' Keyboard-modifier tests on a KeyEventArgs, two depth-first searches of the visual tree, and a
' conversion from a System.Drawing bitmap to a frozen WPF image. Each modifier test builds on
' IsKeyDown, and each two-argument overload needs the modifier and the given key down together.
' Both searches walk VisualTreeHelper children, so they see only elements already in the visual
' tree.
Imports System.Windows
Imports System.Windows.Controls
Imports System.Windows.Media
Imports System.Windows.Input
Imports System.Drawing

Public Module WPF
    ''' <summary>
    ''' Reads the live state of the event's keyboard device rather than e.Key, so it also reports
    ''' keys held down from before this event, such as a modifier.
    ''' </summary>
    Function IsKeyDown(e As KeyEventArgs, key As Key) As Boolean
        Return e.KeyboardDevice.IsKeyDown(key)
    End Function


    Function IsAltDown(e As KeyEventArgs) As Boolean
        Return IsKeyDown(e, Key.LeftAlt) OrElse IsKeyDown(e, Key.RightAlt)
    End Function

    ''' <summary>
    ''' For example, with Alt+F this is true only while an Alt key and F are both down; either Alt
    ''' key counts.
    ''' </summary>
    Function IsAltDown(e As KeyEventArgs, key As Key) As Boolean
        Return IsAltDown(e) AndAlso IsKeyDown(e, key)
    End Function

    Function IsShiftDown(e As KeyEventArgs) As Boolean
        Return IsKeyDown(e, Key.LeftShift) OrElse IsKeyDown(e, Key.RightShift)
    End Function

    Function IsShiftDown(e As KeyEventArgs, key As Key) As Boolean
        Return IsShiftDown(e) AndAlso IsKeyDown(e, key)
    End Function

    Function IsCtrlDown(e As KeyEventArgs) As Boolean
        Return IsKeyDown(e, Key.LeftCtrl) OrElse IsKeyDown(e, Key.RightCtrl)
    End Function

    Function IsCtrlDown(e As KeyEventArgs, key As Key) As Boolean
        Return IsCtrlDown(e) AndAlso IsKeyDown(e, key)
    End Function

    ''' <summary>
    ''' Searches depth-first in child order and returns the first match. With a null or empty name,
    ''' the first T found wins. With a name, the T must also be a FrameworkElement with exactly that
    ''' Name; a T with another name has its own subtree searched. Returns Nothing for a null parent
    ''' or when nothing matches.
    ''' </summary>
    Public Function FindChild(Of T As DependencyObject)(parent As DependencyObject, childName As String) As T
        If parent Is Nothing Then Return Nothing
        Dim foundChild As T = Nothing
        Dim childrenCount = VisualTreeHelper.GetChildrenCount(parent)
        For i As Integer = 0 To childrenCount - 1 Step 1
            Dim child = VisualTreeHelper.GetChild(parent, i)
            Dim childType = TryCast(child, T)
            ' Children that are not T, and T children with the wrong name, are searched further.
            If childType Is Nothing Then
                foundChild = FindChild(Of T)(child, childName)
                If foundChild IsNot Nothing Then
                    Exit For
                End If
            ElseIf Not String.IsNullOrEmpty(childName) Then
                Dim frameworkElement = TryCast(child, FrameworkElement)
                If frameworkElement IsNot Nothing AndAlso frameworkElement.Name = childName Then
                    foundChild = CType(child, T)
                    Exit For
                Else
                    foundChild = FindChild(Of T)(child, childName)
                    If foundChild IsNot Nothing Then Exit For
                End If
            Else
                foundChild = CType(child, T)
                Exit For
            End If
        Next
        Return foundChild
    End Function
    ''' <summary>
    ''' Matches by Name alone, whatever the type. A non-matching child's whole subtree is searched
    ''' before its next sibling, and the first named match ends the search.
    ''' </summary>
    Public Function GetChildControl(parentObject As DependencyObject, childName As String) As UIElement
        Dim childControl As UIElement = Nothing
        If parentObject IsNot Nothing Then
            For i As Integer = 0 To VisualTreeHelper.GetChildrenCount(parentObject) - 1 Step 1
                Dim child = VisualTreeHelper.GetChild(parentObject, i)

                If TypeOf child Is FrameworkElement AndAlso DirectCast(child, FrameworkElement).Name = childName Then
                    childControl = TryCast(child, UIElement)
                    Exit For
                Else
                    childControl = GetChildControl(child, childName)
                    If childControl IsNot Nothing Then
                        Exit For
                    End If
                End If
            Next
        End If
        Return childControl
    End Function
    ''' <summary>
    ''' Encodes the GDI+ bitmap as PNG in memory, then decodes it as a WPF BitmapImage; a Nothing
    ''' source gives Nothing.
    ''' </summary>
    <Runtime.CompilerServices.Extension()>
    Public Function ToBitmapImage(source As Bitmap) As System.Windows.Media.Imaging.BitmapImage
        If source Is Nothing Then Return Nothing

        Dim runtimeBitmap = New System.Windows.Media.Imaging.BitmapImage()

        Using stream = New System.IO.MemoryStream()
            ' Saving leaves the stream at its end, which is why it is rewound before WPF reads
            ' from it.
            source.Save(stream, System.Drawing.Imaging.ImageFormat.Png)
#Disable Warning CA2202 ' Do not dispose objects multiple times
            ' To fix exception "ObjectDisposedException" in BitmapImage.StreamSource_CacheOption_OnDemand
            ' See https://docs.microsoft.com/en-us/dotnet/framework/wpf/advanced/freezable-objects-overview
            ' And http://stackoverflow.com/q/6438728/3234163
            stream.Position = 0
            runtimeBitmap.BeginInit()
            runtimeBitmap.StreamSource = stream
            ' OnLoad makes EndInit read the whole image at once, so the bitmap no longer needs the
            ' stream after the Using block disposes it.
            runtimeBitmap.CacheOption = System.Windows.Media.Imaging.BitmapCacheOption.OnLoad
            runtimeBitmap.EndInit()
            ' A frozen image is immutable and can be used from threads other than the one that
            ' created it.
            runtimeBitmap.Freeze()
#Enable Warning CA2202 ' Do not dispose objects multiple times
        End Using

        Return runtimeBitmap
    End Function
End Module
