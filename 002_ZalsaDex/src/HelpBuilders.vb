' Builds formatted help output for the user-input forms. Help takes a collection of inputs,
' creates a fresh instance of its element type, points that instance's Parent back at the
' collection and lets it produce its own help. Every Standard overload ends in the IEnumerable(Of
' IEntry) overload. That overload fills in default titles, then calls Header and then Body. Each
' step appends to the same ClsOutput_Collection and returns it.
Imports System.Windows

Public Module HelpBuilders

    Public Function Help(originalObject As IUserInputs, Optional ByVal TOCLevel As Integer = 0,
        Optional ByVal HeaderTextHorizontalAlignment As HorizontalAlignment = HorizontalAlignment.Center) As ClsOutput_Collection
        Dim originalObjectList As IEnumerable = originalObject
        ' AsQueryable on a non-generic IEnumerable reads the element type from the IEnumerable(Of
        ' T) the object implements, so the collection must be strongly typed for this to find its
        ' item class.
        Dim elementType As Type = originalObjectList.AsQueryable.ElementType 'Convert object to IEnumerable and get its type
        ' Activator.CreateInstance needs a public parameterless constructor on the element type,
        ' and the cast fails unless that type implements IUserInput.
        Dim class1 = CType(Activator.CreateInstance(elementType), IUserInput) 'Re-instantiate the object as the underlying type rather than IEnumerable
        ' Parent is set before Help is called so the new instance can reach the collection it
        ' stands for while building its help.
        class1.Parent = originalObject
        Return class1.Help(TOCLevel, HeaderTextHorizontalAlignment)
    End Function

    Public Class HelpBuilder

        Public Shared Function Standard(ByVal class1 As IUserInput, Optional ByVal tocEntry As String = "", Optional ByVal title1 As String = "", Optional ByVal title2 As String = "",
        Optional ByVal description As String = "", Optional ByVal DescriptionOutput As ClsOutput_Collection = Nothing,
        Optional ByVal TOCLevel As Integer = 0, Optional ByVal HeaderTextHorizontalAlignment As HorizontalAlignment = HorizontalAlignment.Center) _
        As ClsOutput_Collection
            ' Forwards the object's UserInput entries, so the help lists the same fields the
            ' object exposes as inputs.
            Return Standard(class1.UserInput, tocEntry, title1, title2, description, DescriptionOutput,
                            TOCLevel, HeaderTextHorizontalAlignment)
        End Function
        Public Shared Function Standard(ByVal class1 As IUserInput, ByVal tocAndTitle1 As String, ByVal description As String,
        Optional ByVal DescriptionOutput As ClsOutput_Collection = Nothing,
        Optional ByVal TOCLevel As Integer = 0, Optional ByVal HeaderTextHorizontalAlignment As HorizontalAlignment = HorizontalAlignment.Center) _
        As ClsOutput_Collection
            ' One string serves as both the TOC entry and the first title, with an empty second
            ' title.
            Return Standard(class1.UserInput, tocAndTitle1, tocAndTitle1, "", description, DescriptionOutput,
                            TOCLevel, HeaderTextHorizontalAlignment)
        End Function
        Public Shared Function Standard(ByVal uiList As IEnumerable(Of IEntry), Optional ByVal tocEntry As String = "", Optional ByVal title1 As String = "", Optional ByVal title2 As String = "",
        Optional ByVal description As String = "", Optional ByVal DescriptionOutput As ClsOutput_Collection = Nothing,
        Optional ByVal TOCLevel As Integer = 0, Optional ByVal HeaderTextHorizontalAlignment As HorizontalAlignment = HorizontalAlignment.Center) _
        As ClsOutput_Collection

            ' Defaults cascade: with both blank, the TOC entry becomes "Help" and title1 becomes
            ' "Help". LTrim lets a TOC entry such as "  Ladders" keep its indent while the title
            ' shows "Ladders".
            If IsBlank(tocEntry) Then tocEntry = "Help"
            If IsBlank(title1) Then title1 = LTrim(tocEntry)

            Dim HelpContent As ClsOutput_Collection = New ClsOutput_Collection()
            HelpContent = Header(HelpContent, tocEntry, title1, title2, description, TOCLevel, HeaderTextHorizontalAlignment)

            ' Extra description output goes after the header and plain description but before the
            ' entry list, followed by a blank line.
            If DescriptionOutput IsNot Nothing Then
                HelpContent.Add(DescriptionOutput)
                HelpContent.AddBlank()
            End If

            HelpContent = Body(HelpContent, uiList)

            Return HelpContent
        End Function


        Public Shared Function Header(ByVal HelpContent As ClsOutput_Collection, ByVal tocEntry As String, ByVal title1 As String, ByVal title2 As String,
        ByVal description As String, Optional ByVal TOCLevel As Integer = 0, Optional ByVal HorizontalAlignment As HorizontalAlignment = HorizontalAlignment.Center) _
        As ClsOutput_Collection

            HelpContent.AddHdr(TOCLevel, tocEntry, title1, title2, "NEUTRAL", HorizontalAlignment,
                Nothing, 12, HTMLFontStyle.Bold)
            HelpContent.AddBlank()

            ' A blank description adds nothing, so no stray empty line follows the header.
            If Not IsBlank(description) Then
                HelpContent.AddLineMulti(description, Nothing, Windows.HorizontalAlignment.Left, 12, HTMLFontStyle.Regular, 105)
                HelpContent.AddBlank()
            End If


            Return HelpContent
        End Function
        Public Shared Function Body(ByVal HelpContent As ClsOutput_Collection, ByVal uiList As IEnumerable(Of IEntry)) As ClsOutput_Collection

            ' A missing collection is replaced by a new one, so callers can pass Nothing and still
            ' get output.
            If HelpContent Is Nothing Then HelpContent = New ClsOutput_Collection

            ' With no entries, the header content is returned unchanged.
            If uiList Is Nothing Then Return HelpContent

            For Each entry As IEntry In uiList

                ' Entries whose Header matches "Help" under InAny are left out of the listing.
                If entry.Header.InAny("Help") Then Continue For

                Dim uiTypeName As String
                ' The suffix names the control kind. All numeric and string input types share "
                ' (Input Value):", and any other type gets no suffix, so only the header text
                ' shows.
                Select Case entry.UIType
                    Case PublicConst.UITypes.Button
                        uiTypeName = " (Button):"
                    Case PublicConst.UITypes.DropDown
                        uiTypeName = " (Drop Down Box):"
                    Case PublicConst.UITypes.Double, PublicConst.UITypes.DoubleU,
                         PublicConst.UITypes.Single, PublicConst.UITypes.SingleU,
                         PublicConst.UITypes.Integer, PublicConst.UITypes.IntegerU,
                         PublicConst.UITypes.String, PublicConst.UITypes.StringD, PublicConst.UITypes.StringDU,
                         PublicConst.UITypes.StringI, PublicConst.UITypes.StringIU
                        uiTypeName = " (Input Value):"
                    Case PublicConst.UITypes.CheckBox
                        uiTypeName = " (Check Box):"
                    Case Else
                        uiTypeName = ""
                End Select
                Dim headerText = entry.Header?.Replace(Environment.NewLine, Space(1)) 'Changing the new line to a space as we cannot have a carriage return in WPF. Also, handling Null headers
                ' Each entry's name line is blue and left aligned, followed by its tooltip text.
                HelpContent.AddLine(headerText & uiTypeName, Windows.Media.Colors.Blue, HorizontalAlignment.Left, 12, HTMLFontStyle.Regular)
                ' A missing tooltip becomes an empty string, so a line is still added for every
                ' entry.
                HelpContent.AddLineMulti(If(entry?.ToolTip, ""), Nothing, HorizontalAlignment.Left, 12, HTMLFontStyle.Regular, 105)

                ' Sub-items follow the tooltip directly, with no blank line between them.
                If entry.HelpSubItems IsNot Nothing Then HelpContent.Add(entry.HelpSubItems)

                'Add the Help section, if it exists
                If entry.Help IsNot Nothing Then
                    HelpContent.AddBlank()
                    HelpContent.Add(entry.Help)
                End If
                ' The trailing blank separates entries from each other.
                HelpContent.AddBlank()

            Next

            Return HelpContent
        End Function

    End Class
End Module
