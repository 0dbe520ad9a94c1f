' Builds a page layout that summarises one value result. ValMapping first clears what an earlier
' run left on the layout, then writes the subgroup and value-type titles, places six statistics
' graphs in a two-column, three-row grid, adds the result raster with a graded color renderer and
' finishes with a legend. The methods share the document field pDoc and the shared map, workspace
' and element references, so AddText, AddResultGrid, AddLegend and formLeg need pDoc already set
' by ValMapping or removePrev. AddText stores the value-type text in vtText, which AddResultGrid
' uses as the raster name and saveMXD uses in the file name, so AddText must run before both.
Imports System.IO
Imports ESRI.ArcGIS.Geodatabase
Imports ESRI.ArcGIS.Geometry
Imports ESRI.ArcGIS.esriSystem
Imports ESRI.ArcGIS.DataSourcesGDB
Imports ESRI.ArcGIS.DataSourcesRaster
Imports ESRI.ArcGIS.Carto
Imports ESRI.ArcGIS.CartoUI
Imports ESRI.ArcGIS.ArcMapUI
Imports ESRI.ArcGIS.Display
Imports ESRI.ArcGIS.Framework
Public Class VMMMap
    ''' <summary>
    ''' Current map document; set in ValMapping, OpenGraph and removePrev, and read by the other
    ''' methods without being fetched again.
    ''' </summary>
    Dim pDoc As IMxDocument

    ''' <summary>
    ''' Runs the whole layout build. AddText, OpenGraph and AddResultGrid report their own errors,
    ''' so one failing graph does not stop the rest. An error in removePrev or AddLegend ends up in
    ''' the handler below and skips every later step. resGDBName is the geodatabase name under
    ''' HomeDir\Results without the .gdb suffix.
    ''' </summary>
    Public Sub ValMapping(ByVal subGrp As Object, ByVal resGDBName As Object, ByVal valType As Object)
        Try
            pDoc = m_application.Document   'm_application is GlobalMod.m_application

            ' Must run before AddText, because it deletes the elements held in pTSGElement and
            ' pTVTElement; run afterwards, it would remove the new titles.
            Call removePrev()
            Call AddText(subGrp, valType)

            ' The last four arguments are page coordinates xmin, ymin, xmax, ymax: columns x
            ' 8.3–13.8 and 14–19.5, rows y 9.5–12.7, 6.1–9.3 and 2.6–5.8. These six frames tile a
            ' grid inside the envelope that removePrev clears. Land cover and landform label by a
            ' text field and plot VALUE; the other four label by Value and plot a mean.
            Call OpenGraph("Average Elevation.grf", "ElevStats", "Value", "MEAN_FEET", 8.3, 9.5, 13.8, 12.7)
            Call OpenGraph("Average Distance to Roads.grf", "DTRStats", "Value", "MEAN_MILES", 8.3, 6.1, 13.8, 9.3)
            Call OpenGraph("Average Distance to Water.grf", "DTWStats", "Value", "MEAN_FEET", 14, 6.1, 19.5, 9.3)
            Call OpenGraph("Average Slope.grf", "slopeStats", "Value", "MEAN", 14, 9.5, 19.5, 12.7)
            Call OpenGraph("Dominant Land Cover.grf", "LULCStats", "DESCRIPTIO", "VALUE", 8.3, 2.6, 13.8, 5.8)
            Call OpenGraph("Dominant Landform.grf", "LandformStats", "LANDFORM", "VALUE", 14, 2.6, 19.5, 5.8)

            ' vtText was just set by AddText, so the raster opened is the dataset named after the
            ' value type.
            Call AddResultGrid(vtText, CStr(resGDBName))

            Call AddLegend()

        Catch ex As Exception
            MsgBox(ex.ToString())
        End Try
    End Sub

    ''' <summary>
    ''' Loads a saved graph template and points its first series at a statistics table from the
    ''' shared geodatabase. It shows the graph in a floating window, registers it with the document
    ''' and places a graph element for it on the page layout inside the given envelope. Failures are
    ''' shown in a message box and do not stop the caller's later graph calls.
    ''' </summary>
    Public Sub OpenGraph(ByVal strGraph As String, ByVal strTable As String, ByVal strLabel As String, _
                         ByVal strValue As String, ByVal xmin As Double, ByVal ymin As Double, _
                         ByVal xmax As Double, ByVal ymax As Double)
        Try
            Dim pPageLayout As IPageLayout
            pPageLayout = pDoc.PageLayout
            Dim activeView As IActiveView = TryCast(pPageLayout, IActiveView)
            Dim pGraphicsCont As IGraphicsContainer = TryCast(pPageLayout, IGraphicsContainer)
            ' Templates are read from HomeDir\Data, e.g. HomeDir\Data\Average Slope.grf.
            Dim pDataGraphFileName As String = HomeDir & "\Data\" & strGraph
            Dim pDataGraphCollection As IDataGraphCollection 'ArcMapUI
            Dim pDataGraphT As IDataGraphT 'CartoUI   ' DataGraphT class
            Dim pDataGraphWindow2 As IDataGraphWindow2 'ArcMapUI
            pDoc = m_application.Document

            'open and modify the graph file
            pDataGraphT = New DataGraphTClass()
            pDataGraphT.LoadFromFile(pDataGraphFileName)
            ' The standalone table is added to pSVMap, so that map is made the layout's focus map
            ' first.
            activeView.FocusMap = pSVMap
            ' The workspace is only used to open a table by name; the edit interface is just a
            ' step in the cast.
            Dim pWorkspaceEdit As IWorkspaceEdit = pGDBWorkspace
            Dim pFeatureWorkSpace As IFeatureWorkspace = CType(pWorkspaceEdit, IFeatureWorkspace)
            ' If the table name does not exist in the shared workspace, OpenTable throws and the
            ' handler below skips this graph.
            Dim pTable As ITable = pFeatureWorkSpace.OpenTable(strTable)
            Dim pStandaloneTable As IStandaloneTable = New StandaloneTableClass
            pStandaloneTable.Table = pTable
            Dim pStandaloneTableColl As IStandaloneTableCollection = TryCast(pSVMap, IStandaloneTableCollection)
            pStandaloneTableColl.AddStandaloneTable(pStandaloneTable)

            Dim pTableDef As ITableDefinition = CType(pStandaloneTable, ITableDefinition)
            ' Rows with zero or negative values are filtered out of the graph. For the two
            ' categorical tables the filter uses the plotted field, e.g. "VALUE > 0"; the others
            ' filter on Value rather than on the mean being plotted.
            If (strTable = "LULCStats" Or strTable = "LandformStats") Then
                pTableDef.DefinitionExpression = strValue & " > 0"
            Else
                pTableDef.DefinitionExpression = "Value > 0"
            End If

            ' Only series 0 of the template is rebound: field 1 holds the plotted value and
            ' LabelField holds the category labels.
            Dim pSeriesProperties As iSeriesProperties = pDataGraphT.SeriesProperties(0)
            pSeriesProperties.SourceData = pStandaloneTable
            pSeriesProperties.LabelField = strLabel
            pSeriesProperties.SetField(1, strValue)


            pDataGraphWindow2 = New DataGraphWindowClass()
            ' The window position is fixed, so every call opens its window at the same screen
            ' place.
            Call pDataGraphWindow2.PutPosition(150, 500, 500, 720)
            pDataGraphWindow2.DataGraphBase = pDataGraphT
            pDataGraphWindow2.Application = m_application
            pDataGraphWindow2.Show(True)

            ' Registering the graph with the document lets removePrev clear it on the next run
            ' through RemoveAllDataGraphs.
            pDataGraphCollection = pDoc
            pDataGraphCollection.AddDataGraph(pDataGraphT)
            pDoc.ContentsView(1).Refresh(Nothing)
            ' Reloading after the source and filter are set makes the graph draw the filtered
            ' rows.
            pDataGraphT.Reload()
            ' pDGElement is shared and overwritten on each call, so afterwards it refers only to
            ' the last graph placed.
            pDGElement = New DataGraphTElement
            pDGElement.DataGraphT = pDataGraphT


            ' Example: for Average Elevation the envelope is x 8.3 to 13.8 and y 9.5 to 12.7 in
            ' page units.
            Dim pRect As IEnvelope = New EnvelopeClass
            pRect.XMin = xmin
            pRect.YMin = ymin
            pRect.XMax = xmax
            pRect.YMax = ymax
            Dim pGeometry As IGeometry = pRect

            Dim pElement As IElement = pDGElement
            pElement.Geometry = pGeometry
            pGraphicsCont.AddElement(pElement, 0)
            pDoc.UpdateContents()
            pDoc.ActiveView.Refresh()

        Catch ex As Exception
            Dim exc As String = "failed " + ex.ToString()
            MsgBox(exc)
        End Try
    End Sub

    ''' <summary>
    ''' Creates two black, bold Courier New titles: the subgroup text at page point (14, 13) and the
    ''' value-type text at (10, 13.8). Both lie above y 12.9, outside the area removePrev clears by
    ''' envelope, so they are kept in pTSGElement and pTVTElement to be removed by reference.
    ''' </summary>
    Public Sub AddText(ByVal subGroup As Object, ByVal ValueType As Object)
        Dim pTextSymbol As IFormattedTextSymbol = New TextSymbolClass
        Dim pFrontColor As IColor = New RgbColorClass
        Try

            'setup text formate , front ..
            pFrontColor.RGB = RGB(0, 0, 0)

            Dim pFont As stdole.IFontDisp = New stdole.StdFont
            pFont.Name = "Courier New"
            pFont.Size = 22
            pFont.Bold = True

            Dim pPoint As IPoint = New Point
            pTextSymbol.Font = pFont
            pTextSymbol.Color = pFrontColor
            pPoint.X = 14
            pPoint.Y = 13

            Dim pTextElement As ITextElement = New TextElementClass
            pTextElement.Symbol = pTextSymbol
            pTextElement.Text = subGroup
            pTSGElement = pTextElement
            pTSGElement.Geometry = pPoint

            pFont.Size = 24


            pTextSymbol.Font = pFont
            pPoint.X = 10
            pPoint.Y = 13.8

            Dim pTextElement2 As ITextElement = New TextElementClass
            pTextElement2.Symbol = pTextSymbol
            ' vtText is the shared value that later names the raster dataset in AddResultGrid and
            ' the saved file in saveMXD.
            vtText = CStr(ValueType)
            pTextElement2.Text = vtText
            pTVTElement = pTextElement2
            pTVTElement.Geometry = pPoint

            Dim pPageLayout As IPageLayout = pDoc.PageLayout
            Dim pActiveView As IActiveView = pPageLayout
            Dim pGraphicsContainer As IGraphicsContainer = pPageLayout
            pGraphicsContainer.AddElement(pTSGElement, 3)
            pGraphicsContainer.AddElement(pTVTElement, 3)

            pDoc.UpdateContents()
            pDoc.ActiveView.Refresh()

        Catch ex As Exception
            MsgBox(ex.ToString())
        End Try
    End Sub

    ''' <summary>
    ''' Opens the file geodatabase HomeDir\Results\&lt;resGDBName&gt;.gdb (resGDBName Run1 gives
    ''' HomeDir\Results\Run1.gdb). It adds raster dataset RDSName from it to pSVMap as a new layer,
    ''' then applies the unique value renderer below. A missing geodatabase or dataset ends in the
    ''' message box and adds no layer.
    ''' </summary>
    Public Sub AddResultGrid(ByVal RDSName As String, ByVal resGDBName As String)
        Try
            Dim ValMapGDB As String = HomeDir & "\Results\" & resGDBName & ".gdb"
            Dim pWorkspaceFactory As IWorkspaceFactory
            Dim pWorkspace As IWorkspace
            Dim pRasterDataset As IRasterDataset
            Dim pRasterLayer As IRasterLayer
            Dim pRasterWorkspaceEx As IRasterWorkspaceEx
            Dim pFeatureWorkspace As IFeatureWorkspace
            Dim pPropertySet As IPropertySet
            pWorkspaceFactory = New FileGDBWorkspaceFactory()
            pPropertySet = New PropertySet()
            pPropertySet.SetProperty("DATABASE", ValMapGDB)
            ' The file geodatabase workspace is cast to IRasterWorkspaceEx on the next line so the
            ' raster dataset can be opened from it.
            pFeatureWorkspace = pWorkspaceFactory.Open(pPropertySet, 0)
            pRasterWorkspaceEx = CType(pFeatureWorkspace, IRasterWorkspaceEx)
            pRasterDataset = pRasterWorkspaceEx.OpenRasterDataset(RDSName)

            ' Create a new raster layer.
            pRasterLayer = New RasterLayer
            pRasterLayer.CreateFromDataset(pRasterDataset)

            ' Add this raster layer to the ArcMap application.
            pSVMap.AddLayer(pRasterLayer)

            ' The renderer is applied once the layer is already in the map.
            Call ChangeRenderToUVRenderer(pRasterLayer)
            pDoc.UpdateContents()
            pDoc.ActiveView.Refresh()

            pWorkspace = Nothing
            pWorkspaceFactory = Nothing


        Catch ex As Exception
            MsgBox(ex.ToString())
        End Try
    End Sub
    ''' <summary>
    ''' Replaces the layer's renderer with one class per attribute-table row after the first,
    ''' colored from blue for the lowest class to red for the highest. For a table with N rows,
    ''' classes are numbered 1 to N−1 and class k is drawn with pColors(k); colors are set for class
    ''' numbers 1 to 10.
    ''' </summary>
    Sub ChangeRenderToUVRenderer(ByVal pRLayer As IRasterLayer)
        Try
            ' Grab some usefull interfaces for the input RasterLayer
            Dim pRaster As IRaster = pRLayer.Raster
            Dim pRBCollection As IRasterBandCollection = pRaster
            Dim pRBand As IRasterBand = pRBCollection.Item(0)
            Dim pTable As ITable
            Dim pRow As IRow
            Dim NumberOfConditions As Integer
            Dim pRasterRend As IRasterRenderer
            Dim pUVRen As IRasterUniqueValueRenderer
            Dim pSymbol As ISimpleFillSymbol
            Dim pColors(0 To 11) As IColor
            Dim hasAtTable As Boolean

            ' If the raster doesn't have an attribute table, stop here
            pRBand.HasTable(hasAtTable)
            If hasAtTable = False Then
                Exit Sub
            End If
            pTable = pRBand.AttributeTable
            ' Passing Nothing counts every row.
            NumberOfConditions = pTable.RowCount(Nothing)

            Dim FieldName As String
            FieldName = "Value"
            Dim FieldNumber As Integer
            ' Column index of Value, used to read each row's raster value.
            FieldNumber = pTable.FindField(FieldName)
            Dim CounterVar As Long

            'Set Colors and what not
            pColors(0) = New RgbColor
            pColors(0).Transparency = 0
            pColors(1) = New RgbColor
            pColors(1).RGB = RGB(8, 8, 255)                   'Blue                      Lowest
            pColors(2) = New RgbColor
            pColors(2).RGB = RGB(59, 157, 255)         'Between Blue and Green-Cyan
            pColors(3) = New RgbColor
            pColors(3).RGB = RGB(33, 229, 255)        ' Green-Cyan
            pColors(4) = New RgbColor
            pColors(4).RGB = RGB(112, 255, 210)        'Between Green-Cyan and Green
            pColors(5) = New RgbColor
            pColors(5).RGB = RGB(182, 255, 143)       'Green
            pColors(6) = New RgbColor
            pColors(6).RGB = RGB(231, 255, 74)         'Between Green and Yellow
            pColors(7) = New RgbColor
            pColors(7).RGB = RGB(255, 234, 0)           'Yellow
            pColors(8) = New RgbColor
            pColors(8).RGB = RGB(255, 166, 0)           'Orange
            pColors(9) = New RgbColor
            pColors(9).RGB = RGB(255, 102, 0)           'Red-Orange-Red
            pColors(10) = New RgbColor
            pColors(10).RGB = RGB(255, 0, 0)               'Red                         Highest


            ' Create a new unique value renderer
            pUVRen = New RasterUniqueValueRenderer
            pRasterRend = pUVRen
            pRasterRend.Raster = pRaster
            ' The first Update binds the renderer to the raster before its class count and values
            ' are set.
            pRasterRend.Update()
            ' Group 0 is the only group; ClassCount is given N while the loop fills class slots 1
            ' to N−1.
            pUVRen.ClassCount(0) = NumberOfConditions

            pUVRen.Field = FieldName 'Necessary to have a field to be recognized as "Unique Value"

            ' Loop through the Legend Groups and add a class for each
            For CounterVar = 2 To NumberOfConditions Step 1
                pRow = pTable.GetRow(CounterVar)
                Dim pClassName As Object
                pClassName = pRow.Value(FieldNumber)
                ' The class holds the row's Value, so raster cells with that value are drawn with
                ' this class's symbol.
                pUVRen.AddValue(0, CounterVar - 1, pClassName)
                ' The integer class number becomes the label text before the suffixes are
                ' appended. With exactly 2 rows the single class is both first and last and reads
                ' "1 - Low - High".
                pUVRen.Label(0, CounterVar - 1) = CounterVar - 1
                If CounterVar = 2 Then
                    pUVRen.Label(0, CounterVar - 1) &= " - Low"
                End If
                If CounterVar = NumberOfConditions Then
                    pUVRen.Label(0, CounterVar - 1) &= " - High"
                End If

                pSymbol = New SimpleFillSymbol
                pSymbol.Color = pColors(CounterVar - 1)
                pUVRen.Symbol(0, CounterVar - 1) = pSymbol
            Next

            pRasterRend.Update()    ' for the layer to show the changes, need to update them!
            ' The layer receives the renderer only after its final Update.
            pRLayer.Renderer = pUVRen

            'Setting to Nothing to kill memory usage
            pRLayer = Nothing
            pUVRen = Nothing
            pRasterRend = Nothing
            pSymbol = Nothing
            pRaster = Nothing
            pRLayer = Nothing
            pRBand = Nothing
            pRBCollection = Nothing
            pTable = Nothing
            pRow = Nothing

        Catch ex As Exception
            MsgBox("Exception " + ex.ToString())
        End Try
    End Sub

    ''' <summary>
    ''' Clears the previous run from the layout: the result raster if it is the top layer of pSVMap,
    ''' the stored title and legend elements, every element found in the graph area, and all data
    ''' graphs registered with the document. It has no handler of its own, so its errors reach
    ''' ValMapping's handler. It reads pSVMap.Layer(0), so the map must hold at least one layer.
    ''' </summary>
    Public Sub removePrev()
        pDoc = m_application.Document
        Dim layerName As String
        Dim pPageLayout As IPageLayout = pDoc.PageLayout
        Dim activeView As IActiveView = pPageLayout
        Dim pGraphicsContainer As IGraphicsContainer = pPageLayout

        activeView.FocusMap = pSVMap

        ' Only index 0 is checked, where the previous result raster is expected. A layer whose
        ' name is one of these twelve value names is treated as that raster and removed.
        layerName = pSVMap.Layer(0).Name
        If layerName = "Aesthetic" Or layerName = "Biodiversity" Or layerName = "Cultural" _
        Or layerName = "Economic" Or layerName = "Future" Or layerName = "Historic" Or _
        layerName = "Intrinsic" Or layerName = "Learning" Or layerName = "Life_Sustaining" Or _
        layerName = "Recreation" Or layerName = "Spiritual" Or layerName = "Therapeutic" Then
            Dim pRasterLayer As IRasterLayer
            pRasterLayer = pSVMap.Layer(0)
            pSVMap.DeleteLayer(pRasterLayer)
        End If

        ' Each stored element is set to Nothing after deletion, so a later call does not try to
        ' delete it again.
        If pTVTElement IsNot Nothing Then
            Call pGraphicsContainer.DeleteElement(pTVTElement)
            pTVTElement = Nothing
        End If
        If pTSGElement IsNot Nothing Then
            Call pGraphicsContainer.DeleteElement(pTSGElement)
            pTSGElement = Nothing
        End If
        If pLegendElement IsNot Nothing Then
            Call pGraphicsContainer.DeleteElement(pLegendElement)
            pLegendElement = Nothing
        End If
        Dim pEnv As IEnvelope
        pEnv = New EnvelopeClass
        ' The envelope x 8 to 20, y 2.5 to 12.9 contains every graph frame OpenGraph places (x 8.3
        ' to 19.5, y 2.6 to 12.7). Old graph elements are therefore removed without stored
        ' references, and any other element found in this area goes too.
        pEnv.XMin = 8
        pEnv.YMin = 2.5
        pEnv.XMax = 20
        pEnv.YMax = 12.9
        Dim pEnumElem As IEnumElement
        pEnumElem = Nothing
        pEnumElem = pGraphicsContainer.LocateElementsByEnvelope(pEnv)
        Dim pElement As IElement
        If Not pEnumElem Is Nothing Then
            pElement = pEnumElem.Next
            Do Until pElement Is Nothing
                pGraphicsContainer.DeleteElement(pElement)
                pElement = pEnumElem.Next
            Loop
        End If
        Dim pDataGraphCollection As IDataGraphCollection = pDoc
        ' Removes every graph the document holds, including those OpenGraph registered on the
        ' previous run.
        pDataGraphCollection.RemoveAllDataGraphs()

    End Sub

    ''' <summary>
    ''' Adds a legend titled Value Index as a surround of the focus map's frame, placed at x 5.4 to
    ''' 7.8, y 0.8 to 4.8, then formats it with formLeg. That box lies left of removePrev's clearing
    ''' area, so the element is kept in pLegendElement to be removed by reference next time.
    ''' </summary>
    Private Sub AddLegend()

        Dim pGCont As IGraphicsContainer
        Dim pPageLayout As IPageLayout
        Dim pActiveView As IActiveView
        pPageLayout = pDoc.PageLayout
        pActiveView = pPageLayout

        pGCont = DirectCast(pDoc.PageLayout, IGraphicsContainer)
        ' FindFrame locates the frame of pDoc.FocusMap, which earlier steps in ValMapping set to
        ' pSVMap; that frame's border is then removed.
        Dim pMapFrame As IMapFrame = DirectCast(pGCont.FindFrame(pDoc.FocusMap), IMapFrame)
        pMapFrame.Border = Nothing

        Dim pUID As New ESRI.ArcGIS.esriSystem.UID
        ' The UID names the legend class that CreateSurroundFrame should build.
        pUID.Value = "esriCarto.Legend"

        Dim pLegend As ILegend = New Legend
        pLegend.Title = "Value Index"
        Dim pMapSurroundFrame As IMapSurroundFrame = pMapFrame.CreateSurroundFrame(pUID, pLegend)
        pLegendElement = DirectCast(pMapSurroundFrame, IElement)
        Dim pEnv As IEnvelope
        pEnv = New EnvelopeClass
        pEnv.PutCoords(5.4, 0.8, 7.8, 4.8) 'xmin ymin xmax ymax
        pLegendElement.Geometry = pEnv
        pLegendElement.Activate(pActiveView.ScreenDisplay)
        pGCont.AddElement(pLegendElement, 0)
        formLeg()   'for formating legend
    End Sub
    ''' <summary>
    ''' Formats the first legend among the focus map's surrounds. The title goes on the left side
    ''' and the heading and item gaps are widened. The hillshade item is removed, layer names and
    ''' headings are hidden, and every remaining label is set to bold 16-point Courier New.
    ''' </summary>
    Public Sub formLeg()
        Dim leCount As Long
        Dim leCount2 As Long


        'for formating legend
        Dim pLegendFormat As LegendFormat = New LegendFormat
        pLegendFormat.HeadingGap = 20
        pLegendFormat.VerticalItemGap = 15
        Dim pLegend As ILegend = Nothing
        ' Stops at the first surround that is a legend; the steps below need one to be present.
        For leCount = 0 To pDoc.FocusMap.MapSurroundCount - 1
            If TypeOf (pDoc.FocusMap.MapSurround(leCount)) Is ILegend Then
                pLegend = CType(pDoc.FocusMap.MapSurround(leCount), ILegend)
                Exit For
            End If
        Next

        Dim pLegendItem As ILegendItem = Nothing
        Dim pTextSym As ITextSymbol

        pLegendFormat.TitlePosition = esriRectanglePosition.esriLeftSide
        pLegend.Format = pLegendFormat
        ' remove the hillshade item and hide layer names and headings of the others
        For leCount = pLegend.ItemCount - 1 To 0 Step -1    'reverse
            If pLegend.Item(leCount).Layer.Name = GlobalMod.Hillshade Then
                pLegend.RemoveItem(leCount)
            Else
                pLegendItem = pLegend.Item(leCount)

                pLegendItem.ShowLayerName = False
                pLegendItem.ShowHeading = False
            End If
        Next leCount


        Dim pFontDisp As stdole.IFontDisp
        pFontDisp = New stdole.StdFont
        pFontDisp.Name = "Courier New"
        pFontDisp.Size = 16
        pFontDisp.Bold = True
        ' Runs after the removals, so ItemCount is the reduced count; the same font object is
        ' assigned to every item's label symbol.
        For leCount2 = 0 To pLegend.ItemCount - 1
            pTextSym = pLegend.Item(leCount2).LegendClassFormat.LabelSymbol
            pTextSym.Font = pFontDisp
            pLegend.Item(leCount2).LegendClassFormat.LabelSymbol = pTextSym
        Next

        'redraw with updated info
        pLegend.Refresh()

    End Sub
    ''' <summary>
    ''' Saves the map document under HomeDir as &lt;subgroup&gt;_&lt;value type&gt;. The subgroup
    ''' comes from field 1 of the Subgroup table's row with object ID 1, and the value type from
    ''' vtText. For example, subgroup Alpha and vtText Recreation give HomeDir/Alpha_Recreation.
    ''' vtText must already have been set by AddText in this session.
    ''' </summary>
    Public Sub saveMXD()
        Dim tabSubGroup As ITable = pGDBWorkspace.OpenTable("Subgroup")
        Dim subGroRow As IRow = tabSubGroup.GetRow(1) 'first row
        Dim mxdFileName As String
        mxdFileName = HomeDir & "/" & subGroRow.Value(1) & "_" & vtText 'vtText is set in AddText
        m_application.SaveAsDocument(mxdFileName, False)

    End Sub

End Class
