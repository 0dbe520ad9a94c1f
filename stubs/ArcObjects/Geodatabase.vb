' ArcObjects stand-in: file geodatabase workspaces, tables, feature classes, cursors and rasters,
' read from and written to the plain on-disk form in Storage.vb.
Imports System.IO
Imports System.Runtime.InteropServices
Imports ESRI.ArcGIS.DataSourcesRaster
Imports ESRI.ArcGIS.esriSystem
Imports ESRI.ArcGIS.Geometry

Namespace ESRI.ArcGIS.Geodatabase

    Public Interface IWorkspaceFactory
        Function Open(ByVal ConnectionProperties As IPropertySet, ByVal hWnd As Integer) As IWorkspace
        Function OpenFromFile(ByVal fileName As String, ByVal hWnd As Integer) As IWorkspace
        Function Create(ByVal parentDirectory As String, ByVal Name As String, ByVal ConnectionProperties As IPropertySet, ByVal hWnd As Integer) As IWorkspaceName
    End Interface

    Public Interface IWorkspace
    End Interface

    Public Interface IWorkspaceName
    End Interface

    Public Interface IFeatureWorkspace
        Function OpenTable(ByVal Name As String) As ITable
        Function OpenFeatureClass(ByVal Name As String) As IFeatureClass
    End Interface

    Public Interface IRasterWorkspaceEx
        Function OpenRasterDataset(ByVal Name As String) As IRasterDataset
    End Interface

    Public Interface IWorkspaceEdit
        Sub StartEditing(ByVal withUndoRedo As Boolean)
        Sub StartEditOperation()
        Sub StopEditOperation()
        Sub HasEdits(ByRef pHasEdits As Boolean)
        Sub StopEditing(ByVal saveEdits As Boolean)
        Function IsBeingEdited() As Boolean
    End Interface

    Public Interface IMultiuserWorkspaceEdit
    End Interface

    Public Interface IDataset
        ReadOnly Property Name As String
        ReadOnly Property Category As String
        ReadOnly Property Subsets As IEnumDataset
        Sub Delete()
    End Interface

    Public Interface IEnumDataset
        Function [Next]() As IDataset
    End Interface

    Public Interface IGeoDataset
        ReadOnly Property Extent As IEnvelope
    End Interface

    Public Interface IFields
        Function FindField(ByVal Name As String) As Integer
    End Interface

    Public Interface IRowBuffer
        Property Value(ByVal Index As Integer) As Object
        ReadOnly Property Fields As IFields
    End Interface

    Public Interface IRow
        Inherits IRowBuffer
    End Interface

    Public Interface IFeature
        Inherits IRow
        ReadOnly Property Shape As IGeometry
        ReadOnly Property Extent As IEnvelope
    End Interface

    Public Interface ICursor
        Function NextRow() As IRow
        Sub UpdateRow(ByVal Row As IRow)
        Function InsertRow(ByVal buffer As IRowBuffer) As Object
        Sub Flush()
    End Interface

    Public Interface IFeatureCursor
        Function NextFeature() As IFeature
    End Interface

    Public Interface IQueryFilter
        Property WhereClause As String
        Property SubFields As String
    End Interface

    Public Enum esriSpatialRelEnum
        esriSpatialRelIntersects = 1
    End Enum

    Public Interface ISpatialFilter
        Inherits IQueryFilter
        Property Geometry As IGeometry
        Property SpatialRel As esriSpatialRelEnum
    End Interface

    Public Class QueryFilter
        Implements IQueryFilter
        Public Property WhereClause As String = "" Implements IQueryFilter.WhereClause
        Public Property SubFields As String = "*" Implements IQueryFilter.SubFields
    End Class

    Public Class SpatialFilter
        Inherits QueryFilter
        Implements ISpatialFilter
        Public Property Geometry As IGeometry Implements ISpatialFilter.Geometry
        Public Property SpatialRel As esriSpatialRelEnum Implements ISpatialFilter.SpatialRel
    End Class

    Public Interface ITable
        Function Search(ByVal QueryFilter As IQueryFilter, ByVal Recycling As Boolean) As ICursor
        Function Update(ByVal QueryFilter As IQueryFilter, ByVal Recycling As Boolean) As ICursor
        Function Insert(ByVal useBuffering As Boolean) As ICursor
        Function CreateRowBuffer() As IRowBuffer
        Function RowCount(ByVal QueryFilter As IQueryFilter) As Integer
        Function FindField(ByVal Name As String) As Integer
        Function GetRow(ByVal OID As Integer) As IRow
    End Interface

    Public Interface IFeatureClass
        Function Search(ByVal filter As IQueryFilter, ByVal Recycling As Boolean) As IFeatureCursor
    End Interface

    Public Interface IRasterDataset
    End Interface

    Public Interface IRaster
    End Interface

    ''' <summary>A file geodatabase folder.</summary>
    Friend Class FileWorkspace
        Implements IWorkspace, IWorkspaceName, IName, IFeatureWorkspace, IRasterWorkspaceEx, IWorkspaceEdit, IDataset
        Public ReadOnly Folder As String
        Private editing As Boolean
        Private ReadOnly edited As New List(Of TableData)

        Public Sub New(ByVal folder As String)
            Me.Folder = folder
        End Sub

        Public Function Open() As Object Implements IName.Open
            Return Me
        End Function

        Public Function OpenTable(ByVal Name As String) As ITable Implements IFeatureWorkspace.OpenTable
            Dim path As String = GdbPath.FindFile(Folder, Name, ".txt")
            If path Is Nothing Then Throw New COMException("Table " & Name & " not found in " & Folder)
            Return New FileTable(TableData.Load(path, IO.Path.GetFileNameWithoutExtension(path)), Me)
        End Function

        Public Function OpenFeatureClass(ByVal Name As String) As IFeatureClass Implements IFeatureWorkspace.OpenFeatureClass
            Dim table As FileTable = CType(OpenTable(Name), FileTable)
            If table.Data.ShapeIndex() < 0 Then Throw New COMException(Name & " is not a feature class")
            Return table
        End Function

        Public Function OpenRasterDataset(ByVal Name As String) As IRasterDataset Implements IRasterWorkspaceEx.OpenRasterDataset
            Dim path As String = GdbPath.FindFile(Folder, Name, ".asc")
            If path Is Nothing Then Throw New COMException("Raster " & Name & " not found in " & Folder)
            Return New FileRaster(path)
        End Function

        Public Sub StartEditing(ByVal withUndoRedo As Boolean) Implements IWorkspaceEdit.StartEditing
            ' withUndoRedo is ignored; the flag only makes Write queue tables until StopEditing
            ' instead of saving them at once.
            editing = True
        End Sub

        ''' <summary>
        ''' Empty here, so no edit operation is recorded and nothing can be undone, unlike ArcGIS,
        ''' where these calls bracket an undoable operation.
        ''' </summary>
        Public Sub StartEditOperation() Implements IWorkspaceEdit.StartEditOperation
        End Sub

        Public Sub StopEditOperation() Implements IWorkspaceEdit.StopEditOperation
        End Sub

        Public Sub HasEdits(ByRef pHasEdits As Boolean) Implements IWorkspaceEdit.HasEdits
            pHasEdits = edited.Count > 0
        End Sub

        Public Sub StopEditing(ByVal saveEdits As Boolean) Implements IWorkspaceEdit.StopEditing
            If saveEdits Then edited.ForEach(Sub(t) t.Save())
            edited.Clear()
            editing = False
        End Sub

        Public Function IsBeingEdited() As Boolean Implements IWorkspaceEdit.IsBeingEdited
            Return editing
        End Function

        ''' <summary>Written at once, or when the edit session saves.</summary>
        Public Sub Write(ByVal table As TableData)
            If Not editing Then
                table.Save()
            ElseIf Not edited.Contains(table) Then
                edited.Add(table)
            End If
        End Sub

        Public ReadOnly Property Name As String Implements IDataset.Name
            Get
                Return IO.Path.GetFileName(Folder)
            End Get
        End Property

        Public ReadOnly Property Category As String Implements IDataset.Category
            Get
                Return "File Geodatabase"
            End Get
        End Property

        Public ReadOnly Property Subsets As IEnumDataset Implements IDataset.Subsets
            Get
                Dim datasets As New List(Of IDataset)
                For Each file As String In Directory.GetFiles(Folder).OrderBy(Function(f) f)
                    If file.EndsWith(".vat.txt", StringComparison.OrdinalIgnoreCase) Then Continue For
                    If file.EndsWith(".txt", StringComparison.OrdinalIgnoreCase) Then
                        datasets.Add(CType(OpenTable(IO.Path.GetFileNameWithoutExtension(file)), IDataset))
                    ElseIf file.EndsWith(".asc", StringComparison.OrdinalIgnoreCase) Then
                        datasets.Add(New FileRaster(file))
                    End If
                Next
                Return New Carto.ItemEnumerator(datasets)
            End Get
        End Property

        Public Sub Delete() Implements IDataset.Delete
            Directory.Delete(Folder, True)
        End Sub
    End Class

    ''' <summary>A table or feature class; joined layers and views hold one without a file.</summary>
    Friend Class FileTable
        Implements ITable, IFeatureClass, IFields, IDataset, IGeoDataset
        Public ReadOnly Data As TableData
        Private ReadOnly workspace As FileWorkspace

        Public Sub New(ByVal data As TableData, Optional ByVal workspace As FileWorkspace = Nothing)
            Me.Data = data
            Me.workspace = workspace
        End Sub

        ''' <summary>
        ''' SubFields is never read, so every field comes back, whereas in ArcGIS it limits the
        ''' fields fetched; SpatialRel is not read either, and only intersection is tested.
        ''' </summary>
        Private Function Selected(ByVal filter As IQueryFilter) As List(Of Object())
            Dim where As New WhereClause(If(filter Is Nothing, Nothing, filter.WhereClause), Data)
            Dim rows As IEnumerable(Of Object()) = Data.Rows.Where(Function(r) where.Matches(r))
            If TypeOf filter Is ISpatialFilter AndAlso CType(filter, ISpatialFilter).Geometry IsNot Nothing Then
                Dim area As NetTopologySuite.Geometries.Geometry = Shape.ToNts(CType(filter, ISpatialFilter).Geometry)
                rows = rows.Where(Function(r) Data.Shape(r).Intersects(area))
            End If
            Return rows.ToList()
        End Function

        ''' <summary>
        ''' Update returns the same kind of cursor as Search, and Recycling is ignored: each NextRow
        ''' hands out a fresh copy of the row, whereas a recycling cursor in ArcGIS reuses one row
        ''' object.
        ''' </summary>
        Public Function Search(ByVal QueryFilter As IQueryFilter, ByVal Recycling As Boolean) As ICursor Implements ITable.Search, ITable.Update
            Return New TableCursor(Me, Selected(QueryFilter))
        End Function

        Private Function SearchFeatures(ByVal filter As IQueryFilter, ByVal Recycling As Boolean) As IFeatureCursor Implements IFeatureClass.Search
            Return New TableCursor(Me, Selected(filter))
        End Function

        Public Function Insert(ByVal useBuffering As Boolean) As ICursor Implements ITable.Insert
            Return New TableCursor(Me, New List(Of Object()))
        End Function

        Public Function CreateRowBuffer() As IRowBuffer Implements ITable.CreateRowBuffer
            Return New TableRow(Me, New Object(Data.Fields.Count - 1) {})
        End Function

        Public Function RowCount(ByVal QueryFilter As IQueryFilter) As Integer Implements ITable.RowCount
            Return Selected(QueryFilter).Count
        End Function

        Public Function FindField(ByVal Name As String) As Integer Implements ITable.FindField, IFields.FindField
            Return Data.FieldIndex(Name)
        End Function

        Public Function GetRow(ByVal OID As Integer) As IRow Implements ITable.GetRow
            Dim row As Object() = Data.Rows.FirstOrDefault(Function(r) CInt(r(0)) = OID)
            If row Is Nothing Then Throw New COMException("A row with ObjectID " & OID & " was not found in " & Data.Name)
            Return New TableRow(Me, row)
        End Function

        ''' <summary>Saves the table, within the workspace's edit session when one is open.</summary>
        Public Sub Write()
            If workspace IsNot Nothing Then workspace.Write(Data) Else Data.Save()
        End Sub

        Public ReadOnly Property Name As String Implements IDataset.Name
            Get
                Return Data.Name
            End Get
        End Property

        Public ReadOnly Property Category As String Implements IDataset.Category
            Get
                Return If(Data.ShapeIndex() >= 0, "File Geodatabase Feature Class", "File Geodatabase Table")
            End Get
        End Property

        Public ReadOnly Property Subsets As IEnumDataset Implements IDataset.Subsets
            Get
                Return New Carto.ItemEnumerator({})
            End Get
        End Property

        Public Sub Delete() Implements IDataset.Delete
            File.Delete(Data.Path)
        End Sub

        Public ReadOnly Property Extent As IEnvelope Implements IGeoDataset.Extent
            Get
                Dim box As New NetTopologySuite.Geometries.Envelope()
                Data.Rows.ForEach(Sub(r) box.ExpandToInclude(Data.Shape(r).EnvelopeInternal))
                Return Envelope.FromNts(box)
            End Get
        End Property
    End Class

    ''' <summary>Search, update and insert cursor over a table's rows.</summary>
    Friend Class TableCursor
        Implements ICursor, IFeatureCursor
        Private ReadOnly table As FileTable
        Private ReadOnly rows As Queue(Of Object())

        Public Sub New(ByVal table As FileTable, ByVal rows As List(Of Object()))
            Me.table = table
            Me.rows = New Queue(Of Object())(rows)
        End Sub

        Public Function NextRow() As IRow Implements ICursor.NextRow
            Return If(rows.Count = 0, Nothing, New TableRow(table, rows.Dequeue()))
        End Function

        Public Function NextFeature() As IFeature Implements IFeatureCursor.NextFeature
            Return CType(NextRow(), IFeature)
        End Function

        Public Sub UpdateRow(ByVal Row As IRow) Implements ICursor.UpdateRow
            Dim values As Object() = CType(Row, TableRow).Values
            ' Replaces the row only in memory, and the file is written when Flush runs or the edit
            ' session saves, whereas ArcGIS stores an updated row in the table at once.
            Dim index As Integer = table.Data.Rows.FindIndex(Function(r) CInt(r(0)) = CInt(values(0)))
            table.Data.Rows(index) = values
        End Sub

        Public Function InsertRow(ByVal buffer As IRowBuffer) As Object Implements ICursor.InsertRow
            Dim values As Object() = CType(CType(buffer, TableRow).Values.Clone(), Object())
            ' The new row gets the next ObjectID and stays in memory until Flush; useBuffering is
            ' ignored, whereas in ArcGIS an unbuffered insert cursor writes each row as it is
            ' inserted.
            values(0) = table.Data.NextOid()
            table.Data.Rows.Add(values)
            Return values(0)
        End Function

        Public Sub Flush() Implements ICursor.Flush
            table.Write()
        End Sub
    End Class

    Friend Class TableRow
        Implements IFeature
        Private ReadOnly table As FileTable
        Public ReadOnly Values As Object()

        Public Sub New(ByVal table As FileTable, ByVal values As Object())
            Me.table = table
            Me.Values = CType(values.Clone(), Object())
        End Sub

        Public Property Value(ByVal Index As Integer) As Object Implements IRowBuffer.Value
            Get
                Return Values(Index)
            End Get
            Set(ByVal v As Object)
                Values(Index) = v
            End Set
        End Property

        Public ReadOnly Property Fields As IFields Implements IRowBuffer.Fields
            Get
                Return table
            End Get
        End Property

        Public ReadOnly Property Shape As IGeometry Implements IFeature.Shape
            Get
                Return New Shape(table.Data.Shape(Values))
            End Get
        End Property

        Public ReadOnly Property Extent As IEnvelope Implements IFeature.Extent
            Get
                Return Envelope.FromNts(table.Data.Shape(Values).EnvelopeInternal)
            End Get
        End Property
    End Class

    ''' <summary>A raster dataset with its single band and attribute table.</summary>
    Friend Class FileRaster
        Implements IRasterDataset, IRaster, IDataset, IRasterBandCollection, IRasterBand
        Public ReadOnly Path As String
        Private cells As Grid

        Public Sub New(ByVal path As String)
            Me.Path = path
        End Sub

        Public ReadOnly Property Grid As Grid
            Get
                If cells Is Nothing Then cells = Grid.Load(Path)
                Return cells
            End Get
        End Property

        Public ReadOnly Property Name As String Implements IDataset.Name
            Get
                Return IO.Path.GetFileNameWithoutExtension(Path)
            End Get
        End Property

        Public ReadOnly Property Category As String Implements IDataset.Category
            Get
                Return "Fgdb Raster Dataset"
            End Get
        End Property

        Public ReadOnly Property Subsets As IEnumDataset Implements IDataset.Subsets
            Get
                Return New Carto.ItemEnumerator({})
            End Get
        End Property

        Public Sub Delete() Implements IDataset.Delete
            GdbPath.DeleteDataset(IO.Path.GetDirectoryName(Path), Name)
        End Sub

        Public ReadOnly Property Item(ByVal Index As Integer) As IRasterBand Implements IRasterBandCollection.Item
            Get
                ' Any Index returns this raster as its one band, while ArcGIS returns the band at
                ' that index.
                Return Me
            End Get
        End Property

        ''' <summary>Its .vat.txt, or for an integer raster the Value and Count of its cells.</summary>
        Public Function Table() As TableData
            Dim vat As String = GdbPath.FindFile(IO.Path.GetDirectoryName(Path), Name, ".vat.txt")
            If vat IsNot Nothing Then Return TableData.Load(vat, Name)
            Return If(Grid.IsInteger, Grid.ValueCounts(Name), Nothing)
        End Function

        Public Sub HasTable(ByRef pHasTable As Boolean) Implements IRasterBand.HasTable
            pHasTable = Table() IsNot Nothing
        End Sub

        Public ReadOnly Property AttributeTable As ITable Implements IRasterBand.AttributeTable
            Get
                Dim data As TableData = Table()
                Return If(data Is Nothing, Nothing, New FileTable(data))
            End Get
        End Property
    End Class

