Imports QualaTia

' Looks shackles up in the shipped catalogue (My.Resources.Shackle_Data) through ClsShackleData.
Public Class ShackleTests

    <Fact>
    Public Sub FindShackle_ReturnsCatalogueDimensions()
        ' The lug default: 12 t bolt type anchor shackle, 1-1/4 in.
        Dim s = New ClsShackleData().FindShackle("12", "G-2130/S-2130")
        Assert.Equal("G-2130/S-2130", s.Model)
        Assert.Equal(12.0, s.CapacityTons, 3)
        Assert.Equal(2.03, s.JawWidth, 3)
        Assert.Equal(1.38, s.PinSize, 3)
        Assert.Equal(4.69, s.InsideDepth, 3)
    End Sub

    <Fact>
    Public Sub FindShackle_ReadsTonsTextAndMatchesModelExactly()
        Dim s = New ClsShackleData().FindShackle("3.25 Tons", "G-213/S-213")
        Assert.Equal("G-213/S-213", s.Model)
        Assert.Equal(0.75, s.PinSize, 3)
    End Sub

    <Fact>
    Public Sub FindShackle_WithoutMatchFallsBackToFirstEntry()
        Dim s = New ClsShackleData().FindShackle("12", "g-2130/s-2130")
        Assert.Equal(0.5, s.CapacityTons, 3)
        Assert.Equal("G-2130/S-2130", s.Model)
    End Sub

End Class
