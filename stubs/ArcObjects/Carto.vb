' ArcObjects stand-in: maps, layers, standalone tables, renderers, the page layout with its
' elements, frames, surrounds and legend. Objects hold what they are given; nothing is drawn.
Imports System.Globalization
Imports System.Runtime.InteropServices
Imports ESRI.ArcGIS.ArcMapUI
Imports ESRI.ArcGIS.Display
Imports ESRI.ArcGIS.esriSystem
Imports ESRI.ArcGIS.Geodatabase
Imports ESRI.ArcGIS.Geometry

Namespace ESRI.ArcGIS.Carto

    ''' <summary>What the document listing says of a layer, element or surround.</summary>
    Friend Interface IDescribed
        Function Describe() As String
    End Interface

    Public Interface ILayer
        Property Name As String
    End Interface

    <Guid("6CA416B1-E160-11D2-9F4E-00C04F6BC78E")>
    Public Interface IDataLayer
    End Interface

    Public Interface IDataLayer2
        Inherits IDataLayer
        Sub Disconnect()
    End Interface

    Public Interface IFeatureLayer
        Inherits ILayer
        Property FeatureClass As IFeatureClass
    End Interface

    Public Interface IFeatureRenderer
    End Interface

    Public Interface IGeoFeatureLayer
        Inherits IFeatureLayer
        Property Renderer As IFeatureRenderer
    End Interface

    Public Interface ISimpleRenderer
        Property Symbol As ISymbol
    End Interface

    Friend Class SimpleRenderer
        Implements IFeatureRenderer, ISimpleRenderer
        Public Property Symbol As ISymbol = New SimpleFillSymbol Implements ISimpleRenderer.Symbol
    End Class

    Public Class FeatureLayer
        Implements IGeoFeatureLayer, IDataLayer2, IDescribed
        Public Property Name As String Implements ILayer.Name
        Public Property FeatureClass As IFeatureClass Implements IFeatureLayer.FeatureClass
        Public Property Renderer As IFeatureRenderer = New SimpleRenderer Implements IGeoFeatureLayer.Renderer

        Public Sub Disconnect() Implements IDataLayer2.Disconnect
            FeatureClass = Nothing
        End Sub

        Private Function Describe() As String Implements IDescribed.Describe
            Return " (features)"
        End Function
    End Class

    Public Interface IRasterRenderer
        Property Raster As IRaster
        Sub Update()
    End Interface

    Public Interface IRasterUniqueValueRenderer
        ''' <summary>
        ''' iHeading is ignored in this stub, so every heading shares one list of classes, labels
        ''' and symbols; the real renderer keeps separate classes for each heading.
        ''' </summary>
        WriteOnly Property ClassCount(ByVal iHeading As Integer) As Integer
        Property Field As String
        Sub AddValue(ByVal iHeading As Integer, ByVal iClass As Integer, ByVal Value As Object)
        Property Label(ByVal iHeading As Integer, ByVal iClass As Integer) As String
        WriteOnly Property Symbol(ByVal iHeading As Integer, ByVal iClass As Integer) As ISymbol
    End Interface

    Public Class RasterUniqueValueRenderer
        Implements IRasterRenderer, IRasterUniqueValueRenderer, IDescribed
        Private ReadOnly values As New List(Of List(Of Object))
        Private ReadOnly labels As New List(Of String)
        Private ReadOnly symbols As New List(Of ISymbol)
        Public Property Raster As IRaster Implements IRasterRenderer.Raster
        Public Property Field As String = "Value" Implements IRasterUniqueValueRenderer.Field

        ''' <summary>Nothing is drawn, so there is nothing to redraw.</summary>
        Public Sub Update() Implements IRasterRenderer.Update
        End Sub

        Public WriteOnly Property ClassCount(ByVal iHeading As Integer) As Integer Implements IRasterUniqueValueRenderer.ClassCount
            Set(ByVal count As Integer)
                Do While values.Count < count
                    values.Add(New List(Of Object)) : labels.Add("") : symbols.Add(Nothing)
                Loop
                If values.Count > count Then
                    values.RemoveRange(count, values.Count - count) : labels.RemoveRange(count, labels.Count - count) : symbols.RemoveRange(count, symbols.Count - count)
                End If
            End Set
        End Property

        Public Sub AddValue(ByVal iHeading As Integer, ByVal iClass As Integer, ByVal Value As Object) Implements IRasterUniqueValueRenderer.AddValue
            values(iClass).Add(Value)
        End Sub

        Public Property Label(ByVal iHeading As Integer, ByVal iClass As Integer) As String Implements IRasterUniqueValueRenderer.Label
            Get
                Return labels(iClass)
            End Get
            Set(ByVal text As String)
                labels(iClass) = text
            End Set
        End Property

        Public WriteOnly Property Symbol(ByVal iHeading As Integer, ByVal iClass As Integer) As ISymbol Implements IRasterUniqueValueRenderer.Symbol
            Set(ByVal s As ISymbol)
                symbols(iClass) = s
            End Set
        End Property

        Private Function Describe() As String Implements IDescribed.Describe
            Return String.Join("; ", Enumerable.Range(0, values.Count).Where(Function(i) values(i).Count > 0).Select(
                Function(i) labels(i) & " = " & String.Join(",", values(i)) &
                    If(TypeOf symbols(i) Is ISimpleFillSymbol AndAlso CType(symbols(i), ISimpleFillSymbol).Color IsNot Nothing,
                       " " & RgbColor.Describe(CType(symbols(i), ISimpleFillSymbol).Color), "")))
        End Function
    End Class

    Public Interface IRasterLayer
        Inherits ILayer
        Sub CreateFromDataset(ByVal RasterDataset As IRasterDataset)
        ReadOnly Property Raster As IRaster
        Property Renderer As IRasterRenderer
    End Interface

    Public Class RasterLayer
        Implements IRasterLayer, IDataLayer2, IDescribed
        Public Property Name As String Implements ILayer.Name
        Public Property Renderer As IRasterRenderer Implements IRasterLayer.Renderer
        Private dataset As FileRaster

        Public Sub CreateFromDataset(ByVal RasterDataset As IRasterDataset) Implements IRasterLayer.CreateFromDataset
            dataset = CType(RasterDataset, FileRaster)
            Name = dataset.Name
        End Sub

        Public ReadOnly Property Raster As IRaster Implements IRasterLayer.Raster
            Get
                Return dataset
            End Get
        End Property

        Public Sub Disconnect() Implements IDataLayer2.Disconnect
            dataset = Nothing
        End Sub

        Private Function Describe() As String Implements IDescribed.Describe
            Return " (raster)" & If(TypeOf Renderer Is IDescribed, " unique values: " & CType(Renderer, IDescribed).Describe(), "")
        End Function
    End Class

    Public Interface IEnumLayer
        Function [Next]() As ILayer
    End Interface

    ''' <summary>Enumerates datasets, layers or elements: each once, then Nothing.</summary>
    Friend Class ItemEnumerator
        Implements IEnumDataset, IEnumLayer, IEnumElement
        Private ReadOnly items As Queue(Of Object)

        Public Sub New(ByVal items As IEnumerable)
            Me.items = New Queue(Of Object)(items.Cast(Of Object)())
        End Sub

        Private Function NextItem() As Object
            Return If(items.Count = 0, Nothing, items.Dequeue())
        End Function

        Private Function NextDataset() As IDataset Implements IEnumDataset.Next
            Return CType(NextItem(), IDataset)
        End Function

        Private Function NextLayer() As ILayer Implements IEnumLayer.Next
            Return CType(NextItem(), ILayer)
        End Function

        Private Function NextElement() As IElement Implements IEnumElement.Next
            Return CType(NextItem(), IElement)
        End Function
    End Class

    Public Interface IStandaloneTable
        Property Name As String
        Property Table As ITable
    End Interface

    Public Interface ITableDefinition
        Property DefinitionExpression As String
    End Interface

    Public Class StandaloneTable
        Implements IStandaloneTable, ITableDefinition
        Private tableName As String
        Public Property Table As ITable Implements IStandaloneTable.Table
        Public Property DefinitionExpression As String = "" Implements ITableDefinition.DefinitionExpression

        Public Property Name As String Implements IStandaloneTable.Name
            Get
                Return If(tableName, CType(Table, IDataset).Name)
            End Get
            Set(ByVal value As String)
                tableName = value
            End Set
        End Property
    End Class

    Public Class StandaloneTableClass
        Inherits StandaloneTable
    End Class

    Public Interface IStandaloneTableCollection
        Sub AddStandaloneTable(ByVal table As IStandaloneTable)
        Sub RemoveStandaloneTable(ByVal table As IStandaloneTable)
        ReadOnly Property StandaloneTable(ByVal Index As Integer) As IStandaloneTable
        ReadOnly Property StandaloneTableCount As Integer
    End Interface

    Public Interface IActiveView
        Sub Refresh()
        Property FocusMap As IMap
        Property Extent As IEnvelope
        ReadOnly Property ScreenDisplay As IScreenDisplay
    End Interface

    Public Interface IMapSurround
    End Interface

    Public Interface IMap
        Property Name As String
        Property MapScale As Double
        Sub AddLayer(ByVal Layer As ILayer)
        Sub DeleteLayer(ByVal Layer As ILayer)
        ReadOnly Property Layer(ByVal Index As Integer) As ILayer
        ReadOnly Property LayerCount As Integer
        ''' <summary>
        ''' The recursive flag is ignored here. In this stub, uid must not be Nothing, because
        ''' uid.Value is read; the real map returns all layers when uid is null.
        ''' </summary>
        ReadOnly Property Layers(ByVal uid As UID, ByVal recursive As Boolean) As IEnumLayer
        ReadOnly Property MapSurroundCount As Integer
        ReadOnly Property MapSurround(ByVal Index As Integer) As IMapSurround
    End Interface

    Public Interface IMaps
        Function Create() As IMap
        Sub Add(ByVal Map As IMap)
    End Interface

    ''' <summary>A map (data frame): layers with the newest at index 0, standalone tables, surrounds.</summary>
    Friend Class Map
        Implements IMap, IActiveView, IStandaloneTableCollection
        Friend ReadOnly Document As MxDocument
        Private ReadOnly layerList As New List(Of ILayer)
        Private ReadOnly tables As New List(Of IStandaloneTable)
        Friend ReadOnly Surrounds As New List(Of IMapSurround)
        Public Property Name As String Implements IMap.Name
        ''' <summary>
        ''' The scale is only stored. Setting it here leaves Extent unchanged, unlike the real map,
        ''' where scale and extent follow each other.
        ''' </summary>
        Public Property MapScale As Double Implements IMap.MapScale
        Public Property Extent As IEnvelope Implements IActiveView.Extent

        Public Sub New(ByVal document As MxDocument)
            Me.Document = document
        End Sub

        Public Sub AddLayer(ByVal Layer As ILayer) Implements IMap.AddLayer
            layerList.Insert(0, Layer)
        End Sub

        Public Sub DeleteLayer(ByVal Layer As ILayer) Implements IMap.DeleteLayer
            layerList.Remove(Layer)
        End Sub

        Public ReadOnly Property Layer(ByVal Index As Integer) As ILayer Implements IMap.Layer
            Get
                Return layerList(Index)
            End Get
        End Property

        Public ReadOnly Property LayerCount As Integer Implements IMap.LayerCount
            Get
                Return layerList.Count
            End Get
        End Property

        ''' <summary>The layers that implement the interface whose id the UID holds.</summary>
        Public ReadOnly Property Layers(ByVal uid As UID, ByVal recursive As Boolean) As IEnumLayer Implements IMap.Layers
            Get
                Return New ItemEnumerator(layerList.Where(Function(l) l.GetType().GetInterfaces().Any(Function(i) i.GUID = New Guid(CStr(uid.Value)))).ToList())
            End Get
        End Property

        Public ReadOnly Property MapSurroundCount As Integer Implements IMap.MapSurroundCount
            Get
                Return Surrounds.Count
            End Get
        End Property

        Public ReadOnly Property MapSurround(ByVal Index As Integer) As IMapSurround Implements IMap.MapSurround
            Get
                Return Surrounds(Index)
            End Get
        End Property

        Public Sub AddStandaloneTable(ByVal table As IStandaloneTable) Implements IStandaloneTableCollection.AddStandaloneTable
            tables.Add(table)
        End Sub

        Public Sub RemoveStandaloneTable(ByVal table As IStandaloneTable) Implements IStandaloneTableCollection.RemoveStandaloneTable
            tables.Remove(table)
        End Sub

        Public ReadOnly Property StandaloneTable(ByVal Index As Integer) As IStandaloneTable Implements IStandaloneTableCollection.StandaloneTable
            Get
                Return tables(Index)
            End Get
        End Property

        Public ReadOnly Property StandaloneTableCount As Integer Implements IStandaloneTableCollection.StandaloneTableCount
            Get
                Return tables.Count
            End Get
        End Property

        ''' <summary>
        ''' Nothing is redrawn. Refresh here only raises the document's change notice, which
        ''' rebuilds the host's listing; the real view redraws its display.
        ''' </summary>
        Public Sub Refresh() Implements IActiveView.Refresh
            Document.OnChanged()
        End Sub

        Public Property FocusMap As IMap Implements IActiveView.FocusMap
            Get
                Return Me
            End Get
            Set(ByVal value As IMap)
            End Set
        End Property

        Public ReadOnly Property ScreenDisplay As IScreenDisplay Implements IActiveView.ScreenDisplay
            Get
                Return New ScreenDisplay
            End Get
        End Property
    End Class

    Public Interface IPage
        Property Orientation As Short
        Sub PutCustomSize(ByVal Width As Double, ByVal Height As Double)
    End Interface

    Public Interface IPageLayout
        ReadOnly Property Page As IPage
    End Interface

    Public Interface IElement
        Property Geometry As IGeometry
        Sub Activate(ByVal Display As IScreenDisplay)
    End Interface

    Public Interface IEnumElement
        Function [Next]() As IElement
    End Interface

    Public Interface IFrameElement
        Property Border As Object
    End Interface

    Public Interface IGraphicsContainer
        Sub AddElement(ByVal Element As IElement, ByVal zorder As Integer)
        Sub DeleteElement(ByVal Element As IElement)
        Function FindFrame(ByVal frameObject As Object) As IFrameElement
        Function LocateElementsByEnvelope(ByVal Envelope As IEnvelope) As IEnumElement
    End Interface

    ''' <summary>The page layout: page size and the elements on the page, in the order added.</summary>
    Friend Class PageLayout
        Implements IPageLayout, IPage, IActiveView, IGraphicsContainer
        Private ReadOnly document As MxDocument
        Friend ReadOnly Elements As New List(Of PageElement)
        Friend PageSize As String = ""
        Public Property FocusMap As IMap Implements IActiveView.FocusMap
        Public Property Extent As IEnvelope Implements IActiveView.Extent
        Public Property Orientation As Short Implements IPage.Orientation

        Public Sub New(ByVal document As MxDocument)
            Me.document = document
        End Sub

        Public ReadOnly Property Page As IPage Implements IPageLayout.Page
            Get
                Return Me
            End Get
        End Property

        Public Sub PutCustomSize(ByVal Width As Double, ByVal Height As Double) Implements IPage.PutCustomSize
            ' The page size is only kept as text for the listing, with the width and height in
            ' inches; nothing on the page is resized.
            PageSize = " (" & Width & " x " & Height & " in)"
        End Sub

        Public Sub AddElement(ByVal Element As IElement, ByVal zorder As Integer) Implements IGraphicsContainer.AddElement
            Elements.Add(CType(Element, PageElement))
        End Sub

        Public Sub DeleteElement(ByVal Element As IElement) Implements IGraphicsContainer.DeleteElement
            Elements.Remove(CType(Element, PageElement))
            If TypeOf Element Is MapSurroundFrame Then CType(Element, MapSurroundFrame).Detach()
        End Sub

        ''' <summary>
        ''' This stub searches only map frames, matched by their map. The real method also finds the
        ''' frame that holds a given map surround.
        ''' </summary>
        Public Function FindFrame(ByVal frameObject As Object) As IFrameElement Implements IGraphicsContainer.FindFrame
            Return Elements.OfType(Of MapFrame)().FirstOrDefault(Function(f) f.Map Is frameObject)
        End Function

        ''' <summary>The elements lying inside the envelope, or Nothing when there are none.</summary>
        Public Function LocateElementsByEnvelope(ByVal Envelope As IEnvelope) As IEnumElement Implements IGraphicsContainer.LocateElementsByEnvelope
            Dim area As NetTopologySuite.Geometries.Geometry = Shape.ToNts(Envelope)
            Dim found As List(Of PageElement) = Elements.Where(Function(e) e.Geometry IsNot Nothing AndAlso area.Covers(Shape.ToNts(e.Geometry))).ToList()
            Return If(found.Count = 0, Nothing, New ItemEnumerator(found))
        End Function

        ''' <summary>
        ''' As with the map, Refresh only raises the document's change notice.
        ''' </summary>
        Public Sub Refresh() Implements IActiveView.Refresh
            document.OnChanged()
        End Sub

        Public ReadOnly Property ScreenDisplay As IScreenDisplay Implements IActiveView.ScreenDisplay
            Get
                Return New ScreenDisplay
            End Get
        End Property
    End Class

    ''' <summary>An element of the page layout.</summary>
    Public MustInherit Class PageElement
        Implements IElement
        Private placed As IGeometry

        ''' <summary>The element keeps a copy of the geometry it is given.</summary>
        Public Property Geometry As IGeometry Implements IElement.Geometry
            Get
                Return placed
            End Get
            Set(ByVal value As IGeometry)
                placed = Shape.Copy(value)
            End Set
        End Property

        Public Sub Activate(ByVal Display As IScreenDisplay) Implements IElement.Activate
        End Sub

        Friend MustOverride Function Describe() As String

        Friend Shared Function Place(ByVal g As IGeometry) As String
            If g Is Nothing Then Return "(not placed)"
            Dim box As NetTopologySuite.Geometries.Envelope = Shape.ToNts(g).EnvelopeInternal
            Return String.Format(CultureInfo.InvariantCulture, If(TypeOf g Is IPoint, "({0}, {1})", "({0}, {1}, {2}, {3})"), box.MinX, box.MinY, box.MaxX, box.MaxY)
        End Function
    End Class

    Public Interface ITextElement
        Property Symbol As ITextSymbol
        Property Text As String
    End Interface

    Public Class TextElement
        Inherits PageElement
        Implements ITextElement
        Public Property Symbol As ITextSymbol = New TextSymbol Implements ITextElement.Symbol
        Public Property Text As String = "" Implements ITextElement.Text

        Friend Overrides Function Describe() As String
            Return "Text """ & Text & """"
        End Function
    End Class

    Public Class TextElementClass
        Inherits TextElement
    End Class

    Public Interface IMapSurroundFrame
    End Interface

    Public Interface IMapFrame
        Inherits IFrameElement
        Property Map As IMap
        Function CreateSurroundFrame(ByVal CLSID As UID, ByVal optionalStyle As Object) As IMapSurroundFrame
    End Interface

    Public Class MapFrame
        Inherits PageElement
        Implements IMapFrame
        Public Property Map As IMap Implements IMapFrame.Map
        Public Property Border As Object Implements IFrameElement.Border

        ''' <summary>A frame for the surround, which is registered with this frame's map.</summary>
        Public Function CreateSurroundFrame(ByVal CLSID As UID, ByVal optionalStyle As Object) As IMapSurroundFrame Implements IMapFrame.CreateSurroundFrame
            ' This stub ignores CLSID and treats optionalStyle as the surround object itself,
            ' registering it with the map at once. The real method builds a surround of the class
            ' CLSID names and uses optionalStyle only as a style.
            Dim frame As New MapSurroundFrame(CType(Map, Map), CType(optionalStyle, IMapSurround))
            frame.Attach()
            Return frame
        End Function

        Friend Overrides Function Describe() As String
            Return "Map frame """ & Map.Name & """"
        End Function
    End Class

    Friend Class MapSurroundFrame
        Inherits PageElement
        Implements IMapSurroundFrame, IFrameElement
        Private ReadOnly map As Map
        Private ReadOnly surround As IMapSurround
        Public Property Border As Object Implements IFrameElement.Border

        Public Sub New(ByVal map As Map, ByVal surround As IMapSurround)
            Me.map = map
            Me.surround = surround
        End Sub

        Public Sub Attach()
            map.Surrounds.Add(surround)
            If TypeOf surround Is Legend Then CType(surround, Legend).Fill(map)
        End Sub

        Public Sub Detach()
            map.Surrounds.Remove(surround)
        End Sub

        Friend Overrides Function Describe() As String
            Return CType(surround, IDescribed).Describe()
        End Function
    End Class

    <ProgId("esriCarto.AlternatingScaleBar")>
    Public Class AlternatingScaleBar
        Implements IMapSurround, IDescribed

        Private Function Describe() As String Implements IDescribed.Describe
            Return "Scale bar"
        End Function
    End Class

    Public Interface IMarkerNorthArrow
        Property MarkerSymbol As ICharacterMarkerSymbol
    End Interface

    <ProgId("esriCarto.MarkerNorthArrow")>
    Public Class MarkerNorthArrow
        Implements IMapSurround, IMarkerNorthArrow, IDescribed
        Public Property MarkerSymbol As ICharacterMarkerSymbol = New CharacterMarkerSymbol Implements IMarkerNorthArrow.MarkerSymbol

        Private Function Describe() As String Implements IDescribed.Describe
            Return "North arrow (character " & MarkerSymbol.CharacterIndex & ")"
        End Function
    End Class

    Public Enum esriRectanglePosition
        esriTopSide = 1
        esriLeftSide = 3
    End Enum

    Public Class LegendFormat
        Public Property HeadingGap As Double
        Public Property VerticalItemGap As Double
        Public Property TitlePosition As esriRectanglePosition = esriRectanglePosition.esriTopSide
    End Class

    Public Interface ILegendClassFormat
        Property LabelSymbol As ITextSymbol
    End Interface

    Public Interface ILegendItem
        ReadOnly Property Layer As ILayer
        Property ShowLayerName As Boolean
        Property ShowHeading As Boolean
        ReadOnly Property LegendClassFormat As ILegendClassFormat
    End Interface

    Friend Class LegendItem
        Implements ILegendItem, ILegendClassFormat
        Public ReadOnly Property Layer As ILayer Implements ILegendItem.Layer
        Public Property ShowLayerName As Boolean = True Implements ILegendItem.ShowLayerName
        Public Property ShowHeading As Boolean = True Implements ILegendItem.ShowHeading
        Public Property LabelSymbol As ITextSymbol = New TextSymbol Implements ILegendClassFormat.LabelSymbol

        Public Sub New(ByVal layer As ILayer)
            Me.Layer = layer
        End Sub

        Public ReadOnly Property LegendClassFormat As ILegendClassFormat Implements ILegendItem.LegendClassFormat
            Get
                Return Me
            End Get
        End Property
    End Class

    Public Interface ILegend
        Property Title As String
        Property Format As LegendFormat
        ReadOnly Property ItemCount As Integer
        ReadOnly Property Item(ByVal Index As Integer) As ILegendItem
        Sub RemoveItem(ByVal Index As Integer)
        Sub Refresh()
    End Interface

    <ProgId("esriCarto.Legend")>
    Public Class Legend
        Implements IMapSurround, ILegend, IDescribed
        Private ReadOnly items As New List(Of ILegendItem)
        Private document As MxDocument
        Public Property Title As String = "Legend" Implements ILegend.Title
        Public Property Format As LegendFormat = New LegendFormat Implements ILegend.Format

        ''' <summary>One item per layer of the map, in the map's order.</summary>
        Friend Sub Fill(ByVal map As Map)
            document = map.Document
            For i As Integer = 0 To map.LayerCount - 1
                items.Add(New LegendItem(map.Layer(i)))
            Next
        End Sub

        Public ReadOnly Property ItemCount As Integer Implements ILegend.ItemCount
            Get
                Return items.Count
            End Get
        End Property

        Public ReadOnly Property Item(ByVal Index As Integer) As ILegendItem Implements ILegend.Item
            Get
                Return items(Index)
            End Get
        End Property

        Public Sub RemoveItem(ByVal Index As Integer) Implements ILegend.RemoveItem
            items.RemoveAt(Index)
        End Sub

        ''' <summary>
        ''' This only raises the document's change notice; the items are not rebuilt from the map's
        ''' current layers.
        ''' </summary>
        Public Sub Refresh() Implements ILegend.Refresh
            If document IsNot Nothing Then document.OnChanged()
        End Sub

        Private Function Describe() As String Implements IDescribed.Describe
            Return "Legend """ & Title & """: " & String.Join(", ", items.Select(
                Function(i) i.Layer.Name & If(i.ShowLayerName, "", " (no layer name)")))
        End Function
    End Class

End Namespace
