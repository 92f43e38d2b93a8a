''' <summary>
''' Collects form entries. Add builds each entry from loose arguments after normalizing the display
''' override and wrapping the tooltip.
''' </summary>
<Serializable>
Public Class OverhangUIs
    Inherits List(Of OverhangUIentry)

    ''' <summary>
    ''' Because Add is declared Shadows, a call through a List(Of OverhangUIentry) reference reaches
    ''' the base Add and skips this normalization.
    ''' </summary>
    Public Shadows Sub Add(Param As String, Desc As String, Val1 As Object,
                    Units_Native As String, UnitType As Object, EntryType As String,
                    Tool_Tip As String, Optional Menu As String = "", Optional Tag As String = "",
                    Optional Units_Displayed_Override As String = Nothing, Optional Read_Only As Boolean = False)

        ' Any override other than "METRIC" or "ENGLISH" becomes Nothing.
        If Units_Displayed_Override <> "METRIC" And Units_Displayed_Override <> "ENGLISH" Then Units_Displayed_Override = Nothing

        MyBase.Add(New OverhangUIentry(Param, Desc, Val1, Units_Native, CType(UnitType, ClsUnit), EntryType, ValretroFunctions.String_To_Multi(Tool_Tip, 50), Menu, Tag, Units_Displayed_Override, Read_Only))

    End Sub

End Class
