Imports ArcMap

Public Class ProjectSetupTests
    Inherits UiTest

    <Fact>
    Public Sub NewProjectFillsTheListsFromTheHomeFolderAndLaysOutThePage()
        Dim host As ArcMapWindow = StartHost()
        Dim home As String = NewHome()
        Dim lists As String() = Nothing
        ' Two handlers are given: one drives the setup dialog and the other picks the fresh home
        ' folder in a folder dialog.
        Using answers As New Dialogs(
            Sub(dialog)
                Press(dialog, "PictureBox1")
                ' The three combo lists are captured as comma-joined strings after PictureBox1 is
                ' pressed and before OK closes the dialog, so they show what the chosen home
                ' folder supplied.
                lists = {"cb_SA_FC", "cb_locBnd", "cb_hillshade"}.Select(Function(n) String.Join(",", Find(Of ComboBox)(dialog, n).Items.Cast(Of String)())).ToArray()
                Find(Of TextBox)(dialog, "tb_forest_Nm").Text = "Sample Forest"
                Find(Of TextBox)(dialog, "tb_SA_Name").Text = "Study Area"
                Find(Of TextBox)(dialog, "tb_hillshade_name").Text = "Hillshade"
                Find(Of TextBox)(dialog, "tb_LocBnd_Name").Text = "States"
                Press(dialog, "OK_Button")
            End Sub,
            Sub(folderDialog) ChooseFolder(folderDialog, home))
            MenuItem(host, "SolVES", "Project Setup", "New SolVES Project").PerformClick()
            Assert.Empty(answers.Messages)
        End Using
        ' The study area list and the locator boundary list must be identical, and the hillshade
        ' list holds the seven raster names.
        Assert.Equal("Extent,State,Study_Area,Survey_Points", lists(0))
        Assert.Equal(lists(0), lists(1))
        Assert.Equal("DEM,DTR,DTW,Hillshade,Landform,LULC,Slope", lists(2))
        Dim listing As String = host.Listing.Text
        Assert.Contains("Map: Social Value Mapping", listing)
        ' The two layers must be adjacent in the listing, with the study area directly above the
        ' hillshade.
        Assert.Contains("  Layer: Study Area (features)" & Environment.NewLine & "  Layer: Hillshade (raster)", listing)
        ' The locator map holds the focus and must carry exactly this extent, followed by its two
        ' layers in this order.
        Assert.Contains("Map: Locator Map (focus)" & Environment.NewLine & "  Extent: (420000, 3930000, 590000, 4080000)" & Environment.NewLine &
                        "  Layer: Study Area (features)" & Environment.NewLine & "  Layer: States (features)", listing)
        ' Element positions are in page units of the 20 by 15 layout checked last.
        Assert.Contains("Text ""Sample Forest"" at (10, 14.5)", listing)
        Assert.Contains("Text ""States"" at (1.9, 3.15)", listing)
        Assert.Contains("Map frame ""Social Value Mapping"" at (0.6, 5.11, 7, 13.12)", listing)
        Assert.Contains("Map frame ""Locator Map"" at (0.6, 0.4, 3.3, 2.87)", listing)
        Assert.Contains("Scale bar at (0.4, 3.8, 4.32, 4.37)", listing)
        Assert.Contains("North arrow (character 44) at (3.6, 1.44, 4.96, 2.84)", listing)
        Assert.Contains("Page layout (20 x 15 in)", listing)
    End Sub

    <Fact>
    Public Sub TheLocatorMapFramesTheBoundariesThatTouchAnyStudyAreaFeature()
        Dim host As ArcMapWindow = StartHost()
        Dim home As String = NewHome()
        ' Appends two triangles to the study area. East Unit lies inside the base extent; North
        ' Unit lies at x 600000 to 605000 and y 4100000 to 4105000.
        IO.File.AppendAllText(Path.Combine(home, "Data", "Eco_Soc_Values.gdb", "Study_Area.txt"),
            "2" & vbTab & "POLYGON ((550000 4000000, 555000 4000000, 555000 4005000, 550000 4000000))" & vbTab & "East Unit" & vbLf &
            "3" & vbTab & "POLYGON ((600000 4100000, 605000 4100000, 605000 4105000, 600000 4100000))" & vbTab & "North Unit" & vbLf)
        Assert.Empty(SetUpProject(host, home).Messages)
        ' The extent grows only in x, to 630000, while y stays 3930000 to 4080000. North Unit's
        ' own top of 4105000 is not included, so the frame follows the touching boundaries rather
        ' than the features' envelope.
        Assert.Contains("Map: Locator Map (focus)" & Environment.NewLine & "  Extent: (420000, 3930000, 630000, 4080000)", host.Listing.Text)
    End Sub

    <Fact>
    Public Sub OkWithoutAHomeFolderReportsTheErrorAndTheHostKeepsRunning()
        Dim host As ArcMapWindow = StartHost()
        ' OK is pressed before any home folder is chosen, then Cancel closes the dialog.
        Using answers As New Dialogs(Sub(dialog)
                                         Press(dialog, "OK_Button")
                                         Press(dialog, "Cancel_Button")
                                     End Sub)
            MenuItem(host, "SolVES", "Project Setup", "New SolVES Project").PerformClick()
            ' Both the workspace failure and a NullReferenceException must appear among the
            ' collected messages. The host must also stay undisposed afterwards.
            Assert.Contains(answers.Messages, Function(m) m.Contains("Failed to open the workspace"))
            Assert.Contains(answers.Messages, Function(m) m.StartsWith("System.NullReferenceException"))
        End Using
        Assert.False(host.IsDisposed)
    End Sub

End Class
