Imports System.IO

''' <summary>Watersheds read from an AMPL output file by the main window's own reading.</summary>
Public Class WaterShedTests

    <Fact>
    Public Sub WaterShedsAreTotalledOrderedAndReselectedByLandUse()
        Dim path As String = IO.Path.GetTempFileName()
        File.WriteAllText(path, "# comment" & vbLf & "POLLUTANTS TSS TN" & vbLf &
                          "W1 RES 1200 3.5 0.4" & vbLf & "W1 COM 800 1.25 0.2" & vbLf &
                          "W2 RES 300 0.5 0.1" & vbLf & "W2 COM 1500 4 0.5" & vbLf)
        ' WaterShed reads the land-use items of the program's own main window.
        Dim main As Global.StormWISE.StormWISE = Global.StormWISE.My.MyProject.Forms.StormWISE
        Assert.True(main.readAmplOutput(path))

        Assert.Equal(New String() {"RES", "COM"}, (From i As Integer In {3, 4} Select main.ViewMenu.DropDownItems(i).Text).ToArray())
        Assert.Equal(New String() {"W1", "W2"}, main.waterSheds.Select(Function(shed) shed.name).ToArray())
        Dim w1 As WaterShed = main.waterSheds(0)
        Assert.Equal(2000.0, w1.getTotalCost())
        Assert.Equal(2000.0, w1.selectedCost)
        Assert.Equal(4.75, w1.ammountPolutantRemoved(0))
        Assert.Equal(0.6, w1.ammountPolutantRemoved(1), 9)
        Assert.Equal("Watershed Name: W1" & Environment.NewLine & "LandUses:" & Environment.NewLine &
                     "RES-1200" & Environment.NewLine & "COM-800" & Environment.NewLine, w1.ToString())

        ' Unchecking RES leaves the COM costs: W2 (1500) now comes before W1 (800).
        CType(main.ViewMenu.DropDownItems(3), ToolStripMenuItem).PerformClick()
        Assert.Equal(New String() {"W2", "W1"}, main.waterSheds.Select(Function(shed) shed.name).ToArray())
        Assert.Equal(800.0, main.waterSheds(1).selectedCost)
        Assert.Equal("W2", main.WaterShedList.Items(0).Text)
        Assert.Equal(1800.0, main.waterSheds(0).getTotalCost())

        ' A line that does not read shows the message (closed here) and loads nothing.
        File.WriteAllText(path, "POLLUTANTS TSS TN" & vbLf & "W3 RES 10 1" & vbLf)
        EditorTests.WhenShown(Of Form)(Sub(box) box.Close())
        Assert.False(main.readAmplOutput(path))
        Assert.Equal(New String() {"W2", "W1"}, main.waterSheds.Select(Function(shed) shed.name).ToArray())
    End Sub
End Class
