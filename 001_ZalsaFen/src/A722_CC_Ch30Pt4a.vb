' Sets up the component-and-cladding method for canopies taller than 60 and shorter than 90, with
' both ends excluded. It adds the interpolating alternative figure to the inherited figure list
' and picks the appurtenance figure set by part number. GetZones builds its own zone list only
' when the active analysis type equals this method's name.
Imports ZalsaDex.Extensions
<Serializable> _
Public Class A722_CC_Ch30Pt4a
    Inherits CC_Ch30Pt6Base
    Public Property Fig30_9_1_2_Alt As A722_CC_Fig30_9_1_2_Alt = New A722_CC_Fig30_9_1_2_Alt
    Private ReadOnly A722CCCh30Pt1 As A722_CC_Ch30Pt1 = New A722_CC_Ch30Pt1
    Private ReadOnly A722CCCh30Pt2 As A722_CC_Ch30Pt2 = New A722_CC_Ch30Pt2

    Public Overrides ReadOnly Property AppurtenanceFigures() As CC_PartFigureBase
        Get
            ' Part 2 gets its own figure set. Any other part number, including an unset value,
            ' falls back to the part 1 set.
            Select Case CCPartNo
                Case 2
                    Return A722CCCh30Pt2
                Case Else
                    Return A722CCCh30Pt1
            End Select
        End Get
    End Property

    Public Overrides Function GetZones() As IEnumerable(Of String)
        ' This literal must match the Method name set in the constructor. If the two differ, this
        ' method always hands zone listing to the active analysis.
        If ASCE.Standard.CCAnalysis.CCType <> "Ch 30 Pt 4a" Then Return ASCE.Standard.CCAnalysis.GetZones()
        Return GetCore(GetFigure("1")?.GetZones(), Nothing, True)
    End Function

    Public Sub New()
        Figures.Add(Fig30_9_1_2_Alt)

        Dim Criteria As New ClsMethodCriteria With
        {
            .ValidStructureTypes = {"Canopy"},
            .HtCriteria = New ClsValueCriteriaCollection From
            {
                New ClsValueCriteria(">", 60),
                New ClsValueCriteria("<", 90)
            }
        }

        Method = New ClsMethod With
        {
            .Name = "Ch 30 Pt 4a",
            .ToolTip = "Alternative method for calculating wind pressure on canopies that are 60 ft [18.3 m] < h < 90 ft [27.4 m].",
            .MethodCriteriaCol = New ClsMethodCriteriaCollection From {Criteria}
        }

        SpecialExposureBCriteria = False
    End Sub

End Class
