''' <summary>
''' Configures the NBCC 2020 wind standard by inheriting all of the NBCC 2015 pressure calculations
''' and changing only the labels, the conversion-basis name, the default importance factor and the
''' file prefix. Title and TitleUI are stored in this class's own fields rather than in the base
''' properties.
''' </summary>
<Serializable>
Public Class ClsWind_NBCC20
    Inherits ZalsaDex.ClsWind_NBCC15
    ''' <summary>
    ''' The Title and TitleUI overrides read and write these fields instead of MyBase, so the
    ''' constructor's values here are what callers see.
    ''' </summary>
    Private _Title As String
    Private _TitleUI As UIEntry

#Region "MAIN:"


    Public Overrides Property Title As String
        Get
            Return _Title
        End Get
        Set(value As String)
            _Title = value
        End Set
    End Property


    Public Overrides Property TitleUI As UIEntry
        Get
            Return _TitleUI
        End Get
        Set(value As UIEntry)
            _TitleUI = value
        End Set
    End Property


    ' only defined to the NBCC10 objects can
    ' use the overridden UIEntries method
    Public Overrides ReadOnly Property Basis As ClsWindConversion
        Get
            ' Uses the same inherited V calculation as NBCC 2015, with air density 0 when no stack
            ' system is loaded; only the label differs.
            Return New ClsWindConversion("NBCC 2020", V(If(GlobalValretroStack.StackSys?.DampCriteria.Air_Dens, 0.0)) _
                                         * PublicUnits.Unit.Velocity.Mph_mPers.English_Per_Metric, 3600, 50, True)
        End Get
    End Property

#End Region

#Region "NEW:"

    ''' <summary>
    ''' Importance is set after Defaults() so that the default reset does not overwrite the 1.25
    ''' value.
    ''' </summary>
    Sub New()
        Title = "Standard: NBCC 2020"
        TitleUI = New UIEntry(Me, NameOf(Title), PublicConst.UITypes.Title, PublicUnits.Unit.String, "Standard: NBCC 2020", "National Building Code of Canada 2020", NameOf(TitleUI)) With {.Description = "Standard: NBCC 2020"}

        ' Set all default values
        Defaults()

        'Code_Wind_NBCC20 - unique to the NBCC 2020
        'Importance at least 1.25
        Importance.Places3.Value = 1.25

        Code_Wind = "Code_Wind_NBCC20"
        CodeName = "NBCC 2020"
        Header = "Wind NBCC 2020"

        ' file io
        FileIOPrefix = "NBCC20"

    End Sub
#End Region

#Region "CLONE:"

    ''' <summary>
    ''' Copies only the title, Q, importance, exposure and flex override, then CloneBase copies the
    ''' shared base state; TitleUI keeps the new instance's constructor value.
    ''' </summary>
    Public Function Clone() As ClsWind_NBCC20

        Dim NewVals As New ClsWind_NBCC20

        With NewVals
            .Title = Title
            .Q.Value = Q.Value
            .Importance.Value = Importance.Value
            .Exposure = Exposure
            .Override_Flex_CriteriaValue = Override_Flex_CriteriaValue
        End With

        CloneBase(CType(NewVals, WindBase))

        Return NewVals

    End Function

#End Region

End Class
