' ArcObjects stand-in: data graphs. A graph file (.grf) holds the graph's title on its first line;
' Reload reads (label, value) pairs from the series' table, honouring its definition expression.
Imports System.IO
Imports ESRI.ArcGIS.Carto
Imports ESRI.ArcGIS.Geodatabase

Namespace ESRI.ArcGIS.CartoUI

    Public Interface ISeriesProperties
        Property SourceData As Object
        Property LabelField As String
        Sub SetField(ByVal Index As Integer, ByVal FieldName As String)
    End Interface

    Friend Class SeriesProperties
        Implements ISeriesProperties
        Public ReadOnly ValueFields As New Dictionary(Of Integer, String)
        Public Property SourceData As Object Implements ISeriesProperties.SourceData
        Public Property LabelField As String Implements ISeriesProperties.LabelField

        Public Sub SetField(ByVal Index As Integer, ByVal FieldName As String) Implements ISeriesProperties.SetField
            ValueFields(Index) = FieldName
        End Sub
    End Class

    Public Interface IDataGraphT
        Sub LoadFromFile(ByVal fileName As String)
        ReadOnly Property SeriesProperties(ByVal Index As Integer) As ISeriesProperties
        Sub Reload()
    End Interface

    Public Class DataGraphT
        Implements IDataGraphT
        Friend Title As String
        Private ReadOnly series As New List(Of SeriesProperties) From {New SeriesProperties}
        Friend ReadOnly Points As New List(Of KeyValuePair(Of String, Object))

        Public Sub LoadFromFile(ByVal fileName As String) Implements IDataGraphT.LoadFromFile
            Title = File.ReadAllLines(GdbPath.Resolve(fileName)).First().Trim()
        End Sub

        Public ReadOnly Property SeriesProperties(ByVal Index As Integer) As ISeriesProperties Implements IDataGraphT.SeriesProperties
            Get
                Return series(Index)
            End Get
        End Property

        ''' <summary>
        ''' This stub reads only series 0 and only its value field 1, and a missing field or source
        ''' cast fails at once. The real graph plots every series it has.
        ''' </summary>
        Public Sub Reload() Implements IDataGraphT.Reload
            Points.Clear()
            Dim source As StandaloneTable = CType(series(0).SourceData, StandaloneTable)
            Dim data As TableData = CType(source.Table, FileTable).Data
            Dim where As New WhereClause(source.DefinitionExpression, data)
            Dim label As Integer = data.FieldIndex(series(0).LabelField)
            Dim value As Integer = data.FieldIndex(series(0).ValueFields(1))
            For Each row As Object() In data.Rows.Where(Function(r) where.Matches(r))
                Points.Add(New KeyValuePair(Of String, Object)(Convert.ToString(row(label)), row(value)))
            Next
        End Sub
    End Class

    Public Class DataGraphTClass
        Inherits DataGraphT
    End Class

    Public Interface IDataGraphTElement
        Property DataGraphT As IDataGraphT
    End Interface

    Public Class DataGraphTElement
        Inherits PageElement
        Implements IDataGraphTElement
        Public Property DataGraphT As IDataGraphT Implements IDataGraphTElement.DataGraphT

        Friend Overrides Function Describe() As String
            Dim graph As DataGraphT = CType(DataGraphT, DataGraphT)
            Return "Graph """ & graph.Title & """: " & String.Join("; ", graph.Points.Select(Function(p) p.Key & " = " & Convert.ToString(p.Value, Globalization.CultureInfo.InvariantCulture)))
        End Function
    End Class

    Public Interface IDataGraphCollection
        Sub AddDataGraph(ByVal pDataGraph As IDataGraphT)
        Sub RemoveAllDataGraphs()
    End Interface

End Namespace
