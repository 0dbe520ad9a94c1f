' ArcObjects stand-in: the plain on-disk form of a file geodatabase that the stand-in reads and
' writes. A geodatabase is a folder, a table is <name>.txt (tab-separated, a header of field names,
' OBJECTID first, a SHAPE field of WKT for a feature class), a raster is <name>.asc (ESRI ASCII grid)
' with an optional attribute table <name>.vat.txt. Names match in any letter case.
Imports System.Globalization
Imports System.IO
Imports System.Text.RegularExpressions

Namespace ESRI.ArcGIS.Geodatabase

    ''' <summary>Paths as the add-in writes them (backslashes, any letter case) resolved on disk.</summary>
    Friend Module GdbPath

        Public Function Resolve(ByVal path As String) As String
            Dim parts() As String = path.Replace("\"c, "/"c).Split("/"c)
            Dim current As String = If(path.StartsWith("/") OrElse path.StartsWith("\"), "/", "")
            For Each part As String In parts
                If part = "" Then Continue For
                Dim candidate As String = IO.Path.Combine(current, part)
                If Not Directory.Exists(candidate) AndAlso Not File.Exists(candidate) AndAlso Directory.Exists(If(current = "", ".", current)) Then
                    Dim match As String = Directory.GetFileSystemEntries(If(current = "", ".", current)).FirstOrDefault(
                        Function(e) String.Equals(IO.Path.GetFileName(e), part, StringComparison.OrdinalIgnoreCase))
                    If match IsNot Nothing Then candidate = IO.Path.Combine(current, IO.Path.GetFileName(match))
                End If
                current = candidate
            Next
            Return current
        End Function

        ''' <summary>Splits "<gdb folder>\<name>" into the resolved folder and the dataset name.</summary>
        Public Function Split(ByVal path As String, ByRef name As String) As String
            Dim p As String = path.Replace("\"c, "/"c).TrimEnd("/"c)
            name = p.Substring(p.LastIndexOf("/"c) + 1)
            Return Resolve(p.Substring(0, Math.Max(p.LastIndexOf("/"c), 0)))
        End Function

        ''' <summary>The file of a dataset in a folder, in any letter case, or Nothing.</summary>
        Public Function FindFile(ByVal folder As String, ByVal name As String, ByVal extension As String) As String
            If Not Directory.Exists(folder) Then Return Nothing
            Return Directory.GetFiles(folder).FirstOrDefault(
                Function(f) String.Equals(IO.Path.GetFileName(f), name & extension, StringComparison.OrdinalIgnoreCase))
        End Function

        ''' <summary>Removes every file of a dataset so that an output overwrites it.</summary>
        Public Sub DeleteDataset(ByVal folder As String, ByVal name As String)
            For Each extension As String In {".txt", ".asc", ".vat.txt"}
                Dim existing As String = FindFile(folder, name, extension)
                If existing IsNot Nothing Then File.Delete(existing)
            Next
        End Sub

    End Module

    ''' <summary>A table or feature class in memory.</summary>
    Friend Class TableData
        Public Name As String
        Public Path As String
        Public Fields As New List(Of String)
        Public Rows As New List(Of Object())
        Private Shared ReadOnly Invariant As CultureInfo = CultureInfo.InvariantCulture

        ''' <summary>A field in any letter case, else the one joined or exported field ending in
        ''' "." or "_" and the name; -1 when there is none.</summary>
        Public Function FieldIndex(ByVal fieldName As String) As Integer
            Dim index As Integer = Fields.FindIndex(Function(f) String.Equals(f, fieldName, StringComparison.OrdinalIgnoreCase))
            If index >= 0 Then Return index
            Dim ends As List(Of Integer) = Enumerable.Range(0, Fields.Count).Where(
                Function(i) Fields(i).EndsWith("." & fieldName, StringComparison.OrdinalIgnoreCase) OrElse
                            Fields(i).EndsWith("_" & fieldName, StringComparison.OrdinalIgnoreCase)).ToList()
            Return If(ends.Count = 1, ends(0), -1)
        End Function

        Public Function ShapeIndex() As Integer
            Return FieldIndex("SHAPE")
        End Function

        Public Function NextOid() As Integer
            Return If(Rows.Count = 0, 1, Rows.Max(Function(r) CInt(r(0))) + 1)
        End Function

        Public Function Shape(ByVal row As Object()) As NetTopologySuite.Geometries.Geometry
            Return New NetTopologySuite.IO.WKTReader().Read(CStr(row(ShapeIndex())))
        End Function

        Public Shared Function Load(ByVal filePath As String, ByVal datasetName As String) As TableData
            Dim data As New TableData With {.Name = datasetName, .Path = filePath}
            Dim lines() As String = File.ReadAllLines(filePath)
            data.Fields.AddRange(lines(0).Split(ControlChars.Tab))
            For Each line As String In lines.Skip(1)
                If line = "" Then Continue For
                data.Rows.Add(line.Split(ControlChars.Tab).Select(Function(cell) ParseCell(cell)).ToArray())
            Next
            Return data
        End Function

        Public Shared Function ParseCell(ByVal cell As String) As Object
            Dim whole As Integer, number As Double
            If cell = "" Then Return DBNull.Value
            If Integer.TryParse(cell, NumberStyles.AllowLeadingSign, Invariant, whole) Then Return whole
            If Double.TryParse(cell, NumberStyles.Float, Invariant, number) Then Return number
            Return cell
        End Function

        Public Sub Save()
            Dim lines As New List(Of String) From {String.Join(ControlChars.Tab, Fields)}
            For Each row As Object() In Rows
                lines.Add(String.Join(ControlChars.Tab, row.Select(Function(v) FormatCell(v))))
            Next
            File.WriteAllLines(Path, lines)
        End Sub

        Private Shared Function FormatCell(ByVal value As Object) As String
            If value Is Nothing OrElse IsDBNull(value) Then Return ""
            If TypeOf value Is Double OrElse TypeOf value Is Single Then Return CDbl(value).ToString("R", Invariant)
            Return Convert.ToString(value, Invariant).Replace(ControlChars.Tab, " "c).Replace(vbLf, " ").Replace(vbCr, "")
        End Function

        ''' <summary>A copy of the rows under new names, as a joined layer is exported: the first
        ''' table's OBJECTID is renumbered, "table.field" becomes "table_field", its shape "SHAPE".</summary>
        Public Function Export(ByVal rowsToKeep As IEnumerable(Of Object())) As TableData
            Dim copy As New TableData With {.Name = Name}
            copy.Fields.Add("OBJECTID")
            Dim shapeField As Integer = ShapeIndex()
            For i As Integer = 1 To Fields.Count - 1
                copy.Fields.Add(If(i = shapeField, "SHAPE", Fields(i).Replace("."c, "_"c)))
            Next
            For Each row As Object() In rowsToKeep
                Dim values As Object() = CType(row.Clone(), Object())
                values(0) = copy.Rows.Count + 1
                copy.Rows.Add(values)
            Next
            Return copy
        End Function

        ''' <summary>Numbers compare as numbers, anything else as text; a null never matches.</summary>
        Public Shared Function SameValue(ByVal a As Object, ByVal b As Object) As Boolean
            Return Compare(a, b) = 0
        End Function

        Public Shared Function Compare(ByVal a As Object, ByVal b As Object) As Integer?
            If a Is Nothing OrElse b Is Nothing OrElse IsDBNull(a) OrElse IsDBNull(b) Then Return Nothing
            If (TypeOf a Is Integer OrElse TypeOf a Is Double) AndAlso (TypeOf b Is Integer OrElse TypeOf b Is Double) Then
                Return CDbl(a).CompareTo(CDbl(b))
            End If
            Return String.CompareOrdinal(Convert.ToString(a, Invariant), Convert.ToString(b, Invariant))
        End Function

    End Class

    ''' <summary>Where clauses: comparisons of a field with a number or a 'string', joined by and / or.</summary>
    Friend Class WhereClause
        Private ReadOnly alternatives As New List(Of List(Of Func(Of Object(), Boolean)))

        Public Sub New(ByVal clause As String, ByVal table As TableData)
            If String.IsNullOrWhiteSpace(clause) Then Return
            ' Only comparisons of a field with a literal, joined by AND and OR, are accepted here;
            ' they are read left to right, and AND binds tighter because each OR starts a new
            ' group. Parentheses, LIKE, IN and IS NULL are allowed in file geodatabase SQL, but
            ' here they raise the invalid-statement error.
            Dim tokens As List(Of String) = Regex.Matches(clause, "'(?:[^']|'')*'|[<>=]+|[^\s<>=']+").Cast(Of Match)().Select(Function(m) m.Value).ToList()
            Dim terms As New List(Of Func(Of Object(), Boolean))
            alternatives.Add(terms)
            Dim i As Integer = 0
            Do While i < tokens.Count
                If i > 0 Then
                    If tokens(i).Equals("or", StringComparison.OrdinalIgnoreCase) Then
                        terms = New List(Of Func(Of Object(), Boolean))
                        alternatives.Add(terms)
                    ElseIf Not tokens(i).Equals("and", StringComparison.OrdinalIgnoreCase) Then
                        Throw New ArgumentException("An invalid SQL statement was used: " & clause)
                    End If
                    i += 1
                End If
                If i + 2 >= tokens.Count Then Throw New ArgumentException("An invalid SQL statement was used: " & clause)
                Dim field As Integer = table.FieldIndex(tokens(i).Trim(""""c, "["c, "]"c))
                Dim op As String = tokens(i + 1)
                Dim literal As Object = If(tokens(i + 2).StartsWith("'"), tokens(i + 2).Substring(1, tokens(i + 2).Length - 2).Replace("''", "'"), TableData.ParseCell(tokens(i + 2)))
                If field < 0 OrElse Not {"=", "<>", "<", ">", "<=", ">="}.Contains(op) OrElse TypeOf literal Is String AndAlso Not tokens(i + 2).StartsWith("'") Then
                    Throw New ArgumentException("An invalid SQL statement was used: " & clause)
                End If
                terms.Add(Function(row) Holds(TableData.Compare(row(field), literal), op))
                i += 3
            Loop
        End Sub

        Private Shared Function Holds(ByVal order As Integer?, ByVal op As String) As Boolean
            If Not order.HasValue Then Return False
            Select Case op
                Case "=" : Return order.Value = 0
                Case "<>" : Return order.Value <> 0
                Case "<" : Return order.Value < 0
                Case ">" : Return order.Value > 0
                Case "<=" : Return order.Value <= 0
                Case Else : Return order.Value >= 0
            End Select
        End Function

        Public Function Matches(ByVal row As Object()) As Boolean
            Return alternatives.Count = 0 OrElse alternatives.Any(Function(terms) terms.All(Function(t) t(row)))
        End Function

    End Class

    ''' <summary>A raster in memory: cells top row first, NaN for NoData.</summary>
    Friend Class Grid
        Public Cols, Rows As Integer
        Public XMin, YMin, Cell As Double
        Public Data(,) As Double
        Public IsInteger As Boolean
        Private Shared ReadOnly Invariant As CultureInfo = CultureInfo.InvariantCulture

        Public Sub New(ByVal cols As Integer, ByVal rows As Integer, ByVal xMin As Double, ByVal yMin As Double, ByVal cell As Double, ByVal isInteger As Boolean)
            Me.Cols = cols : Me.Rows = rows : Me.XMin = xMin : Me.YMin = yMin : Me.Cell = cell : Me.IsInteger = isInteger
            ReDim Data(rows - 1, cols - 1)
            For r As Integer = 0 To rows - 1
                For c As Integer = 0 To cols - 1
                    Data(r, c) = Double.NaN
                Next
            Next
        End Sub

        ''' <summary>An empty raster on the same cells.</summary>
        Public Function SameCells(ByVal integerCells As Boolean) As Grid
            Return New Grid(Cols, Rows, XMin, YMin, Cell, integerCells)
        End Function

        Public Function CenterX(ByVal c As Integer) As Double
            Return XMin + (c + 0.5) * Cell
        End Function

        Public Function CenterY(ByVal r As Integer) As Double
            Return YMin + (Rows - r - 0.5) * Cell
        End Function

        Public Function ValueAt(ByVal x As Double, ByVal y As Double) As Double
            Dim c As Integer = CInt(Math.Floor((x - XMin) / Cell))
            Dim r As Integer = CInt(Math.Floor((YMin + Rows * Cell - y) / Cell))
            If c < 0 OrElse r < 0 OrElse c >= Cols OrElse r >= Rows Then Return Double.NaN
            Return Data(r, c)
        End Function

        Public Function Values() As IEnumerable(Of Double)
            Return Data.Cast(Of Double)().Where(Function(v) Not Double.IsNaN(v))
        End Function

        Public Shared Function Load(ByVal filePath As String) As Grid
            Dim tokens As New Queue(Of String)(File.ReadAllText(filePath).Split({" "c, ControlChars.Tab, ControlChars.Cr, ControlChars.Lf}, StringSplitOptions.RemoveEmptyEntries))
            Dim header As New Dictionary(Of String, Double)(StringComparer.OrdinalIgnoreCase)
            Do While tokens.Count > 0 AndAlso Char.IsLetter(tokens.Peek()(0))
                Dim key As String = tokens.Dequeue()
                header(key) = Double.Parse(tokens.Dequeue(), Invariant)
            Loop
            Dim noData As Double = If(header.ContainsKey("NODATA_value"), header("NODATA_value"), -9999)
            Dim cells As List(Of String) = tokens.ToList()
            ' Only the corner form of the origin is read. A file that gives xllcenter and
            ' yllcenter instead, which the ESRI ASCII grid format allows, fails here with a
            ' missing key.
            Dim grid As New Grid(CInt(header("ncols")), CInt(header("nrows")), header("xllcorner"), header("yllcorner"), header("cellsize"),
                                 Not cells.Any(Function(t) t.IndexOfAny({"."c, "e"c, "E"c}) >= 0))
            For i As Integer = 0 To grid.Rows * grid.Cols - 1
                Dim v As Double = Double.Parse(cells(i), Invariant)
                grid.Data(i \ grid.Cols, i Mod grid.Cols) = If(v = noData, Double.NaN, v)
            Next
            Return grid
        End Function

        Public Sub Save(ByVal filePath As String)
            Dim lines As New List(Of String) From {
                "ncols " & Cols, "nrows " & Rows, "xllcorner " & XMin.ToString("R", Invariant),
                "yllcorner " & YMin.ToString("R", Invariant), "cellsize " & Cell.ToString("R", Invariant), "NODATA_value -9999"}
            For r As Integer = 0 To Rows - 1
                Dim line As New List(Of String)
                For c As Integer = 0 To Cols - 1
                    line.Add(FormatValue(Data(r, c)))
                Next
                lines.Add(String.Join(" ", line))
            Next
            File.WriteAllLines(filePath, lines)
        End Sub

        Private Function FormatValue(ByVal v As Double) As String
            If Double.IsNaN(v) Then Return "-9999"
            If IsInteger Then Return CLng(v).ToString(Invariant)
            Dim text As String = v.ToString("R", Invariant)
            Return If(text.IndexOfAny({"."c, "E"c}) >= 0, text, text & ".0")
        End Function

        ''' <summary>The attribute table of an integer raster: Value and Count, ordered by Value.</summary>
        Public Function ValueCounts(ByVal datasetName As String) As TableData
            Dim table As New TableData With {.Name = datasetName}
            table.Fields.AddRange({"OBJECTID", "Value", "Count"})
            For Each g In Values().GroupBy(Function(v) v).OrderBy(Function(v) v.Key)
                table.Rows.Add(New Object() {table.Rows.Count + 1, CInt(g.Key), g.Count()})
            Next
            Return table
        End Function

    End Class

End Namespace
