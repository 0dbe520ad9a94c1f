Imports ArcMap
Imports SolVES_V1

Public Class ValueMappingTests
    Inherits UiTest

    ''' <summary>
    ''' Sets only the value type, then presses run while a Dialogs scope collects messages. The
    ''' scope is disposed before it is returned.
    ''' </summary>
    Friend Shared Function RunModel(ByVal host As ArcMapWindow, ByVal valueType As String) As Dialogs
        MenuItem(host, "SolVES", "Value Mapping", "Value Mapping Model").PerformClick()
        Dim form As VMMForm = OpenForm(Of VMMForm)()
        Find(Of ComboBox)(form, "cb_ValType_VMM").Text = valueType
        Using answers As New Dialogs()
            Press(form, "btn_RunVMM")
            Return answers
        End Using
    End Function

    <Fact>
    Public Sub ValueTypeGivesIndexGridsStatisticsAndTheResultPage()
        Dim host As ArcMapWindow = StartHost()
        Dim home As String = NewHome()
        SetUpProject(host, home)
        ' The all-surveys ESSV run writes the scratch KernelD9 and MaxGrid grids that the expected
        ' index is computed from.
        EssvModelTests.RunModel(host, "", "")
        Assert.Empty(RunModel(host, "Life Sustaining").Messages)
        Assert.Contains(" Value Mapping Model finished ", Find(Of TextBox)(OpenForm(Of VMMForm)(), "tb_mess_vmm").Text)

        Dim scratch As String = Path.Combine(home, "Scratch", "scratch.gdb"), results As String = Path.Combine(home, "Results", "ALL_SURVEYS.gdb")
        ' KernelD9 is read for Life Sustaining, the ninth name in the value type order used by the
        ' cluster statistics.
        Dim density As List(Of Double()) = Cells(Path.Combine(scratch, "KernelD9.asc")), divisor As List(Of Double()) = Cells(Path.Combine(scratch, "MaxGrid.asc"))
        Dim index As List(Of Double()) = Cells(Path.Combine(results, "Life_Sustaining.asc")), index100 As List(Of Double()) = Cells(Path.Combine(results, "Life_Sustaining100.asc"))
        ' Cells are compared by position, so all four grids must list their cells in the same
        ' order.
        For i As Integer = 0 To density.Count - 1
            ' The index rounds half up by truncating x + 0.5. For example, density 16 and divisor
            ' 2 give norm 2: the index is truncate(2.5) = 2 and index100 is truncate(20.5) = 20.
            Dim norm As Double = Math.Sqrt(density(i)(0)) / divisor(i)(0)
            Assert.Equal(Math.Truncate(norm + 0.5), index(i)(0))
            Assert.Equal(Math.Truncate(norm * 10 + 0.5), index100(i)(0))
        Next
        ' The largest valued index must lie from 1 to 10.
        Assert.InRange(index.Where(Function(c) Not Double.IsNaN(c(0))).Max(Function(c) c(0)), 1, 10)

        Dim data As String = Path.Combine(home, "Data", "Eco_Soc_Values.gdb")
        Dim elevation As List(Of Dictionary(Of String, String)) = Rows(Path.Combine(data, "ElevStats.txt"))
        ' ElevStats must have one row per distinct valued index, ascending, with VALUE compared as
        ' text.
        Assert.Equal(index.Where(Function(c) Not Double.IsNaN(c(0))).Select(Function(c) c(0)).Distinct().OrderBy(Function(v) v).Select(Function(v) v.ToString()), elevation.Select(Function(r) r("VALUE")))
        ' Mean_Feet is MEAN times the metre-to-foot factor 3.2808399, equal to six decimals.
        Assert.All(elevation, Sub(r) Assert.Equal(Number(r("MEAN")) * 3.2808399, Number(r("Mean_Feet")), 6))
        Assert.All(Rows(Path.Combine(data, "LULCStats.txt")), Sub(r) Assert.NotEmpty(r("DESCRIPTIO")))
        Assert.All(Rows(Path.Combine(data, "LandformStats.txt")), Sub(r) Assert.NotEmpty(r("LANDFORM")))

        Dim listing As String = host.Listing.Text
        Assert.Contains("Text ""All Surveys"" at (14, 13)", listing)
        Assert.Contains("Text ""Life_Sustaining"" at (10, 13.8)", listing)
        Assert.Contains("Layer: Life_Sustaining (raster) unique values: 1 - Low = ", listing)
        ' Exactly six graph lines must carry data pairs.
        Assert.Equal(6, listing.Split({vbLf}, StringSplitOptions.None).Count(Function(l) l.Contains("Graph """) AndAlso l.Contains(" = ")))
        ' The "1 =" entry must show the second ElevStats row's Mean_Feet, formatted with invariant
        ' culture.
        Assert.Contains("Graph ""Average Elevation"": 1 = " & Number(elevation(1)("Mean_Feet")).ToString(Globalization.CultureInfo.InvariantCulture), listing)
        Assert.Contains("Legend ""Value Index"": Life_Sustaining (no layer name), Study Area (no layer name) at (5.4, 0.8, 7.8, 4.8)", listing)

        ' A rerun with another value type must replace the Life_Sustaining layer while keeping one
        ' legend, one title and six graphs, so page elements are not added twice.
        Assert.Empty(RunModel(host, "Aesthetic").Messages)
        listing = host.Listing.Text
        Assert.DoesNotContain("Life_Sustaining", listing)
        Assert.Contains("Map: Social Value Mapping (focus)" & Environment.NewLine & "  Layer: Aesthetic (raster)", listing)
        Assert.Equal(6, listing.Split({vbLf}, StringSplitOptions.None).Count(Function(l) l.Contains("Graph """)))
        Assert.Equal(1, listing.Split({vbLf}, StringSplitOptions.None).Count(Function(l) l.Contains("Legend """)))
        Assert.Equal(1, listing.Split({vbLf}, StringSplitOptions.None).Count(Function(l) l.Contains("Text ""All Surveys""")))
    End Sub

End Class
