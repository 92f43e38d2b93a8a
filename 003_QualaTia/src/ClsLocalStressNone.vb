Imports ZalsaDex
Imports ZalsaDex.PublicVariables
Imports ZalsaDex.PublicFunctions
Imports System.Math
Imports ZalsaDex.Units
Imports ZalsaDex.General
Imports ZalsaDex.Html

''' <summary>
''' Placeholder used when local stress is not checked. It records no worst case and reports only a
''' notice.
''' </summary>
<Serializable()> Public Class ClsLocalStressNone
Inherits ClsStressCheckBase
    ''' <summary>
    ''' The long text is used both as the check title and as the first half of the output heading's
    ''' long form.
    ''' </summary>
    Private Const DescriptionLong As String = "Local Stress Not Checked"
    Private Const DescriptionShort As String = "Local Stress"
    ''' <summary>
    ''' Keeps the lug and load so Output can build its heading from the load's names; nothing is
    ''' computed here.
    ''' </summary>
    Public Sub New(_Lug As ILugBase, _Load As ClsPtLoad, WorstCaseCol As ClsWorstCase_Collection)
        TitleBase = DescriptionLong
        Lug = _Lug
        Load = _Load
    End Sub
    ''' <summary>
    ''' Each read builds a new Unity labelled with the local subscript, so callers get a descriptor
    ''' rather than a computed ratio.
    ''' </summary>
    Public Overrides ReadOnly Property UnityRatio As Units.Unity
        Get
            ' No default value is set because no ratio is computed.
            Return New Unity(Me, Subscript("UR", "local"), "Unity Ratio (Local Stress Not Checked)",,, NameOf(UnityRatio))
        End Get
    End Property
    ''' <summary>
    ''' Returns an empty collection, so this check contributes no input parameters.
    ''' </summary>
    Protected Overrides Function ParameterCol() As Entries
        Return New Entries
    End Function
    Public Overrides Function Output(zTOCLevel As Integer) As ClsOutput_Collection
        ' The level is stored first because the header call reads the stored value.
        TOCLevel = zTOCLevel
        Dim T = New ClsOutput_Collection
        ' The short heading pairs the load's short name with "Local Stress"; the long heading
        ' pairs the long description with the load's long name.
        T.AddHdr(TOCLevel, $"{Load.LugLoadShort} {DescriptionShort}", $"{DescriptionLong} {Load.LoadLugLong}")
        T.AddLineMulti("Local stress from the lug To the attachment Is Not considered by this software. The designer should design the lug To attachment In such a way As To minimize any local stress, Or use Finite Element Analysis Or similar To analyze the local stresses.")
        T.AddBlank()
        Return T.With
    End Function
End Class
