Imports System.Windows.Media
Imports Devdept.Eyeshot.Entities
Imports ZalsaDex.General

Public Module PublicConst
    Public Const PlusMinus = "±"
    Public Const Ring_Reqd = "Ring Req'd"
    Public Const Ring_Not_Reqd = "Not Req'd"
    Public Const Cone_Pass = "Cone OK"
    Public Const Cone_Fail = "Cone Too Thin"

    ''' <summary>
    ''' Settable module-level property, so a change made anywhere applies to every later read.
    ''' </summary>
    Public Property DwgTol As Double = 100

    'If THESE change ALSO update the Label Sub in General Module
    'Report settings
    Public Const KeepFilesCount As Integer = 100 'How many locally saved Word, Excel, and PDF Reports to keep
    ''' <summary>
    ''' Kept negative, so adding it to a date gives a date 90 days earlier.
    ''' </summary>
    Public Const DeleteDaysForOldFiles As Integer = -90
    Public Const SizeHdr As Integer = 12 'Section and Subsection Headers (applied to ALL elements in header)
    Public Const SizeNorm As Integer = 12 'applies to Tables also (unless diff sizes for Header/Normal in ClsTable)
    Public Const HtmlSizeNorm As Integer = 12 'applies to Tables also (unless diff sizes for Header/Normal in ClsTable)

    'Drawing Settings
    Public Const ArrowHeadSize As Double = 0.5
    Public Const StyleHdrTbl As System.Drawing.FontStyle = System.Drawing.FontStyle.Bold
    Public Const StyleHdr As System.Drawing.FontStyle = System.Drawing.FontStyle.Bold
    Public Const StyleNorm As HTMLFontStyle = HTMLFontStyle.Regular
    Public Const FontName As String = "Courier New"
    ''' <summary>
    ''' Colors are fields rather than Const because VB cannot declare a Color structure as Const, so
    ''' they can be reassigned at run time.
    ''' </summary>
    Public ColorHdr As Color = System.Windows.Media.Colors.Blue
    Public ColorNorm As Color = System.Windows.Media.Colors.Black
    Public ColorNoteWarning As Color = System.Windows.Media.Colors.DarkGreen

    'Directories
    Public ReadOnly Property HTMLOutputDirectory As String = Valretro_ApplicationInfo.AppInfo("Output")

    'Output
    Public Const LeftPad As String = "    "
    Public Const FontTitle As String = "TITLE" 'These are used by Eyeshot Labels and Dimensions - not controllable like Output
    Public Const FontSmall As String = "SMALL"

    Public Const LugName = "Lug# "

    'SetPressureConvention Wording (Appears in Wind Report and user Input helpers)
    Public Const Press_Convention = "• Positive Pressures Act TOWARD Surface and Negative Pressures Act AWAY from Surface"

    'Supports
    Public Const Fixed = "Fixity_Fixed"
    Public Const Pinned = "Fixity_Pinned"

    'Geometry
    Public Const Plat_Height As Double = 3.5
    Public Const Wallthk As Double = 0.001
    'Needed for Bins
    Public Property IsLiftSys As Boolean = False
    Public Property IsLiftSysUI As Boolean = False

    Public Property Selected_Angle As Double = 0

    ''' <summary>
    ''' Lists every MWFRSTypes value except None. A new array is built on each read, so a caller
    ''' cannot alter the list others see.
    ''' </summary>
    Public ReadOnly Property MWFRSAll As IEnumerable(Of String)
        Get
            Return {
                MWFRSTypes.Ch27,
                MWFRSTypes.Ch27Pt1,
                MWFRSTypes.Ch27Pt2,
                MWFRSTypes.Ch27Pt2Class1,
                MWFRSTypes.Ch27Pt2Class2,
                MWFRSTypes.Ch28,
                MWFRSTypes.Ch28Pt1,
                MWFRSTypes.Ch28Pt2,
                MWFRSTypes.Ch29,
                MWFRSTypes.FBC1609,
                MWFRSTypes.Simplified,
                MWFRSTypes.Analytical,
                MWFRSTypes.AnalyticalLow,
                MWFRSTypes.Other
            }


        End Get
    End Property

    Structure Arrangements
        Public Const SingleStack As String = "Single"
        Public Const GroupStacks As String = "Group"
        Public Const Custom As String = "Custom"
    End Structure


    ''' <summary>
    ''' Empty name and value, with a single blank line as pre-output. The main output is hidden, so
    ''' only the spacing line prints.
    ''' </summary>
    Public Function Blank() As Parameter
        Dim NewParam As New Parameter("", "")
        With NewParam
            .OutputPre = New ClsOutput_Collection From {New Reports.Add.BlankLine}
            .OutputMainShow = False ' Set show to false so the main output doesn't print
        End With
        Return NewParam
    End Function

End Module
