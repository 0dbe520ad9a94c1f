Imports ArcMap
Imports ESRI.ArcGIS.Carto
Imports SolVES_V1

Public Class ValueTransferTests
    Inherits UiTest

    ''' <summary>
    ''' Sets value type, public use and attitude; an empty string leaves that choice unset. Messages
    ''' are collected while run is pressed.
    ''' </summary>
    Friend Shared Function RunModel(ByVal host As ArcMapWindow, ByVal valueType As String, ByVal publicUse As String, ByVal attitude As String) As Dialogs
        MenuItem(host, "SolVES", "Value Transfer Mapping", "Value Transfer Mapping Model").PerformClick()
        Dim form As ValTransForm = OpenForm(Of ValTransForm)()
        Find(Of ComboBox)(form, "cb_ValType_Tran").Text = valueType
        Find(Of ComboBox)(form, "cb_PubUse_Tran").Text = publicUse
        Find(Of ComboBox)(form, "cb_AttPref_tran").Text = attitude
        Using answers As New Dialogs()
            Press(form, "btn_Run")
            Return answers
        End Using
    End Function

    ''' <summary>The value class of each cell: the coefficients row's weighted sum of the landscape
    ''' rasters, in classes of ten from 5 to 95.</summary>
    Private Shared Sub AssertTransferred(ByVal home As String, ByVal grid As String, ByVal publicUse As String, ByVal attitude As String, ByVal valueType As Integer)
        Dim data As String = Path.Combine(home, "Data", "Eco_Soc_Values.gdb")
        ' Single requires exactly one coefficient row matching both texts and the value type code.
        ' The all-surveys case is stored as "All Surveys" in both the PUBLIC_USE and ATTITUDE
        ' columns.
        Dim coefficients As Dictionary(Of String, String) = Rows(Path.Combine(data, "Coefficients.txt")).Single(
            Function(r) r("PUBLIC_USE") = publicUse AndAlso r("ATTITUDE") = attitude AndAlso r("VALUE_TYPE") = CStr(valueType))
        ' The rasters pair by position with the weight columns, so DEM takes the ELEV coefficient.
        Dim layers = {"DEM", "Slope", "DTR", "DTW"}.Select(Function(n) Cells(Path.Combine(data, n & ".asc"))).ToList()
        Dim weights As Double() = {"ELEV", "Slope", "DTR", "DTW"}.Select(Function(n) Number(coefficients(n))).ToArray()
        Dim classes As List(Of Double()) = Cells(Path.Combine(home, "Results", grid))
        ' The result grid must have 138 valued cells, the same count as MaxGrid in the value
        ' mapping tests.
        Assert.Equal(138, classes.Where(Function(c) Not Double.IsNaN(c(0))).Count())
        For Each cell As Double() In classes.Where(Function(c) Not Double.IsNaN(c(0)))
            ' cell(1) and cell(2) are passed to ValueAt to read each landscape raster at that
            ' cell. The sum adds the INT intercept to the four weighted values.
            Dim sum As Double = Number(coefficients("INT")) + Enumerable.Range(0, 4).Sum(Function(i) weights(i) * ValueAt(layers(i), cell(1), cell(2)))
            ' Below 5 gives class 0, and 95 or more gives class 10; otherwise the class is
            ' floor((sum - 5) / 10) + 1. For example, sum 37 gives floor(3.2) + 1 = 4, and sum
            ' 94.9 gives floor(8.99) + 1 = 9.
            Assert.Equal(If(sum < 5, 0, If(sum >= 95, 10, Math.Floor((sum - 5) / 10) + 1)), cell(0))
        Next
    End Sub

    <Fact>
    Public Sub ValueTypeAloneAndWithASubgroupTransferTheirCoefficientsToTheStudyArea()
        Dim host As ArcMapWindow = StartHost()
        Dim home As String = NewHome()
        SetUpProject(host, home)
        ' Reads the non-public shared field pSVMap of GlobalMod by reflection and adds two empty
        ' rasters named DTW_rs and DTR_rs. The run must remove both, since no "_rs" may remain in
        ' the listing.
        Dim valueMap As IMap = CType(GetType(support).Assembly.GetType("SolVES_V1.GlobalMod").GetField("pSVMap", Reflection.BindingFlags.Static Or Reflection.BindingFlags.NonPublic).GetValue(Nothing), IMap)
        valueMap.AddLayer(New RasterLayer With {.Name = "DTW_rs"})
        valueMap.AddLayer(New RasterLayer With {.Name = "DTR_rs"})
        Assert.Empty(RunModel(host, "Recreation", "", "").Messages)
        Assert.Contains("Layer: Hillshade (raster)", host.Listing.Text)
        Assert.DoesNotContain("_rs", host.Listing.Text)
        Assert.Contains(" Value Transfer Mapping Transfer Model finished ", Find(Of TextBox)(OpenForm(Of ValTransForm)(), "tb_mess").Text)
        ' Recreation is value type code 10, and the output geodatabase name carries that code as
        ' VT10.
        AssertTransferred(home, Path.Combine("ALL_SURVEYS_VT10.gdb", "Recreation.asc"), "All Surveys", "All Surveys", 10)
        ' These six tables, sorted ignoring case, must be the only text files in the result
        ' geodatabase, and the scratch geodatabase must be left empty.
        Assert.Equal({"RecreationdtrStats", "RecreationdtwStats", "RecreationelevStats", "RecreationlandformStats", "RecreationLULCStats", "RecreationslopeStats"},
                     Directory.GetFiles(Path.Combine(home, "Results", "ALL_SURVEYS_VT10.gdb"), "*.txt").Select(Function(f) Path.GetFileNameWithoutExtension(f)).OrderBy(Function(n) n, StringComparer.OrdinalIgnoreCase))
        Assert.Empty(Directory.GetFiles(Path.Combine(home, "Scratch", "scratch.gdb")))
        Assert.Contains("Text ""All Surveys"" at (14, 13)", host.Listing.Text)
        Assert.Contains("Layer: Recreation (raster) unique values: 1 - Low = ", host.Listing.Text)

        Assert.Empty(RunModel(host, "Aesthetic", "Sightseeing", "Favor or Strongly Favor").Messages)
        ' With a subgroup, the coefficients row is chosen by the subgroup texts, and Aesthetic is
        ' code 1.
        AssertTransferred(home, Path.Combine("SIGHT_SEE_FAVOR_VT1.gdb", "Aesthetic.asc"), "Sightseeing", "Favor or Strongly Favor", 1)
        Assert.Contains("Text ""Favor or Strongly Favor Sightseeing"" at (14, 13)", host.Listing.Text)
        ' The title combines attitude and public use, and the legend ends at 6.9 on this page.
        Assert.Contains("Legend ""Value Index"": Aesthetic (no layer name), Study Area (no layer name) at (5.4, 0.8, 6.9, 4.8)", host.Listing.Text)
    End Sub

    <Fact>
    Public Sub MissingChoicesARepeatedChoiceAndAMissingCoefficientsRowAreReported()
        Dim host As ArcMapWindow = StartHost()
        Dim home As String = NewHome()
        SetUpProject(host, home)
        ' Each refused run is checked only by its first message.
        Assert.Equal("ERROR: A value type must be entered.", RunModel(host, "", "Sightseeing", "Favor or Strongly Favor").Messages.First())
        Assert.Equal("ERROR: Both the public use and the attitude or preference parameters must be selected if either is selected.",
                     RunModel(host, "Aesthetic", "", "Oppose or Strongly Oppose").Messages.First())
        ' Sport Fishing with Favor has no coefficients row. The run reports this message and
        ' writes no output grid.
        Assert.Equal("ERROR: Object reference not set to an instance of an object", RunModel(host, "Aesthetic", "Sport Fishing", "Favor or Strongly Favor").Messages.First())
        Assert.False(IO.File.Exists(Path.Combine(home, "Results", "SPORT_FISH_FAVOR_VT1.gdb", "Aesthetic.asc")))
        ' The second identical run raises no dialog message. Instead it reports in tb_mess that
        ' ALL_SURVEYS_VT5.gdb exists; Future is code 5.
        RunModel(host, "Future", "", "")
        Assert.Empty(RunModel(host, "Future", "", "").Messages)
        Assert.Contains("A ALL_SURVEYS_VT5.gdb file exists.", Find(Of TextBox)(OpenForm(Of ValTransForm)(), "tb_mess").Text)
        Assert.True(host.Visible)
    End Sub

    <Fact>
    Public Sub ThePublicCallsSaveTheDocumentAndWriteAValue()
        Dim host As ArcMapWindow = StartHost()
        Dim home As String = NewHome()
        SetUpProject(host, home)
        RunModel(host, "Spiritual", "", "")
        ' VMMMap.saveMXD must write the current listing to a home-folder file named after the
        ' all-surveys group and the last value type.
        Call New VMMMap().saveMXD()
        Assert.Equal(host.Listing.Text, IO.File.ReadAllText(Path.Combine(home, "All_Surveys_Spiritual")))
        ' writeValToTbl stores the value in the named field of the table's first row.
        Call New support().writeValToTbl("Wilderness_Favor", "Subgroup", "SUBGROUP")
        Assert.Equal("Wilderness_Favor", Rows(Path.Combine(home, "Data", "Eco_Soc_Values.gdb", "Subgroup.txt"))(0)("SUBGROUP"))
        ' Writing to a field this table lacks must throw and leave the stored subgroup unchanged.
        Assert.ThrowsAny(Of Exception)(Sub() Call New support().writeValToTbl("Hikers", "Subgroup", "GROUP_NAME"))
        Assert.Equal("Wilderness_Favor", Rows(Path.Combine(home, "Data", "Eco_Soc_Values.gdb", "Subgroup.txt"))(0)("SUBGROUP"))
        ' ValTransMap.saveMXD names its file from the subgroup just written plus the last value
        ' type, and the file must hold the Spiritual layer.
        Call New ValTransMap().saveMXD()
        Assert.Contains("Layer: Spiritual (raster)", IO.File.ReadAllText(Path.Combine(home, "Wilderness_Favor_Spiritual")))
    End Sub

End Class
