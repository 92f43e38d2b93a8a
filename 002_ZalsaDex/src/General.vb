Imports System.Windows
Imports System.Windows.Controls
Imports System.Windows.Media

Public Module General

#Region " GetTabColor "
	''' <summary>
	''' Resolved once, on first use of this module, by walking the TabItem style, so later style
	''' changes are not picked up. Application.Current must exist by then.
	''' </summary>
	Private ReadOnly BaseStyle As Brush = GetValueFromStyle(GetType(TabItem), Control.BackgroundProperty)

	''' <summary>
	''' Corresponding color of the leve of errors for the parent tab tab
	''' </summary>
	''' <param name="item"></param>
	''' <returns></returns>
	''' <remarks>Check for error condition</remarks>
	Public Function GetTabColor(item As IValidation) As Brush
		' if we can't find the coding then we go back to the default
		If item Is Nothing Then Return BaseStyle

		Try
			' The Error severity check comes before HasErrors, so real errors show pink even
			' when lesser issues are also present.
			If item.HasErrorType(Severity.Error) Then Return Brushes.LightPink
			If item.HasErrors Then Return Brushes.Orange
			Return BaseStyle
		Catch ex As Exception
			' Only the master user breaks into the debugger here. Everyone else silently gets
			' the default colour.
			If Valretro_ApplicationInfo.IsValretroMasterUser Then Stop
			Return BaseStyle    'add exception handling to avoid crash.
		End Try

	End Function

	''' <summary>
	''' Change the color a of element if it is valid
	''' </summary>
	''' <param name="uI"></param>
	''' <param name="item"></param>
	''' <param name="Validate"></param>
	''' <remarks></remarks>
	<Runtime.CompilerServices.Extension()>
	Public Sub TabColor(uI As Control, item As IValidation, Optional Validate As Boolean = False)

		'nothing is applied
		If uI Is Nothing OrElse item Is Nothing Then Return

		'something bad was forced on the universe
		If uI IsNot Nothing AndAlso uI.Visibility <> 0 Then Return

		' Returns before Validate, so nothing is validated or recoloured while this flag is
		' set.
		If ValidationClass.ValidatingMaster Then Return

		' Validation must run before ErrorColor is read, or the colour reflects stale results.
		If Validate Then item.Validate()

		uI.Background = item.ErrorColor()

	End Sub


	''' <summary>
	''' Follows the BasedOn chain, so the nearest style's Brush setter wins. Non-Brush setter
	''' values are skipped, and LightGray is used when none is found.
	''' </summary>
	Private Function GetValueFromStyle(styleKey As Object, [property] As DependencyProperty) As Brush
		Dim currentStyle As Style = TryCast(Application.Current.TryFindResource(styleKey), Style)
		Do While currentStyle IsNot Nothing
			Dim setterItem As Setter = currentStyle.Setters.OfType(Of Setter).FirstOrDefault(Function(s) s.Property Is [property])
			If setterItem IsNot Nothing AndAlso TypeOf setterItem.Value Is Brush Then
				Return CType(setterItem.Value, Brush)
			End If
			currentStyle = currentStyle.BasedOn
		Loop
		Return Brushes.LightGray
	End Function

#End Region

	<Serializable()>
	Public Class ClsHTMLFont

		''' <summary>
		''' Not serialized, so a deserialized font comes back with the default Color value.
		''' </summary>
		<NonSerialized>
		Public Color As Color

		''' <summary>
		''' The size of the font
		''' </summary>
		''' <value></value>
		''' <returns></returns>
		''' <remarks></remarks>
		Public Property Size() As Single

		''' <summary>
		''' Style of the font
		''' </summary>
		''' <remarks></remarks>
		Public Property Style() As HTMLFontStyle

		''' <summary>
		''' Font name 
		''' </summary>
		''' <value></value>
		''' <returns></returns>
		''' <remarks></remarks>
		Public Property Name() As String

		''' <summary>
		''' Load up the font 
		''' </summary>
		''' <param name="Font_Name"></param>
		''' <param name="Font_Style"></param>
		''' <param name="Font_Size"></param>
		''' <param name="Font_Color"></param>
		''' <remarks></remarks>
		Public Sub New(Font_Name As String, Font_Style As HTMLFontStyle, Font_Size As Single,
					   Font_Color As Color)

			Me.Name = Font_Name
			Me.Style = Font_Style
			Me.Size = Font_Size

			Me.Color = Font_Color

		End Sub

		''' <summary>
		''' Unlike serialization, Clone keeps Color.
		''' </summary>
		Public Function Clone() As ClsHTMLFont
			Return New ClsHTMLFont(Me.Name, Me.Style, Me.Size, Me.Color)
		End Function

	End Class

	<Flags()>
	Public Enum HTMLFontStyle
		Regular
		Bold
		Italic
		BoldItalic
		Underline
		BoldUnderline
		ItalicUnderline
		BoldItalicUnderline
		Normal = Regular
		NoChange = Regular
		HDR1 = Bold
		Italics = Italic
	End Enum


End Module
