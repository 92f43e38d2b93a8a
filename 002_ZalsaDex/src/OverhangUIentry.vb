''' <summary>
''' Holds one parameter row for an entry form: its name, description, stored value, native units,
''' unit converter, entry type, tooltip, menu and a private tag. The Value property reads and writes
''' ValueInput through UnitType, converting between the stored value and a form string. When
''' UnitType is the string unit, the value passes through unchanged. UnitType must be set before
''' Value is read or written.
''' </summary>
<Serializable>
Public Class OverhangUIentry

    Public Property Parameter As String
    Public Property Description As String
    Public Property ValueInput As Object
    Public Property Units_Native As String 'This is the UNITS in which the ValueInput should be retrieved from.   Not the unit of the display though. 
    Public Property Units_Displayed_Override As String
    Public Property UnitType As ClsUnit
    Public Property EntryType As String
    Public Property ToolTip As String

    Public Property Menu As String
    Private Property Tag As String
    Public Property DropDownList As List(Of Object)

    Public Property IsReadOnly As String

    Public Property Value As Object 'Actual Value.  Auto-Convert to/from User Units
        Get

            ' For any non-string unit, the getter formats ValueInput with SendStrToForm, then
            ' reparses it with Val and rebuilds it with Str. The result is a numeric string, with
            ' a leading space when the number is not negative.
            Return If(UnitType.Name = PublicUnits.Unit.String.Name, ValueInput, Str((Val(UnitType.SendStrToForm(ValueInput, False, False)))))
        End Get
        Set(value As Object)

            ' A DBNull checkbox value becomes False before the unit branch is taken.
            If EntryType = "CHECKBOX" AndAlso IsDBNull(value) Then value = False

            If UnitType.Name = PublicUnits.Unit.String.Name Then
                ValueInput = value
            Else
                ' Null or DBNull becomes 0, so CStr hands "0" to GetValFromForm.
                If IsDBNull(value) OrElse value Is Nothing Then value = 0

                ValueInput = UnitType.GetValFromForm(CStr(value))
            End If

        End Set
    End Property

    Public Sub New()
    End Sub

    Public Sub New(_Parameter As String, _Description As String, _ValueInput As Object, _Units_Native As String, _UnitType As ClsUnit, _EntryType As String, _ToolTip As String, Optional Mnu As String = "", Optional _Tag As String = "", Optional _Units_Displayed_Override As String = Nothing, Optional _Read_Only As Boolean = False)
        Parameter = _Parameter
        Description = _Description
        ValueInput = _ValueInput
        Units_Native = _Units_Native
        UnitType = _UnitType
        EntryType = _EntryType
        ToolTip = _ToolTip
        Menu = Mnu
        Tag = _Tag

        Units_Displayed_Override = _Units_Displayed_Override

        ' The Boolean is kept as text, "True" or "False".
        IsReadOnly = CStr(_Read_Only)

        DropDownList = Nothing
    End Sub

    Public Function GetTag() As String
        ' Tag stays Nothing after the parameterless constructor, so Nothing is returned as "".
        Return If(Tag, "")
    End Function

End Class
