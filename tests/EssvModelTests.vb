Imports ArcMap
Imports SolVES_V1

Public Class EssvModelTests
    Inherits UiTest

    ''' <summary>
    ''' Opens the model form from the SolVES menu, sets both combo boxes by their text and presses
    ''' run inside a Dialogs scope, so messages raised during the run are collected there. The
    ''' Return inside Using disposes the Dialogs before the caller gets it, so callers only read its
    ''' Messages.
    ''' </summary>
    Friend Shared Function RunModel(ByVal host As ArcMapWindow, ByVal publicUse As String, ByVal attitude As String) As Dialogs
        MenuItem(host, "SolVES", "Value Mapping", "Ecosystem Services Social Values Model").PerformClick()
        Dim form As ESSVForm = OpenForm(Of ESSVForm)()
        ' Leaving both choices empty selects all surveys. Setting only one of them is refused, as
        ' the last test in this class shows.
        Find(Of ComboBox)(form, "cb_PubUse").Text = publicUse
        Find(Of ComboBox)(form, "cb_AttPref").Text = attitude
        Using answers As New Dialogs()
            Press(form, "btn_Run")
            Return answers
        End Using
    End Function

    <Fact>
    Public Sub AllSurveysGivesDensitiesMaximaAndClusterStatistics()
        Dim host As ArcMapWindow = StartHost()
        Dim home As String = NewHome()
        SetUpProject(host, home)
        Assert.Empty(RunModel(host, "", "").Messages)
        Assert.Contains(" ESSV Model finished ", Find(Of TextBox)(OpenForm(Of ESSVForm)(), "rtb_mess_essv").Text)
        Assert.True(host.Visible)
        Dim scratch As String = Path.Combine(home, "Scratch", "scratch.gdb")
        ' Takes the first field of every cell of the twelve kernel density grids, one grid per
        ' value type, into one list. NaN cells stay in the list and are left out only where the
        ' maximum is taken.
        Dim densities As List(Of Double) = Enumerable.Range(1, 12).SelectMany(Function(i) Cells(Path.Combine(scratch, "KernelD" & i & ".asc")).Select(Function(c) c(0))).ToList()
        Assert.True(Enumerable.Range(1, 12).All(Function(i) IO.File.Exists(Path.Combine(scratch, "Max" & i & ".asc"))))
        Dim maxGrid As List(Of Double) = Cells(Path.Combine(scratch, "MaxGrid.asc")).Select(Function(c) c(0)).Where(Function(v) Not Double.IsNaN(v)).ToList()
        ' The sample data gives 138 valued MaxGrid cells; NaN cells were dropped above.
        Assert.Equal(138, maxGrid.Count)
        ' Every valued MaxGrid cell must equal the square root of the largest density over all
        ' twelve grids, divided by ten, to 12 decimals. For example, a largest density of 400
        ' gives sqrt(400) / 10 = 2.
        Assert.All(maxGrid, Sub(v) Assert.Equal(Math.Sqrt(densities.Where(Function(d) Not Double.IsNaN(d)).Max()) / 10, v, 12))
        Dim results As String = Path.Combine(home, "Results", "ALL_SURVEYS.gdb")
        ' With no subgroup chosen, both selections keep all 120 sample rows.
        Assert.Equal(120, Rows(Path.Combine(results, "PointsSelect.txt")).Count)
        Assert.Equal(120, Rows(Path.Combine(results, "ValueAllocationSelect.txt")).Count)
        Dim stats As List(Of Dictionary(Of String, String)) = Rows(Path.Combine(results, "ClusterStats.txt"))
        ' Rows must come in this order of value type names.
        Assert.Equal({"Aesthetic", "Biodiversity", "Cultural", "Economic", "Future", "Historic", "Intrinsic", "Learning", "Life Sustaining", "Recreation", "Spiritual", "Therapeutic"}, stats.Select(Function(r) r("Value_Type")))
        ' N_Count is compared as text, so each type must report exactly "10".
        Assert.All(stats, Sub(r) Assert.Equal("10", r("N_Count")))
        Assert.All(stats, Sub(r) Assert.InRange(Number(r("R_Score")), 0.3, 3.0))
        ' Checked row by row: an R score above 1 must go with a positive Z score, and an R score
        ' of 1 or below with a Z score of zero or less.
        Assert.All(stats, Sub(r) Assert.Equal(Number(r("R_Score")) > 1, Number(r("Z_Score")) > 0))
    End Sub

    <Fact>
    Public Sub PublicUseWithFavourKeepsTheSurveysCodedOneOrTwo()
        Dim host As ArcMapWindow = StartHost()
        Dim home As String = NewHome()
        SetUpProject(host, home)
        Assert.Empty(RunModel(host, "Sightseeing", "Favor or Strongly Favor").Messages)
        Dim data As String = Path.Combine(home, "Data", "Eco_Soc_Values.gdb")
        ' The expected subgroup is the surveys whose SIGHT_SEE code in Uses is "1" or "2".
        Dim favour As List(Of String) = Rows(Path.Combine(data, "Uses.txt")).Where(Function(r) r("SIGHT_SEE") = "1" OrElse r("SIGHT_SEE") = "2").Select(Function(r) r("SURVEY_ID")).ToList()
        Dim points As List(Of Dictionary(Of String, String)) = Rows(Path.Combine(data, "Survey_Points.txt")).Where(Function(r) favour.Contains(r("SURVEY_ID"))).ToList()
        Dim results As String = Path.Combine(home, "Results", "SIGHT_SEE_FAVOR.gdb")
        Assert.Equal(points.Count, Rows(Path.Combine(results, "PointsSelect.txt")).Count)
        ' Row i of ClusterStats must hold the count of subgroup points with VALUE_TYPE code i, for
        ' i from 1 to 12, so the rows follow the numeric codes.
        Assert.Equal(Enumerable.Range(1, 12).Select(Function(t) points.Where(Function(p) p("VALUE_TYPE") = CStr(t)).Count().ToString()),
                     Rows(Path.Combine(results, "ClusterStats.txt")).Select(Function(r) r("N_Count")))
        Dim amounts = Rows(Path.Combine(data, "Value_Allocation.txt")).Where(Function(r) favour.Contains(r("SURVEY_ID")))
        ' The AMOUNT totals of the subgroup's allocations, grouped by value type code, must match
        ' SUM_Value_Allocation_AMOUNT in the scratch table, row by row.
        Assert.Equal(Enumerable.Range(1, 12).Select(Function(t) amounts.Where(Function(a) a("VALUE_TYPE") = CStr(t)).Sum(Function(a) Number(a("AMOUNT")))),
                     Rows(Path.Combine(home, "Scratch", "scratch.gdb", "ValueAllocationStats.txt")).Select(Function(r) Number(r("SUM_Value_Allocation_AMOUNT"))))
    End Sub

    <Fact>
    Public Sub OnlyOneChoiceIsRefusedAndARepeatedChoiceFindsItsResults()
        Dim host As ArcMapWindow = StartHost()
        Dim home As String = NewHome()
        SetUpProject(host, home)
        ' A public use without an attitude yields exactly this one message, and no Results folder
        ' is created.
        Assert.Equal({"ERROR: Both the public use and the attitude or preference parameters must be selected if either is selected."}, RunModel(host, "Wilderness", "").Messages)
        Assert.False(Directory.Exists(Path.Combine(home, "Results")))
        Assert.True(host.Visible)
        ' The first run with no choices writes ALL_SURVEYS.gdb. The repeat raises no dialog
        ' message and instead writes to the form's message box that the output already exists.
        RunModel(host, "", "")
        Assert.Empty(RunModel(host, "", "").Messages)
        Assert.Contains("A ALL_SURVEYS.gdb file exists.  Choose a different Public Use/Attitude combination.", Find(Of TextBox)(OpenForm(Of ESSVForm)(), "rtb_mess_essv").Text)
    End Sub

End Class
