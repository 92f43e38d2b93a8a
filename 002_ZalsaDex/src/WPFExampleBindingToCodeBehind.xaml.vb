' Code-behind class paired with its XAML markup, declaring no members.
Imports System.Windows.Markup

Public Class WPFExampleBindingToCodeBehind

End Class
