' ArcObjects stand-in: the geoprocessor. Tools do their work on the data on disk; a tool input is
' a layer or view of the focus map by name first, else a dataset path "<gdb folder>\<name>";
' outputs overwrite and are added to the focus map, as ArcMap does by default.
Imports System.IO
Imports System.Runtime.InteropServices
Imports ESRI.ArcGIS.ArcMapUI
Imports ESRI.ArcGIS.Carto
Imports ESRI.ArcGIS.Geodatabase
Imports NetTopologySuite.Geometries

Namespace ESRI.ArcGIS.Geoprocessor

    ''' <summary>A geoprocessing tool; its parameters are its properties.</summary>
    Public MustInherit Class AbstractGPProcess
        Friend MustOverride Sub Run(ByVal gp As Geoprocessor)
    End Class

    Public Class Geoprocessor
        Private ReadOnly environment As New Dictionary(Of String, Object)(StringComparer.OrdinalIgnoreCase)
        Private ReadOnly messages As New List(Of KeyValuePair(Of Integer, String))

        Public Sub SetEnvironmentValue(ByVal environmentName As String, ByVal Value As Object)
            environment(environmentName) = Value
        End Sub

        ''' <summary>Runs the tool; throws when it fails, with its error messages.</summary>
        Public Function Execute(ByVal process As AbstractGPProcess, ByVal trackCancel As Object) As Object
            ' The trackCancel argument is never read, so a run cannot be cancelled from outside in
            ' this stub, unlike ArcObjects, where the Geoprocessor reports progress to the
            ' ITrackCancel it is given and can be stopped through it.
            messages.Clear()
            Note(0, "Executing: " & process.GetType().Name)
            Note(0, "Start Time: " & Now)
            Try
                process.Run(Me)
            Catch ex As Exception
                Note(2, "ERROR: " & ex.Message)
                Note(2, "Failed to execute (" & process.GetType().Name & ").")
                Throw New COMException(GetMessages(2))
            End Try
            Note(0, "Succeeded at " & Now)
            ' Returns Nothing in this stub, unlike ArcObjects, whose Execute returns a
            ' geoprocessing result object (IGeoProcessorResult) for the run.
            Return Nothing
        End Function

        ''' <summary>The last run's messages: all of them, or those of one severity (2 = errors).</summary>
        Public Function GetMessages(ByVal severity As Object) As String
            Return String.Join(vbCrLf, messages.Where(Function(m) severity Is Nothing OrElse m.Key = CInt(severity)).Select(Function(m) m.Value))
        End Function

        Friend Sub Note(ByVal severity As Integer, ByVal text As String)
            messages.Add(New KeyValuePair(Of Integer, String)(severity, text))
        End Sub

        Friend Function Env(ByVal name As String) As String
            Return If(environment.ContainsKey(name), CStr(environment(name)), Nothing)
        End Function

        Private Shared Function FocusMap() As Map
            Return If(MxApplication.Current Is Nothing, Nothing, CType(MxApplication.Current.MxDocument.FocusMap, Map))
        End Function

        ''' <summary>The focus map's layer or standalone table of that name, or Nothing.</summary>
        Friend Shared Function InMap(ByVal input As Object) As Object
            Dim map As Map = FocusMap()
            If map Is Nothing OrElse Not TypeOf input Is String Then Return Nothing
            For i As Integer = 0 To map.LayerCount - 1
                If String.Equals(map.Layer(i).Name, CStr(input), StringComparison.OrdinalIgnoreCase) Then Return map.Layer(i)
            Next
            For i As Integer = 0 To map.StandaloneTableCount - 1
                If String.Equals(map.StandaloneTable(i).Name, CStr(input), StringComparison.OrdinalIgnoreCase) Then Return map.StandaloneTable(i)
            Next
            Return Nothing
        End Function

        ''' <summary>The rows of a layer, view, table, feature class or raster attribute table.</summary>
        Friend Function ReadTable(ByVal input As Object) As TableData
            Dim item As Object = InMap(input)
            If TypeOf item Is FeatureLayer Then Return CType(CType(item, FeatureLayer).FeatureClass, FileTable).Data
            If TypeOf item Is StandaloneTable Then Return CType(CType(item, StandaloneTable).Table, FileTable).Data
            Dim name As String = Nothing
            Dim folder As String = GdbPath.Split(CStr(input), name)
            Dim file As String = GdbPath.FindFile(folder, name, ".txt")
            If file IsNot Nothing Then Return TableData.Load(file, Path.GetFileNameWithoutExtension(file))
            file = GdbPath.FindFile(folder, name, ".asc")
            If file IsNot Nothing AndAlso New FileRaster(file).Table() IsNot Nothing Then Return New FileRaster(file).Table()
            Throw New ArgumentException("Dataset " & CStr(input) & " does not exist or is not supported")
        End Function

        Friend Function ReadFeatures(ByVal input As Object) As TableData
            Dim data As TableData = ReadTable(input)
            If data.ShapeIndex() < 0 Then Throw New ArgumentException(CStr(input) & " is not a feature class")
            Return data
        End Function

        ''' <summary>A raster dataset object or raster path.</summary>
        Friend Function ReadRaster(ByVal input As Object) As Grid
            If TypeOf input Is FileRaster Then Return CType(input, FileRaster).Grid
            Dim name As String = Nothing
            Dim file As String = GdbPath.FindFile(GdbPath.Split(CStr(input), name), name, ".asc")
            If file Is Nothing Then Throw New ArgumentException("Raster " & CStr(input) & " does not exist")
            Return Grid.Load(file)
        End Function

        Friend Function IsRaster(ByVal input As Object) As Boolean
            If TypeOf input Is FileRaster Then Return True
            Dim name As String = Nothing
            Return TypeOf input Is String AndAlso GdbPath.FindFile(GdbPath.Split(CStr(input), name), name, ".asc") IsNot Nothing
        End Function

        Private Shared Function Target(ByVal output As Object, ByRef name As String) As String
            Dim folder As String = GdbPath.Split(CStr(output), name)
            If Not Directory.Exists(folder) Then Throw New ArgumentException("The output location " & folder & " does not exist")
            GdbPath.DeleteDataset(folder, name)
            Return folder
        End Function

        Friend Sub WriteTable(ByVal output As Object, ByVal data As TableData)
            Dim name As String = Nothing
            data.Path = Path.Combine(Target(output, name), name & ".txt")
            data.Name = name
            data.Save()
            If data.ShapeIndex() >= 0 Then
                AddToMap(New FeatureLayer With {.Name = name, .FeatureClass = New FileTable(data)})
            Else
                AddToMap(New StandaloneTable With {.Table = New FileTable(data)})
            End If
        End Sub

        Friend Sub WriteRaster(ByVal output As Object, ByVal grid As Grid)
            Dim name As String = Nothing
            Dim file As String = Path.Combine(Target(output, name), name & ".asc")
            Mask(grid).Save(file)
            Dim layer As New RasterLayer
            layer.CreateFromDataset(New FileRaster(file))
            AddToMap(layer)
        End Sub

        ''' <summary>Adds the output to the focus map, in place of one of the same name.</summary>
        Friend Shared Sub AddToMap(ByVal item As Object)
            Dim map As Map = FocusMap()
            If map Is Nothing Then Return
            Dim name As String = If(TypeOf item Is ILayer, CType(item, ILayer).Name, CType(item, IStandaloneTable).Name)
            Dim previous As Object = InMap(name)
            If TypeOf previous Is ILayer Then map.DeleteLayer(CType(previous, ILayer))
            If TypeOf previous Is IStandaloneTable Then map.RemoveStandaloneTable(CType(previous, IStandaloneTable))
            If TypeOf item Is ILayer Then map.AddLayer(CType(item, ILayer)) Else map.AddStandaloneTable(CType(item, IStandaloneTable))
        End Sub

        ''' <summary>Cells whose centre lies outside the polygons of the mask environment become NoData.</summary>
        Friend Function Mask(ByVal grid As Grid) As Grid
            If String.IsNullOrEmpty(Env("mask")) Then Return grid
            Dim data As TableData = ReadFeatures(Env("mask"))
            Dim area As NetTopologySuite.Geometries.Geometry = New GeometryFactory().BuildGeometry(data.Rows.Select(Function(r) data.Shape(r)).ToList()).Union()
            Dim inside = NetTopologySuite.Geometries.Prepared.PreparedGeometryFactory.Prepare(area)
            Dim factory As New GeometryFactory()
            For r As Integer = 0 To grid.Rows - 1
                For c As Integer = 0 To grid.Cols - 1
                    If Not inside.Intersects(factory.CreatePoint(New Coordinate(grid.CenterX(c), grid.CenterY(r)))) Then grid.Data(r, c) = Double.NaN
                Next
            Next
            Return grid
        End Function

        ''' <summary>The zone of each cell of the grid, from a raster or from polygons' zone field.</summary>
        Friend Function Zones(ByVal input As Object, ByVal zoneField As String, ByVal grid As Grid) As Grid
            Dim result As Grid = grid.SameCells(True)
            If IsRaster(input) Then
                Dim zoneGrid As Grid = ReadRaster(input)
                result.IsInteger = zoneGrid.IsInteger
                For r As Integer = 0 To grid.Rows - 1
                    For c As Integer = 0 To grid.Cols - 1
                        result.Data(r, c) = zoneGrid.ValueAt(grid.CenterX(c), grid.CenterY(r))
                    Next
                Next
                Return result
            End If
            Dim data As TableData = ReadFeatures(input)
            Dim field As Integer = data.FieldIndex(zoneField)
            Dim factory As New GeometryFactory()
            For Each row As Object() In data.Rows
                Dim polygon As NetTopologySuite.Geometries.Geometry = data.Shape(row)
                For r As Integer = 0 To grid.Rows - 1
                    For c As Integer = 0 To grid.Cols - 1
                        If Double.IsNaN(result.Data(r, c)) AndAlso polygon.Intersects(factory.CreatePoint(New Coordinate(grid.CenterX(c), grid.CenterY(r)))) Then
                            result.Data(r, c) = CDbl(row(field))
                        End If
                    Next
                Next
            Next
            Return result
        End Function

        ''' <summary>A cell-by-cell tool on rasters and constants, on the cells of the first raster.
        ''' A cell is NoData where an input is, unless NoData inputs are to be left out.</summary>
        Friend Function Local(ByVal inputs As IList(Of Object), ByVal integerCells As Boolean, ByVal ignoreNoData As Boolean,
                              ByVal operation As Func(Of Double(), Double)) As Grid
            Dim grids As Grid() = inputs.Select(Function(i) If(IsNumeric(i) AndAlso Not TypeOf i Is String, Nothing, ReadRaster(i))).ToArray()
            Dim result As Grid = grids.First(Function(g) g IsNot Nothing).SameCells(integerCells)
            For r As Integer = 0 To result.Rows - 1
                For c As Integer = 0 To result.Cols - 1
                    Dim x As Double = result.CenterX(c), y As Double = result.CenterY(r)
                    Dim values As Double() = Enumerable.Range(0, grids.Length).Select(Function(k) If(grids(k) Is Nothing, CDbl(inputs(k)), grids(k).ValueAt(x, y))).ToArray()
                    If ignoreNoData Then values = values.Where(Function(v) Not Double.IsNaN(v)).ToArray()
                    result.Data(r, c) = If(values.Length = 0 OrElse values.Any(Function(v) Double.IsNaN(v)), Double.NaN, operation(values))
                Next
            Next
            Return result
        End Function

        ''' <summary>Whether every input holds whole numbers: integer rasters and integer constants.</summary>
        Friend Function AllInteger(ByVal inputs As IList(Of Object)) As Boolean
            Return inputs.All(Function(i) If(IsNumeric(i) AndAlso Not TypeOf i Is String, TypeOf i Is Integer OrElse TypeOf i Is Short OrElse TypeOf i Is Long, ReadRaster(i).IsInteger))
        End Function

    End Class

End Namespace
