' Holds an ordered list of slope criteria, each marking where a band of roof slopes starts, and
' judges the building's current slope against those bands. FullRange builds a padded list that
' starts at 0 degrees and ends with a band above 90, after checking adjacent entries through
' Errors. ValidSlope and Result both read FullRange and pair each entry with the next one. A slope
' belongs to a band when it passes that entry's lower test and falls below where the following
' entry starts. Result turns the bands with a severity into a text range, with a color suffix
' taken from ValidSlope.
Imports System.Collections.Generic
Imports ZalsaDex.Extensions
Imports ZalsaDex.Valretro_ApplicationInfo
Imports ZalsaDex.ModConstants

<Serializable()>
Public Class ClsRoofCriteriaCollection
    Inherits List(Of ClsRoofCriteria)

    Public Property RoofTypes As List(Of String)
    Private Property ConsoleDescription As String

    Public Sub New()

    End Sub

    ''' <summary>
    ''' RoofType1 is always added. The optional types are appended in order, and only when they are
    ''' not Nothing.
    ''' </summary>
    Public Sub New(_ConsoleDescription As String, RoofType1 As String, Optional Rooftype2 As String = Nothing, Optional RoofType3 As String = Nothing, Optional RoofType4 As String = Nothing, Optional RoofType5 As String = Nothing)

        ConsoleDescription = _ConsoleDescription

        RoofTypes = New List(Of String) From {RoofType1}
        If Rooftype2 IsNot Nothing Then RoofTypes.Add(Rooftype2)
        If RoofType3 IsNot Nothing Then RoofTypes.Add(RoofType3)
        If RoofType4 IsNot Nothing Then RoofTypes.Add(RoofType4)
        If RoofType5 IsNot Nothing Then RoofTypes.Add(RoofType5)

    End Sub

    ''' <summary>
    ''' FullRange is recomputed on every read, so each reference repeats the error check and any
    ''' message it shows.
    ''' </summary>
    Private ReadOnly Property FullRange As List(Of ClsRoofCriteria)
        Get

            ' The padding bounds below go into x, the result of Clone, rather than being added to
            ' this list by Add or Insert.
            Dim x = Me.Clone
            If Errors Then
                ZalsaDex.ValretroBox.Show("Fix errors on " + ConsoleDescription, "", System.Windows.MessageBoxButton.OK, System.Windows.MessageBoxImage.None, System.Windows.MessageBoxResult.None, "Yes", "No", "Cancel")
                Return x
            End If
            If Count = 0 Then Return x


            ' A negative first slope is raised to 0 on this list's own first entry before the zero
            ' test reads it.
            If Item(0).SlopeValue < 0 Then _
                Item(0).SlopeValue = 0

            ' Ensures coverage from 0. For example, a first entry of "> 0" gains a leading "= 0",
            ' a first entry of ">= 5" gains a leading ">= 0", and a first entry of ">= 0" is left
            ' as is.
            If IsZero(Item(0).SlopeValue, 0.0001) Then
                If Item(0).SlopeCriteria = ">" Then _
                    x.Insert(0, New ClsRoofCriteria("=", 0, Nothing))
            ElseIf Item(0).SlopeValue > 0 Then
                x.Insert(0, New ClsRoofCriteria(">=", 0, Nothing))
            End If

            ' The last entry at 90 or above becomes the closing "> 90" bound with severity 0.
            ' Otherwise a "> 90" bound is appended, so [>=5, >=20] becomes [>=0, >=5, >=20, >90].
            Dim crit As ClsRoofCriteria = x(x.Count - 1)
            If crit.SlopeValue >= 90 Then
                With crit
                    .SlopeValue = 90
                    .SlopeCriteria = ">"
                    .CriteriaSeverity = 0
                End With
            Else
                x.Add(New ClsRoofCriteria(">", 90, Nothing))
            End If

            Return x

        End Get

    End Property

    Public Function ValidSlope() As Boolean
        If FullRange.Count = 0 Then
            Return True
        ElseIf FullRange.Count = 1 Then
            If IsValretroMasterUser Then _
            ZalsaDex.ValretroBox.Show("There seems to be some problem with the criteria for " + ConsoleDescription, "", System.Windows.MessageBoxButton.OK, System.Windows.MessageBoxImage.None, System.Windows.MessageBoxResult.None, "Yes", "No", "Cancel")
            Return False
        Else
            ' For example, with [>=0, >=5, >=20, >90] and a slope of 12, pair 0 fails because 12 <
            ' 5 is false. Pair 1 passes because 12 >= 5 and 12 < 20.
            For I = 0 To FullRange.Count - 2 Step 1

                If EvaluateLower(MainMenuGlobal.ASCE.Standard.Building.Slope_Deg, FullRange(I)) And
                   EvaluateUPper(MainMenuGlobal.ASCE.Standard.Building.Slope_Deg, FullRange(I + 1)) Then
                    ' The first matching band decides the answer, and only an Error severity
                    ' fails. If no pair matches, the function ends without a Return and yields
                    ' Boolean's default, False.
                    Select Case FullRange(I).CriteriaSeverity
                        Case Is = ZalsaDex.Severity.Error
                            Return False
                        Case Else
                            Return True
                    End Select
                End If
            Next
        End If

    End Function

    Private ReadOnly Property Errors As Boolean

        Get
            ' An empty list counts as an error and a single entry never does. Otherwise each
            ' adjacent pair must rise in slope.
            If Count = 0 Then
                Return True
            ElseIf Count = 1 Then
                Return False
            Else
                For I = 0 To Count - 2 Step 1

                    Dim Lower As ClsRoofCriteria = Item(I)
                    Dim Upper As ClsRoofCriteria = Item(I + 1)
                    Dim myerror As Boolean
                    ' Equal slopes, within 0.01, are accepted only as "=" followed by ">", as in
                    ' "= 5" then "> 5". Any lower operator other than "=" at an equal slope, or a
                    ' falling slope, sets the error.
                    If IsEqual(Lower.SlopeValue, Upper.SlopeValue, 0.01) Then
                        Select Case Lower.SlopeCriteria
                            Case Is = "="
                                Select Case Upper.SlopeCriteria
                                    Case Is = ">=", "="
                                        myerror = True
                                End Select
                            Case Else
                                myerror = True
                        End Select
                    ElseIf Lower.SlopeValue > Upper.SlopeValue Then
                        myerror = True
                    End If

                    If myerror Then
                        Lower.ConsoleWriteline()
                        Upper.ConsoleWriteline()
                        ' Inside Get, assigning to the property name sets its return value. When
                        ' no pair errs, the getter returns the default False.
                        Errors = True
                    End If

                Next
            End If
        End Get
    End Property

    ''' <summary>
    ''' Tests whether a slope satisfies the operator of the entry that opens a band. An unrecognized
    ''' operator returns Nothing, which converts to False.
    ''' </summary>
    Private Function EvaluateLower(Slope As Double, RoofCriteria As ClsRoofCriteria) As Boolean

        Select Case RoofCriteria.SlopeCriteria
            Case Is = "="
                Return IsEqual(Slope, RoofCriteria.SlopeValue, 0.01)
            Case Is = ">"
                Return Slope > RoofCriteria.SlopeValue
            Case Is = ">=", "=>"
                Return Slope >= RoofCriteria.SlopeValue
            Case Is = "<=", "=<"
                Return Slope <= RoofCriteria.SlopeValue
            Case Else
                Return Nothing
        End Select

    End Function

    ''' <summary>
    ''' Tests whether a slope lies below where the next band starts. "&gt; v" admits v itself, while
    ''' "= v" and "&gt;= v" admit only slopes under v.
    ''' </summary>
    Private Function EvaluateUPper(Slope As Double, RoofCriteria As ClsRoofCriteria) As Boolean

        Select Case RoofCriteria.SlopeCriteria
            Case Is = "="
                Return Slope < RoofCriteria.SlopeValue
            Case Is = ">"
                Return Slope <= RoofCriteria.SlopeValue
            Case Is = ">=", "=>"
                Return Slope < RoofCriteria.SlopeValue
            Case Is = "<=", "=<"
                Return Slope > RoofCriteria.SlopeValue
            Case Else
                Return Nothing
        End Select

    End Function

    ''' <summary>
    ''' For [&gt;=0, &gt;=5 Warning, &gt;=20 Error, &gt;90], the two flagged bands give Lowest 5
    ''' with "&gt;=" and Highest 90 with "&gt;". The output is 5, "&lt;=", Slope, the current slope
    ''' in parentheses, "&lt;=", 90, then the color.
    ''' </summary>
    Public Function Result() As String
        ' Any qualifying band replaces these starting values. If none qualifies, Lowest stays huge
        ' and both operators stay empty, so CriteriaFlip returns "Invalid Criteria".
        Dim Lowest As Double = 9.0E+99
        Dim LowestCriteria As String = ""

        Dim Highest As Double = 0
        Dim HighestCriteria As String = ""

        For I = 0 To FullRange.Count - 2 Step 1

            ' Bounds inserted by FullRange are built with a Nothing severity, the enum's zero
            ' value, so they never count here.
            If FullRange(I).CriteriaSeverity <> 0 Then
                If FullRange(I).SlopeValue < Lowest Then

                    Lowest = FullRange(I).SlopeValue
                    LowestCriteria = FullRange(I).SlopeCriteria

                End If

                If FullRange(I + 1).SlopeValue > Highest Then

                    Highest = FullRange(I + 1).SlopeValue
                    HighestCriteria = FullRange(I + 1).SlopeCriteria

                End If

            End If

        Next

        '1/12 <= theta <= 20 WG Twall
        Return ZalsaDex.PublicUnits.Unit.Angular.Degrees.Places2.SendStrToForm(Lowest, True, False) + " " + If(LowestCriteria = ">", "<", If(LowestCriteria = ">=", "<=", CriteriaFlip(LowestCriteria))) + " " + _
               "Slope" + " " + _
               "(" + ZalsaDex.PublicUnits.Unit.Angular.Degrees.Places2.SendStrToForm(MainMenuGlobal.ASCE.Standard.Building.Slope_Deg, True, False) + ")" + " " + _
               CriteriaFlip(HighestCriteria) + " " + ZalsaDex.PublicUnits.Unit.Angular.Degrees.Places2.SendStrToForm(Highest, True, False) +
               ResultColor(ValidSlope)

    End Function

    ''' <summary>
    ''' Converts the operator that starts the next band into the closing operator of the current
    ''' band: "&gt; v" ends the current band at "&lt;= v", and "&gt;= v" ends it at "&lt; v".
    ''' </summary>
    Private Function CriteriaFlip(Criteria As String) As String

        Select Case Criteria
            Case Is = "="
                Return "="
            Case Is = ">"
                Return "<="
            Case Is = ">="
                Return "<"
            Case Else
                Return "Invalid Criteria"
        End Select

    End Function

    ''' <summary>
    ''' Appends the color after a "|" separator: Red when the slope fails, Green otherwise.
    ''' </summary>
    Public Function ResultColor(result As Boolean) As String

        If Not result Then Return "|Red"
        Return "|Green"

    End Function

End Class
