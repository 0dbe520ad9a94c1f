' ArcObjects stand-in: the geoprocessing tools that the add-in runs, computed from the data on disk
' as each tool's name says. Parameters are the tools' own property names.
Imports System.Globalization
Imports System.IO
Imports System.Text.RegularExpressions
Imports ESRI.ArcGIS.Carto
Imports ESRI.ArcGIS.Geodatabase
Imports ESRI.ArcGIS.Geoprocessor
Imports NetTopologySuite.Geometries

Namespace ESRI.ArcGIS.AnalysisTools

    Public Class [Select]
        Inherits AbstractGPProcess
        Public Property in_features As Object
        Public Property out_feature_class As Object
        Public Property where_clause As Object

        Friend Overrides Sub Run(ByVal gp As Geoprocessor.Geoprocessor)
            DataManagementTools.CopyRows.Copy(gp, in_features, out_feature_class, where_clause)
        End Sub
    End Class

    Public Class TableSelect
        Inherits AbstractGPProcess
        Public Property in_table As Object
        Public Property out_table As Object
        Public Property where_clause As Object

        Friend Overrides Sub Run(ByVal gp As Geoprocessor.Geoprocessor)
            DataManagementTools.CopyRows.Copy(gp, in_table, out_table, where_clause)
        End Sub
    End Class

    ''' <summary>Summary statistics (SUM) per value of the case field: CASE, FREQUENCY, SUM_field.</summary>
    Public Class Statistics
        Inherits AbstractGPProcess
        Public Property in_table As Object
        Public Property out_table As Object
        Public Property statistics_fields As Object
        Public Property case_field As Object

        Friend Overrides Sub Run(ByVal gp As Geoprocessor.Geoprocessor)
            Dim data As TableData = gp.ReadTable(in_table)
            Dim sums As New List(Of Integer)
            For Each spec As String In CStr(statistics_fields).Split(";"c)
                Dim parts() As String = spec.Trim().Split({" "c}, StringSplitOptions.RemoveEmptyEntries)
                ' This stub accepts only SUM in statistics_fields and throws for any other
                ' statistic. The public Summary Statistics tool also computes MEAN, MIN, MAX,
                ' COUNT and others.
                If Not parts(1).Equals("SUM", StringComparison.OrdinalIgnoreCase) Then Throw New ArgumentException("Statistic " & parts(1) & " is not supported")
                sums.Add(FieldOf(data, parts(0)))
            Next
            Dim caseIndex As Integer = FieldOf(data, CStr(case_field))
            Dim result As New TableData
            result.Fields.AddRange({"OBJECTID", data.Fields(caseIndex), "FREQUENCY"})
            result.Fields.AddRange(sums.Select(Function(i) "SUM_" & data.Fields(i)))
            For Each group In data.Rows.GroupBy(Function(r) r(caseIndex)).OrderBy(Function(g) g.Key, Comparer(Of Object).Create(Function(a, b) If(TableData.Compare(a, b), 0)))
                Dim values As New List(Of Object) From {result.Rows.Count + 1, group.Key, group.Count()}
                values.AddRange(sums.Select(Function(i) CObj(group.Sum(Function(r) If(IsDBNull(r(i)), 0, CDbl(r(i)))))))
                result.Rows.Add(values.ToArray())
            Next
            gp.WriteTable(out_table, result)
        End Sub

        Friend Shared Function FieldOf(ByVal data As TableData, ByVal name As String) As Integer
            Dim index As Integer = data.FieldIndex(name)
            If index < 0 Then Throw New ArgumentException("Field " & name & " does not exist in " & data.Name)
            Return index
        End Function
    End Class

End Namespace

Namespace ESRI.ArcGIS.DataManagementTools

    Public Class CopyRows
        Inherits AbstractGPProcess
        Public Property in_rows As Object
        Public Property out_table As Object

        Friend Overrides Sub Run(ByVal gp As Geoprocessor.Geoprocessor)
            Copy(gp, in_rows, out_table, Nothing)
        End Sub

        ''' <summary>Writes the rows that meet the where clause; a joined input's fields come out as
        ''' "table_field".</summary>
        Friend Shared Sub Copy(ByVal gp As Geoprocessor.Geoprocessor, ByVal input As Object, ByVal output As Object, ByVal where As Object)
            Dim data As TableData = gp.ReadTable(input)
            Dim clause As New WhereClause(CStr(where), data)
            gp.WriteTable(output, data.Export(data.Rows.Where(Function(r) clause.Matches(r))))
        End Sub
    End Class

    Public Class CopyFeatures
        Inherits AbstractGPProcess
        Public Property in_features As Object
        Public Property out_feature_class As Object

        Friend Overrides Sub Run(ByVal gp As Geoprocessor.Geoprocessor)
            gp.ReadFeatures(in_features)
            CopyRows.Copy(gp, in_features, out_feature_class, Nothing)
        End Sub
    End Class

    Public Class MakeFeatureLayer
        Inherits AbstractGPProcess
        Public Property in_features As Object
        Public Property out_layer As Object

        Friend Overrides Sub Run(ByVal gp As Geoprocessor.Geoprocessor)
            Geoprocessor.Geoprocessor.AddToMap(New FeatureLayer With {.Name = CStr(out_layer), .FeatureClass = New FileTable(gp.ReadFeatures(in_features))})
        End Sub
    End Class

    Public Class MakeTableView
        Inherits AbstractGPProcess
        Public Property in_table As Object
        Public Property out_view As Object

        Friend Overrides Sub Run(ByVal gp As Geoprocessor.Geoprocessor)
            Geoprocessor.Geoprocessor.AddToMap(New StandaloneTable With {.Name = CStr(out_view), .Table = New FileTable(gp.ReadTable(in_table))})
        End Sub
    End Class

    ''' <summary>Joins a table to a layer or view (keeping all its rows); the fields become
    ''' "table.field".</summary>
    Public Class AddJoin
        Inherits AbstractGPProcess
        Public Property in_layer_or_view As Object
        Public Property in_field As Object
        Public Property join_table As Object
        Public Property join_field As Object

        Friend Overrides Sub Run(ByVal gp As Geoprocessor.Geoprocessor)
            Dim item As Object = Geoprocessor.Geoprocessor.InMap(in_layer_or_view)
            If Not TypeOf item Is FeatureLayer AndAlso Not TypeOf item Is StandaloneTable Then Throw New ArgumentException(CStr(in_layer_or_view) & " is not a layer or table view")
            Dim left As TableData = gp.ReadTable(in_layer_or_view), right As TableData = gp.ReadTable(join_table)
            Dim leftKey As Integer = AnalysisTools.Statistics.FieldOf(left, CStr(in_field)), rightKey As Integer = AnalysisTools.Statistics.FieldOf(right, CStr(join_field))
            Dim joined As New TableData With {.Name = left.Name}
            joined.Fields.AddRange(left.Fields.Select(Function(f) If(f.Contains("."), f, left.Name & "." & f)))
            joined.Fields.AddRange(right.Fields.Select(Function(f) If(f.Contains("."), f, right.Name & "." & f)))
            For Each row As Object() In left.Rows
                Dim match As Object() = right.Rows.FirstOrDefault(Function(r) TableData.SameValue(row(leftKey), r(rightKey)))
                joined.Rows.Add(row.Concat(If(match, Enumerable.Repeat(CObj(DBNull.Value), right.Fields.Count))).ToArray())
            Next
            If TypeOf item Is FeatureLayer Then CType(item, FeatureLayer).FeatureClass = New FileTable(joined) Else CType(item, StandaloneTable).Table = New FileTable(joined)
        End Sub
    End Class

    ''' <summary>Adds the join table's fields to the input table for good; a name already there
    ''' gets "_1".</summary>
    Public Class JoinField
        Inherits AbstractGPProcess
        Public Property in_data As Object
        Public Property in_field As Object
        Public Property join_table As Object
        Public Property join_field As Object

        Friend Overrides Sub Run(ByVal gp As Geoprocessor.Geoprocessor)
            Dim data As TableData = gp.ReadTable(in_data), other As TableData = gp.ReadTable(join_table)
            Dim key As Integer = AnalysisTools.Statistics.FieldOf(data, CStr(in_field)), otherKey As Integer = AnalysisTools.Statistics.FieldOf(other, CStr(join_field))
            Dim added As List(Of Integer) = Enumerable.Range(1, other.Fields.Count - 1).Where(Function(i) i <> otherKey).ToList()
            For Each i As Integer In added
                Dim name As String = other.Fields(i)
                If data.Fields.Any(Function(f) f.Equals(name, StringComparison.OrdinalIgnoreCase)) Then name &= "_1"
                data.Fields.Add(name)
            Next
            For r As Integer = 0 To data.Rows.Count - 1
                Dim row As Object() = data.Rows(r)
                Dim match As Object() = other.Rows.FirstOrDefault(Function(o) TableData.SameValue(row(key), o(otherKey)))
                data.Rows(r) = row.Concat(added.Select(Function(i) If(match Is Nothing, DBNull.Value, match(i)))).ToArray()
            Next
            data.Save()
        End Sub
    End Class

    Public Class AddField
        Inherits AbstractGPProcess
        Public Property in_table As Object
        Public Property field_name As Object
        Public Property field_type As Object

        Friend Overrides Sub Run(ByVal gp As Geoprocessor.Geoprocessor)
            Dim data As TableData = gp.ReadTable(in_table)
            If data.Fields.Any(Function(f) f.Equals(CStr(field_name), StringComparison.OrdinalIgnoreCase)) Then Throw New ArgumentException("Field " & CStr(field_name) & " already exists")
            ' field_type is ignored here, so the new field is just a name with DBNull values. The
            ' public Add Field tool creates a field of the requested type.
            data.Fields.Add(CStr(field_name))
            For r As Integer = 0 To data.Rows.Count - 1
                data.Rows(r) = data.Rows(r).Concat({DBNull.Value}).ToArray()
            Next
            data.Save()
        End Sub
    End Class

    ''' <summary>Expressions of the form "[FIELD] *number".</summary>
    Public Class CalculateField
        Inherits AbstractGPProcess
        Public Property in_table As Object
        Public Property field As Object
        Public Property expression As Object

        Friend Overrides Sub Run(ByVal gp As Geoprocessor.Geoprocessor)
            Dim data As TableData = gp.ReadTable(in_table)
            ' This stub understands only expressions shaped like "[FIELD] * number" and throws for
            ' anything else. The public Calculate Field tool evaluates general expressions.
            Dim m As Match = Regex.Match(CStr(expression), "^\s*\[(\w+)\]\s*\*\s*(\S+)\s*$")
            Dim factor As Double
            If Not m.Success OrElse Not Double.TryParse(m.Groups(2).Value, NumberStyles.Float, CultureInfo.InvariantCulture, factor) Then Throw New ArgumentException("Invalid expression " & CStr(expression))
            Dim source As Integer = AnalysisTools.Statistics.FieldOf(data, m.Groups(1).Value), target As Integer = AnalysisTools.Statistics.FieldOf(data, CStr(field))
            For Each row As Object() In data.Rows
                row(target) = If(IsDBNull(row(source)), DBNull.Value, CObj(CDbl(row(source)) * factor))
            Next
            data.Save()
        End Sub
    End Class

    Public Class CreateTable
        Inherits AbstractGPProcess
        Public Property out_path As Object
        Public Property out_name As Object
        Public Property template As Object

        Friend Overrides Sub Run(ByVal gp As Geoprocessor.Geoprocessor)
            Dim table As New TableData
            table.Fields.AddRange(gp.ReadTable(template).Fields)
            gp.WriteTable(CStr(out_path) & "\" & CStr(out_name), table)
        End Sub
    End Class

    Public Class GetCount
        Inherits AbstractGPProcess
        Public Property in_rows As Object
        Public Property row_count As Object

        Friend Overrides Sub Run(ByVal gp As Geoprocessor.Geoprocessor)
            row_count = gp.ReadTable(in_rows).Rows.Count
            gp.Note(0, "Row Count = " & CStr(row_count))
        End Sub
    End Class

    ''' <summary>Deletes a geodatabase folder.</summary>
    Public Class Delete
        Inherits AbstractGPProcess
        Public Property in_data As Object

        Friend Overrides Sub Run(ByVal gp As Geoprocessor.Geoprocessor)
            ' This stub deletes only a folder that in_data resolves to, and throws otherwise. The
            ' public Delete tool also removes feature classes, tables and rasters inside a
            ' geodatabase.
            Dim folder As String = GdbPath.Resolve(CStr(in_data))
            If Not Directory.Exists(folder) Then Throw New ArgumentException(CStr(in_data) & " does not exist")
            Directory.Delete(folder, True)
        End Sub
    End Class

    ''' <summary>Nearest-neighbour resampling to a new cell size, on the input's lower-left origin.</summary>
    Public Class Resample
        Inherits AbstractGPProcess
        Public Property in_raster As Object
        Public Property out_raster As Object
        Public Property cell_size As Object
        Public Property resampling_type As Object

        Friend Overrides Sub Run(ByVal gp As Geoprocessor.Geoprocessor)
            Dim source As Grid = gp.ReadRaster(in_raster)
            Dim cell As Double = CDbl(cell_size)
            ' resampling_type is ignored, so the output is always nearest neighbour. The public
            ' Resample tool also offers bilinear, cubic and majority resampling.
            Dim result As New Grid(CInt(Math.Ceiling(source.Cols * source.Cell / cell - 0.000001)), CInt(Math.Ceiling(source.Rows * source.Cell / cell - 0.000001)),
                                   source.XMin, source.YMin, cell, source.IsInteger)
            For r As Integer = 0 To result.Rows - 1
                For c As Integer = 0 To result.Cols - 1
                    result.Data(r, c) = source.ValueAt(result.CenterX(c), result.CenterY(r))
                Next
            Next
            gp.WriteRaster(out_raster, result)
        End Sub
    End Class

End Namespace

Namespace ESRI.ArcGIS.SpatialAnalystTools

    ''' <summary>Kernel density of points (quartic kernel), weighted by the population field, per
    ''' square map unit, on the cells of the Extent environment.</summary>
    Public Class KernelDensity
        Inherits AbstractGPProcess
        Public Property in_features As Object
        Public Property out_raster As Object
        Public Property cell_size As Object
        Public Property population_field As Object
        Public Property search_radius As Object
        Public Property area_unit_scale_factor As Object

        Friend Overrides Sub Run(ByVal gp As Geoprocessor.Geoprocessor)
            Dim data As TableData = gp.ReadFeatures(in_features)
            Dim weight As Integer = AnalysisTools.Statistics.FieldOf(data, CStr(population_field))
            Dim points = data.Rows.Select(Function(r) New With {.At = data.Shape(r).Coordinate, .Weight = If(IsDBNull(r(weight)), 0.0, CDbl(r(weight)))}).ToList()
            ' The output cells come only from the Extent environment, and search_radius must be
            ' given. area_unit_scale_factor is ignored, so densities are per square map unit. The
            ' public Kernel Density tool scales by the area unit and can work out a default
            ' radius.
            Dim box() As Double = gp.Env("Extent").Split({" "c}, StringSplitOptions.RemoveEmptyEntries).Select(Function(v) Double.Parse(v, CultureInfo.InvariantCulture)).ToArray()
            Dim cell As Double = CDbl(cell_size), radius As Double = CDbl(search_radius)
            Dim result As New Grid(Math.Max(1, CInt(Math.Ceiling((box(2) - box(0)) / cell - 0.000001))), Math.Max(1, CInt(Math.Ceiling((box(3) - box(1)) / cell - 0.000001))), box(0), box(1), cell, False)
            For r As Integer = 0 To result.Rows - 1
                For c As Integer = 0 To result.Cols - 1
                    Dim x As Double = result.CenterX(c), y As Double = result.CenterY(r)
                    result.Data(r, c) = points.Sum(Function(p)
                                                       Dim share As Double = ((p.At.X - x) ^ 2 + (p.At.Y - y) ^ 2) / radius ^ 2
                                                       Return If(share < 1, 3 / Math.PI * p.Weight * (1 - share) ^ 2 / radius ^ 2, 0)
                                                   End Function)
                Next
            Next
            gp.WriteRaster(out_raster, result)
        End Sub
    End Class

    ''' <summary>Each cell of a zone gets the zone's statistic of the value raster.</summary>
    Public Class ZonalStatistics
        Inherits AbstractGPProcess
        Public Property in_zone_data As Object
        Public Property zone_field As Object
        Public Property in_value_raster As Object
        Public Property out_raster As Object
        Public Property statistics_type As Object
        Public Property ignore_nodata As Object

        Friend Overrides Sub Run(ByVal gp As Geoprocessor.Geoprocessor)
            Dim values As Grid = Nothing, zones As Grid = Nothing
            ' ignore_nodata is ignored. PerZone always skips cells whose value is NoData. With the
            ' public tool's NODATA option, a zone holding any NoData cell gives NoData instead.
            ZonalStatisticsAsTable.Read(gp, in_zone_data, CStr(zone_field), in_value_raster, zones, values)
            Dim stats As Dictionary(Of Double, Dictionary(Of String, Double)) = ZonalStatisticsAsTable.PerZone(zones, values)
            Dim result As Grid = zones.SameCells(values.IsInteger AndAlso Not {"MEAN", "STD"}.Contains(CStr(statistics_type).ToUpperInvariant()))
            For r As Integer = 0 To result.Rows - 1
                For c As Integer = 0 To result.Cols - 1
                    If stats.ContainsKey(zones.Data(r, c)) Then result.Data(r, c) = stats(zones.Data(r, c))(CStr(statistics_type).ToUpperInvariant().Replace("MAXIMUM", "MAX").Replace("MINIMUM", "MIN"))
                Next
            Next
            gp.WriteRaster(out_raster, result)
        End Sub
    End Class

    ''' <summary>A table of statistics of the value raster per zone: VALUE COUNT AREA MIN MAX RANGE
    ''' MEAN STD SUM VARIETY MAJORITY MINORITY MEDIAN.</summary>
    Public Class ZonalStatisticsAsTable
        Inherits AbstractGPProcess
        Public Property in_zone_data As Object
        Public Property zone_field As Object
        Public Property in_value_raster As Object
        Public Property out_table As Object
        Public Property ignore_nodata As Object
        Private Shared ReadOnly Columns() As String = {"COUNT", "AREA", "MIN", "MAX", "RANGE", "MEAN", "STD", "SUM", "VARIETY", "MAJORITY", "MINORITY", "MEDIAN"}

        Friend Overrides Sub Run(ByVal gp As Geoprocessor.Geoprocessor)
            Dim values As Grid = Nothing, zones As Grid = Nothing
            ' ignore_nodata is ignored here too, so NoData value cells are always left out of each
            ' zone's statistics, whatever the option says.
            Read(gp, in_zone_data, CStr(zone_field), in_value_raster, zones, values)
            Dim table As New TableData
            table.Fields.AddRange({"OBJECTID", "VALUE"})
            table.Fields.AddRange(Columns)
            For Each zone In PerZone(zones, values).OrderBy(Function(z) z.Key)
                Dim row As New List(Of Object) From {table.Rows.Count + 1, If(zones.IsInteger, CObj(CInt(zone.Key)), zone.Key)}
                row.AddRange(Columns.Select(Function(name) If(name = "AREA", zone.Value("COUNT") * zones.Cell * zones.Cell, zone.Value(name))).Select(
                    Function(v, i) If(i = 0 OrElse i = 8 OrElse (values.IsInteger AndAlso i >= 9), CObj(CInt(v)), CObj(v))))
                table.Rows.Add(row.ToArray())
            Next
            gp.WriteTable(out_table, table)
        End Sub

        ''' <summary>Zones and values on the cells of the first raster input, cells outside the mask
        ''' left out.</summary>
        Friend Shared Sub Read(ByVal gp As Geoprocessor.Geoprocessor, ByVal zoneData As Object, ByVal zoneField As String, ByVal valueData As Object, ByRef zones As Grid, ByRef values As Grid)
            Dim valueGrid As Grid = gp.ReadRaster(valueData)
            Dim cells As Grid = If(gp.IsRaster(zoneData), gp.ReadRaster(zoneData), valueGrid)
            zones = gp.Mask(gp.Zones(zoneData, zoneField, cells))
            values = cells.SameCells(valueGrid.IsInteger)
            For r As Integer = 0 To cells.Rows - 1
                For c As Integer = 0 To cells.Cols - 1
                    values.Data(r, c) = valueGrid.ValueAt(cells.CenterX(c), cells.CenterY(r))
                Next
            Next
        End Sub

        ''' <summary>The statistics of each zone's cells that have a value.</summary>
        Friend Shared Function PerZone(ByVal zones As Grid, ByVal values As Grid) As Dictionary(Of Double, Dictionary(Of String, Double))
            Dim cells As New Dictionary(Of Double, List(Of Double))
            For r As Integer = 0 To zones.Rows - 1
                For c As Integer = 0 To zones.Cols - 1
                    If Double.IsNaN(zones.Data(r, c)) OrElse Double.IsNaN(values.Data(r, c)) Then Continue For
                    If Not cells.ContainsKey(zones.Data(r, c)) Then cells(zones.Data(r, c)) = New List(Of Double)
                    cells(zones.Data(r, c)).Add(values.Data(r, c))
                Next
            Next
            Dim result As New Dictionary(Of Double, Dictionary(Of String, Double))
            For Each zone In cells
                Dim v As List(Of Double) = zone.Value.OrderBy(Function(x) x).ToList()
                Dim counts = v.GroupBy(Function(x) x).Select(Function(g) New With {.Value = g.Key, .Count = g.Count()}).ToList()
                Dim mean As Double = v.Average()
                result(zone.Key) = New Dictionary(Of String, Double) From {
                    {"COUNT", v.Count}, {"MIN", v.First()}, {"MAX", v.Last()}, {"RANGE", v.Last() - v.First()}, {"MEAN", mean},
                    {"STD", Math.Sqrt(v.Average(Function(x) (x - mean) ^ 2))}, {"SUM", v.Sum()}, {"VARIETY", counts.Count},
                    {"MAJORITY", counts.OrderByDescending(Function(g) g.Count).First().Value},
                    {"MINORITY", counts.OrderBy(Function(g) g.Count).First().Value},
                    {"MEDIAN", If(v.Count Mod 2 = 1, v(v.Count \ 2), (v(v.Count \ 2 - 1) + v(v.Count \ 2)) / 2)}}
            Next
            Return result
        End Function
    End Class

    ''' <summary>Per cell, the maximum of the inputs that have a value.</summary>
    Public Class CellStatistics
        Inherits AbstractGPProcess
        Public Property in_rasters_or_constants As Object
        Public Property out_raster As Object
        Public Property statistics_type As Object

        Friend Overrides Sub Run(ByVal gp As Geoprocessor.Geoprocessor)
            ' This stub supports only MAXIMUM and throws for any other statistics_type. The public
            ' Cell Statistics tool also offers MEAN, MINIMUM, SUM and other statistics.
            If Not CStr(statistics_type).Equals("MAXIMUM", StringComparison.OrdinalIgnoreCase) Then Throw New ArgumentException("Statistic " & CStr(statistics_type) & " is not supported")
            Dim inputs As List(Of Object) = CStr(in_rasters_or_constants).Split(";"c).Select(Function(s) CObj(s.Trim())).ToList()
            gp.WriteRaster(out_raster, gp.Local(inputs, gp.AllInteger(inputs), True, Function(v) v.Max()))
        End Sub
    End Class

    Public Class SquareRoot
        Inherits AbstractGPProcess
        Public Property in_raster_or_constant As Object
        Public Property out_raster As Object

        Friend Overrides Sub Run(ByVal gp As Geoprocessor.Geoprocessor)
            gp.WriteRaster(out_raster, gp.Local({in_raster_or_constant}, False, False, Function(v) If(v(0) < 0, Double.NaN, Math.Sqrt(v(0)))))
        End Sub
    End Class

    ''' <summary>Truncates toward zero to whole numbers.</summary>
    Public Class Int
        Inherits AbstractGPProcess
        Public Property in_raster_or_constant As Object
        Public Property out_raster As Object

        Friend Overrides Sub Run(ByVal gp As Geoprocessor.Geoprocessor)
            gp.WriteRaster(out_raster, gp.Local({in_raster_or_constant}, True, False, Function(v) Math.Truncate(v(0))))
        End Sub
    End Class

    Public Class Divide
        Inherits AbstractGPProcess
        Public Property in_raster_or_constant1 As Object
        Public Property in_raster_or_constant2 As Object
        Public Property out_raster As Object

        Friend Overrides Sub Run(ByVal gp As Geoprocessor.Geoprocessor)
            gp.WriteRaster(out_raster, gp.Local({in_raster_or_constant1, in_raster_or_constant2}, False, False, Function(v) If(v(1) = 0, Double.NaN, v(0) / v(1))))
        End Sub
    End Class

    Public Class Plus
        Inherits AbstractGPProcess
        Public Property in_raster_or_constant1 As Object
        Public Property in_raster_or_constant2 As Object
        Public Property out_raster As Object

        Friend Overrides Sub Run(ByVal gp As Geoprocessor.Geoprocessor)
            Dim inputs As Object() = {in_raster_or_constant1, in_raster_or_constant2}
            gp.WriteRaster(out_raster, gp.Local(inputs, gp.AllInteger(inputs), False, Function(v) v(0) + v(1)))
        End Sub
    End Class

    Public Class Times
        Inherits AbstractGPProcess
        Public Property in_raster_or_constant1 As Object
        Public Property in_raster_or_constant2 As Object
        Public Property out_raster As Object

        Friend Overrides Sub Run(ByVal gp As Geoprocessor.Geoprocessor)
            Dim inputs As Object() = {in_raster_or_constant1, in_raster_or_constant2}
            gp.WriteRaster(out_raster, gp.Local(inputs, gp.AllInteger(inputs), False, Function(v) v(0) * v(1)))
        End Sub
    End Class

    ''' <summary>The sum of rasters times their weights: "raster VALUE weight; ...".</summary>
    Public Class WeightedSum
        Inherits AbstractGPProcess
        Public Property in_rasters As Object
        Public Property out_raster As Object

        Friend Overrides Sub Run(ByVal gp As Geoprocessor.Geoprocessor)
            Dim entries() As String = CStr(in_rasters).Split(";"c).Select(Function(s) s.Trim()).Where(Function(s) s <> "").ToArray()
            Dim rasters As New List(Of Object), weights As New List(Of Double)
            For Each entry As String In entries
                ' The middle token of each entry, such as VALUE, is skipped, so each raster's cell
                ' values are always what gets weighted. The public Weighted Sum tool reads the
                ' named field.
                Dim m As Match = Regex.Match(entry, "^(.+)\s+\S+\s+(\S+)$")
                rasters.Add(m.Groups(1).Value)
                weights.Add(Double.Parse(m.Groups(2).Value, NumberStyles.Float, CultureInfo.InvariantCulture))
            Next
            gp.WriteRaster(out_raster, gp.Local(rasters, False, False, Function(v) Enumerable.Range(0, v.Length).Sum(Function(i) v(i) * weights(i))))
        End Sub
    End Class

    ''' <summary>Ranges "from to new" or values "old new", separated by ";"; other values become
    ''' NoData.</summary>
    Public Class Reclassify
        Inherits AbstractGPProcess
        Public Property in_raster As Object
        Public Property reclass_field As Object
        Public Property remap As Object
        Public Property out_raster As Object
        Public Property missing_values As Object

        Friend Overrides Sub Run(ByVal gp As Geoprocessor.Geoprocessor)
            Dim rules As New List(Of Double())
            For Each entry As String In CStr(remap).Split(";"c).Select(Function(s) s.Trim()).Where(Function(s) s <> "")
                Dim parts() As Double = entry.Split({" "c}, StringSplitOptions.RemoveEmptyEntries).Select(
                    Function(p) Double.Parse(p, NumberStyles.Float, CultureInfo.InvariantCulture)).ToArray()
                rules.Add(If(parts.Length = 2, {parts(0), parts(0), parts(1)}, parts))
            Next
            ' reclass_field and missing_values are ignored here. A value that matches no rule
            ' always becomes NoData. With missing_values DATA, the public Reclassify tool keeps
            ' the original value instead.
            gp.WriteRaster(out_raster, gp.Local({in_raster}, True, False, Function(v)
                                                                              Dim rule As Double() = rules.FirstOrDefault(Function(x) x(0) <= v(0) AndAlso v(0) <= x(1))
                                                                              Return If(rule IsNot Nothing, rule(2), Double.NaN)
                                                                          End Function))
        End Sub
    End Class

End Namespace

Namespace ESRI.ArcGIS.SpatialStatisticsTools

    ''' <summary>Average nearest neighbour: observed mean distance over the one expected for a
    ''' random pattern on the area of the points' enclosing rectangle, and its z-score.</summary>
    Public Class AverageNearestNeighbor
        Inherits AbstractGPProcess
        Public Property Input_Feature_Class As Object
        Public Property Distance_Method As Object
        Public Property NNRatio As Object
        Public Property NNZScore As Object

        Friend Overrides Sub Run(ByVal gp As Geoprocessor.Geoprocessor)
            Dim data As TableData = gp.ReadFeatures(Input_Feature_Class)
            Dim points As List(Of Coordinate) = data.Rows.Select(Function(r) data.Shape(r).Coordinate).ToList()
            If points.Count < 2 Then Throw New ArgumentException("Average Nearest Neighbor needs at least two features")
            Dim n As Double = points.Count
            Dim area As Double = (points.Max(Function(p) p.X) - points.Min(Function(p) p.X)) * (points.Max(Function(p) p.Y) - points.Min(Function(p) p.Y))
            ' Distance_Method is ignored, so distances are always straight-line. The public
            ' Average Nearest Neighbor tool also offers Manhattan distance.
            Dim observed As Double = points.Average(Function(p) points.Where(Function(q) q IsNot p).Min(Function(q) p.Distance(q)))
            Dim expected As Double = 0.5 / Math.Sqrt(n / area)
            NNRatio = observed / expected
            NNZScore = (observed - expected) / (0.26136 / Math.Sqrt(n * n / area))
            gp.Note(0, "Nearest Neighbor Ratio: " & CStr(NNRatio))
            gp.Note(0, "z-score: " & CStr(NNZScore))
        End Sub
    End Class

End Namespace