End Namespace

Namespace ESRI.ArcGIS.DataSourcesRaster

    Public Interface IRasterBandCollection
        ReadOnly Property Item(ByVal Index As Integer) As IRasterBand
    End Interface

    Public Interface IRasterBand
        Sub HasTable(ByRef pHasTable As Boolean)
        ReadOnly Property AttributeTable As Geodatabase.ITable
    End Interface

End Namespace

Namespace ESRI.ArcGIS.DataSourcesGDB

    Public Class FileGDBWorkspaceFactory
        Implements Geodatabase.IWorkspaceFactory

        Public Function Open(ByVal ConnectionProperties As IPropertySet, ByVal hWnd As Integer) As Geodatabase.IWorkspace Implements Geodatabase.IWorkspaceFactory.Open
            ' Only the DATABASE property is read, and hWnd is ignored.
            Return OpenFromFile(CStr(CType(ConnectionProperties, PropertySet).Values("DATABASE")), hWnd)
        End Function

        Public Function OpenFromFile(ByVal fileName As String, ByVal hWnd As Integer) As Geodatabase.IWorkspace Implements Geodatabase.IWorkspaceFactory.OpenFromFile
            Dim folder As String = Geodatabase.GdbPath.Resolve(fileName)
            If Not Directory.Exists(folder) Then Throw New COMException("Failed to open the workspace: " & fileName & " does not exist.")
            Return New Geodatabase.FileWorkspace(folder)
        End Function

        Public Function Create(ByVal parentDirectory As String, ByVal Name As String, ByVal ConnectionProperties As IPropertySet, ByVal hWnd As Integer) As Geodatabase.IWorkspaceName Implements Geodatabase.IWorkspaceFactory.Create
            Dim folder As String = Path.Combine(Geodatabase.GdbPath.Resolve(parentDirectory), Name)
            If Directory.Exists(folder) Then Throw New COMException("Cannot create " & Name & ": it already exists.")
            Directory.CreateDirectory(folder)
            Return New Geodatabase.FileWorkspace(folder)
        End Function
    End Class

End Namespace
