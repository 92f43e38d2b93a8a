' Supplies the figure label, warning list, a special note and input echo values for a high-rise
' component-and-cladding method whose pressures are based on mean building height h. GetWarnings
' returns the inherited collection without adding anything.
Imports ZalsaDex

<Serializable> Public Class CC_Ch30Pt3aBase : Inherits CC_PartFigureBase : Implements ICC_HiRiseSpecial

    Public Overrides Function Figure() As String
        Return Ref.Ch30.Part3.Figure.Replace($"{Ref.Fig}", "")
    End Function

    Public Overrides Function GetWarnings() As ClsWarning_Collection
        Return Warnings
    End Function

    Public Overrides Function SpecialNotesIEntry() As IEnumerable(Of IEntry)
        Return {New Parameter("Use h", "Pressures Based upon Mean Building Height")}
    End Function

    Protected Overrides Function InputEchoParameters() As Entries
        'Ch 30 Pt 3 Parameters
        Dim IEs As New Entries
        IEs.AddRange({ActiveBuilding.Slope})
        IEs.AddRange(ASCE?.Standard?.Calc_a(0))
        If IsLowSlopeRoof() Then IEs.AddRange({h02, h06})
        ' Partially enclosed buildings also echo Zi and a q_zi velocity pressure, which is
        ' evaluated at Zi in feet using the special Exposure B criteria flag.
        If ASCE?.Building?.BuildingType.In({"Partially Enclosed"}) Then
            IEs.Add(ASCE?.Building?.CurrentRoofType?.Zi)
            IEs.Add(ASCE?.Standard?.Qz(False, ASCE?.Building?.CurrentRoofType?.Zi.Feet.Value, ASCE?.Standard?.UseSpecialExposureBCriteria(), Html.Subscript("q", "zi")))
        End If
        Return IEs
    End Function

End Class
