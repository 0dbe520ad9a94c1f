' Test helpers: the stand-in host started as a user starts it, its menus and the forms' controls
' clicked as a user clicks them, and the dialogs that the add-in opens answered.
Imports System.Reflection
Imports ArcMap

<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

Friend Module Driver

    ''' <summary>A host as a new ArcMap process starts it: the add-in's shared state is empty.</summary>
    Public Function StartHost() As ArcMapWindow
        For Each field As FieldInfo In GetType(SolVES_V1.support).Assembly.GetType("SolVES_V1.GlobalMod").GetFields(BindingFlags.Static Or BindingFlags.NonPublic)
            field.SetValue(Nothing, Nothing)
        Next
        Return New ArcMapWindow("SolVES_V1", "SolVES_V1.SolVESToolbar")
    End Function

    Public ReadOnly Homes As New List(Of String)

    ''' <summary>A fresh copy of the sample home folder, removed after the test.</summary>
    Public Function NewHome() As String
        Dim home As String = Path.Combine(Path.GetTempPath(), "solves-" & Guid.NewGuid().ToString("N"))
        Homes.Add(home)
        For Each file As String In Directory.GetFiles(Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "SampleHome"), "*", SearchOption.AllDirectories)
            Dim target As String = home & file.Substring(Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "SampleHome").Length)
            Directory.CreateDirectory(Path.GetDirectoryName(target))
            IO.File.Copy(file, target)
        Next
        Return home
    End Function

    Public Function MenuItem(ByVal host As ArcMapWindow, ByVal ParamArray captions() As String) As ToolStripMenuItem
        Dim items As ToolStripItemCollection = host.MenuBar.Items, item As ToolStripMenuItem = Nothing
        For Each caption As String In captions
            item = items.OfType(Of ToolStripMenuItem)().Single(Function(i) i.Text = caption)
            items = item.DropDownItems
        Next
        Return item
    End Function

    Public Function Find(Of T As Control)(ByVal parent As Control, ByVal name As String) As T
        Return CType(parent.Controls.Find(name, True).Single(), T)
    End Function

    Public Function IsShown(ByVal parent As Control, ByVal name As String) As Boolean
        Return parent.Controls.Find(name, True).Any(Function(c) c.Visible)
    End Function

    ''' <summary>A click as the user makes it: Click and MouseClick; an error that escapes the
    ''' handlers goes where the message loop sends it.</summary>
    Public Sub Press(ByVal parent As Control, ByVal name As String)
        Dim control As Control = Find(Of Control)(parent, name)
        Try
            GetType(Control).GetMethod("OnClick", BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(control, {EventArgs.Empty})
            GetType(Control).GetMethod("OnMouseClick", BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(control, {New MouseEventArgs(MouseButtons.Left, 1, 1, 1, 0)})
        Catch ex As TargetInvocationException
            Application.OnThreadException(ex.InnerException)
        End Try
    End Sub

    Public Function OpenForm(Of T As Form)() As T
        Return Application.OpenForms.OfType(Of T)().Last()
    End Function

    ''' <summary>Picks a folder in the folder dialog and presses its OK.</summary>
    Public Sub ChooseFolder(ByVal dialog As Form, ByVal folder As String)
        Dim tree As Control = AllControls(dialog).Single(Function(c) c.GetType().Name = "FolderBrowserTreeView")
        CType(tree.GetType().GetField("parentDialog", BindingFlags.NonPublic Or BindingFlags.Instance).GetValue(tree), FolderBrowserDialog).SelectedPath = folder
        AllControls(dialog).OfType(Of Button)().Single(Function(b) b.Text = "OK").PerformClick()
    End Sub

    Private Function AllControls(ByVal parent As Control) As IEnumerable(Of Control)
        Return parent.Controls.Cast(Of Control)().SelectMany(Function(c) {c}.Concat(AllControls(c)))
    End Function

    ''' <summary>New SolVES Project on the home folder: the folder button, then OK, and Cancel
    ''' where OK fails.</summary>
    Public Function SetUpProject(ByVal host As ArcMapWindow, ByVal home As String) As Dialogs
        Dim answers As New Dialogs(
            Sub(dialog)
                Find(Of TextBox)(dialog, "tb_forest_Nm").Text = "Sample Forest"
                Find(Of TextBox)(dialog, "tb_SA_Name").Text = "Study Area"
                Find(Of TextBox)(dialog, "tb_hillshade_name").Text = "Hillshade"
                Find(Of TextBox)(dialog, "tb_LocBnd_Name").Text = "States"
                Press(dialog, "PictureBox1")
                Press(dialog, "OK_Button")
                If dialog.Visible Then Press(dialog, "Cancel_Button")
            End Sub,
            Sub(folderDialog) ChooseFolder(folderDialog, home))
        MenuItem(host, "SolVES", "Project Setup", "New SolVES Project").PerformClick()
        answers.Dispose()
        Return answers
    End Function

End Module

''' <summary>Answers the dialogs that are shown while it lives: each message box is read and closed,
''' each other form goes to the next answer, run after the timer's tick so that a dialog that
''' the answer opens is answered too.</summary>
Friend Class Dialogs
    Implements IDisposable
    Public ReadOnly Messages As New List(Of String)
    Private ReadOnly answers As Queue(Of Action(Of Form))
    Private ReadOnly seen As HashSet(Of Form)
    Private WithEvents Ticker As New Timer With {.Interval = 50}

    Public Sub New(ByVal ParamArray answers() As Action(Of Form))
        Me.answers = New Queue(Of Action(Of Form))(answers)
        seen = New HashSet(Of Form)(Application.OpenForms.Cast(Of Form)().Where(Function(f) f.Visible))
        Ticker.Start()
    End Sub

    Private Sub Answer(ByVal sender As Object, ByVal e As EventArgs) Handles Ticker.Tick
        seen.RemoveWhere(Function(f) Not f.Visible)
        For Each form As Form In Application.OpenForms.Cast(Of Form)().ToList()
            If Not form.Visible OrElse Not seen.Add(form) Then Continue For
            If form.GetType().Name = "MessageBoxForm" Then
                Messages.Add(CStr(form.GetType().GetField("msgbox_text", BindingFlags.NonPublic Or BindingFlags.Instance).GetValue(form)))
                form.Close()
            ElseIf answers.Count > 0 Then
                Dim answer As Action(Of Form) = answers.Dequeue()
                form.BeginInvoke(New MethodInvoker(Sub() Reply(answer, form)))
            End If
        Next
    End Sub

    ''' <summary>An error that escapes the answer goes where an event handler's error goes.</summary>
    Private Shared Sub Reply(ByVal answer As Action(Of Form), ByVal form As Form)
        Try
            answer(form)
        Catch ex As Exception
            Application.OnThreadException(ex)
        End Try
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        Ticker.Stop()
    End Sub

End Class

''' <summary>What the add-in wrote to a home folder: table rows by field name and raster cells.</summary>
Friend Module Outputs

    Public Function Rows(ByVal file As String) As List(Of Dictionary(Of String, String))
        Dim lines As String() = IO.File.ReadAllLines(file)
        Dim header As String() = lines(0).Split(ControlChars.Tab)
        Return lines.Skip(1).Select(Function(l) header.Zip(l.Split(ControlChars.Tab), Function(h, v) New With {h, v}).ToDictionary(Function(p) p.h, Function(p) p.v, StringComparer.OrdinalIgnoreCase)).ToList()
    End Function

    Public Function Number(ByVal text As String) As Double
        Return Double.Parse(text, Globalization.CultureInfo.InvariantCulture)
    End Function

    ''' <summary>The cells of an ASCII grid, top row first, NaN for NoData; x and y of the cell centres.</summary>
    Public Function Cells(ByVal file As String) As List(Of Double())
        Dim tokens As String() = IO.File.ReadAllText(file).Split({" "c, ControlChars.Cr, ControlChars.Lf}, StringSplitOptions.RemoveEmptyEntries)
        Dim cols As Integer = CInt(tokens(1)), rowCount As Integer = CInt(tokens(3))
        Dim x0 As Double = Number(tokens(5)), y0 As Double = Number(tokens(7)), size As Double = Number(tokens(9))
        Return Enumerable.Range(0, cols * rowCount).Select(Function(i) New Double() {
            If(tokens(12 + i) = "-9999", Double.NaN, Number(tokens(12 + i))), x0 + (i Mod cols + 0.5) * size, y0 + (rowCount - i \ cols - 0.5) * size}).ToList()
    End Function

    ''' <summary>The value of the grid's cell under a point.</summary>
    Public Function ValueAt(ByVal grid As List(Of Double()), ByVal x As Double, ByVal y As Double) As Double
        Dim size As Double = Math.Abs(grid(0)(1) - grid(1)(1))
        Return grid.Single(Function(c) Math.Abs(c(1) - x) < size / 2 AndAlso Math.Abs(c(2) - y) < size / 2)(0)
    End Function

End Module
