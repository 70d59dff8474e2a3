Imports System.Drawing
Imports Xunit

Public Class ScreenServiceTests

    <Fact>
    Public Sub DockSitsOnTheChosenEdgeCentredAndMovedAlongIt()
        Dim area As New Rectangle(100, 50, 1000, 800)
        Dim size As New Size(200, 100)

        ' Bottom: x = 100 + (1000 - 200) \ 2 = 500 and y = 850 - 100 = 750. Left with offset 30: y
        ' = 50 + 350 + 30 = 430. Right: x = 1100 - 200 = 900.
        Assert.Equal(New Point(500, 750), ScreenService.Dock(area, KeyboardLocation.Bottom, size, 0))
        Assert.Equal(New Point(530, 50), ScreenService.Dock(area, KeyboardLocation.Top, size, 30))
        Assert.Equal(New Point(100, 430), ScreenService.Dock(area, KeyboardLocation.Left, size, 30))
        Assert.Equal(New Point(900, 400), ScreenService.Dock(area, KeyboardLocation.Right, size, 0))
    End Sub

End Class
