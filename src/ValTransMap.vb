' Builds a value-transfer results page in the ArcMap page layout. MapValTrans runs the steps in
' order. removePrev clears the previous run's result layer, titles, legend, graphs and page
' elements. AddText writes the subgroup and value-type titles and stores the value type in vtText.
' Six OpenGraph calls chart statistics tables from pGDBWorkspace, then AddResultGrid loads and
' colours the raster named by vtText, and AddLegend and formLeg add and style the legend. Element
' references kept in shared fields let the next run delete exactly what this one added, and
' saveMXD names the saved document from vtText.
Imports esriArcMapUI = ESRI.ArcGIS.ArcMapUI
Imports esriCarto = ESRI.ArcGIS.Carto
Imports esriCartoUI = ESRI.ArcGIS.CartoUI
Imports esriGeodatabase = ESRI.ArcGIS.Geodatabase
Imports esriGeometry = ESRI.ArcGIS.Geometry
Imports esriDisplay = ESRI.ArcGIS.Display
Imports esriSystem = ESRI.ArcGIS.esriSystem
Imports esriDataSourcesGDB = ESRI.ArcGIS.DataSourcesGDB
Imports esriDataSourcesRaster = ESRI.ArcGIS.DataSourcesRaster

Public Class ValTransMap
    ''' <summary>
    ''' Set only by MapValTrans; AddText, AddResultGrid, AddLegend and formLeg read this field
    ''' instead of asking m_application, so calling them before MapValTrans has run leaves them
    ''' using Nothing.
    ''' </summary>
    Dim pDoc As esriArcMapUI.IMxDocument


    ''' <summary>
    ''' Order matters: removePrev must run before the new graphs are placed, or its envelope sweep
    ''' would delete them, and AddText must run before AddResultGrid because it sets vtText, which
    ''' becomes the raster dataset name.
    ''' </summary>
    Public Sub MapValTrans(ByVal subGrp, ByVal resGDBName, ByVal valType)

        Try
            pDoc = m_application.Document

            ' Remove previous graphs, legend, and text
            removePrev()

            ' Add subgroup and value type
            AddText(subGrp, valType)

            ' Open predefine graphes and run them from the same tables used to create them
            ' Located : Bottom left to top left
            OpenGraph("Average Elevation.grf", "ElevStats", "Value", "MEAN_FEET", 8.3, 9.5, 13.8, 12.7)
            ' Envelope arguments are page units xmin, ymin, xmax, ymax; the six graphs form a
            ' two-column grid (x 8.3–13.8 and 14–19.5, rows at y 2.6–5.8, 6.1–9.3, 9.5–12.7), all
            ' inside the 8–20 by 2.5–12.9 area removePrev clears.
            OpenGraph("Average Distance to Roads.grf", "DTRStats", "Value", "MEAN_MILES", 8.3, 6.1, 13.8, 9.3)
            OpenGraph("Average Distance to Water.grf", "DTWStats", "Value", "MEAN_FEET", 14, 6.1, 19.5, 9.3)
            OpenGraph("Average Slope.grf", "slopeStats", "Value", "MEAN", 14, 9.5, 19.5, 12.7)
            ' The two categorical tables take a text field as label and chart VALUE, which
            ' OpenGraph also uses as their filter field.
            OpenGraph("Dominant Land Cover.grf", "LULCStats", "DESCRIPTIO", "VALUE", 8.3, 2.6, 13.8, 5.8)
            OpenGraph("Dominant Landform.grf", "LandformStats", "LANDFORM", "VALUE", 14, 2.6, 19.5, 5.8)

            ' Open result GDB
            AddResultGrid(vtText, resGDBName)

            '' Add legend
            AddLegend()

        Catch ex As Exception
            ' removePrev has no handler of its own, so its errors also land here; any exception
            ' whose text mentions InvokeModal gets the toolbox hint instead of the full trace.
            If Not ex.ToString.IndexOf("InvokeModal") = -1 Then
                MsgBox("Check to make sure the toolbox is in the home directory.")
            Else
                MsgBox(ex.ToString())
            End If
        End Try

    End Sub
    ''' <summary>
    ''' Loads a saved graph template from HomeDir\Data, rebinds its first series to a filtered
    ''' statistics table, shows it in a window, registers it with the document and places it on the
    ''' page layout at the given envelope. pDGElement is overwritten on each call, so earlier graph
    ''' elements are reached only through removePrev's envelope sweep.
    ''' </summary>
    Public Sub OpenGraph(ByVal strGraph As String, ByVal strTable As String, ByVal strLabel As String, ByVal strValue As String, _
                         ByVal xmin As Double, ByVal ymin As Double, ByVal xmax As Double, ByVal ymax As Double)

        Try

            Dim pDoc As esriArcMapUI.IMxDocument = m_application.Document
            Dim pActiveView As esriCarto.IActiveView
            Dim pGraphicsCont As esriCarto.IGraphicsContainer

            pActiveView = pDoc.PageLayout
            pGraphicsCont = pDoc.PageLayout
            Dim strFulPath As String = HomeDir & "\Data\" & strGraph

            Dim pDataGraphT As esriCartoUI.IDataGraphT
            pDataGraphT = New esriCartoUI.DataGraphT
            pDataGraphT.LoadFromFile(strFulPath)

            ' pSVMap becomes the page layout's focus map; the standalone table below is added to
            ' that same map.
            pActiveView.FocusMap = pSVMap

            Dim pWS As esriGeodatabase.IFeatureWorkspace = pGDBWorkspace
            Dim pTable As esriGeodatabase.ITable = pWS.OpenTable(strTable)

            'Create standalone table
            Dim pStandaloneTable As esriCarto.IStandaloneTable = New esriCarto.StandaloneTable
            pStandaloneTable.Table = pTable


            ' Add table to map
            Dim pStandAloneTabColl As esriCarto.IStandaloneTableCollection
            pStandAloneTabColl = pSVMap
            pStandAloneTabColl.AddStandaloneTable(pStandaloneTable)

            Dim pTabDef1 As esriCarto.ITableDefinition
            pTabDef1 = pStandaloneTable
            ' Categorical tables are filtered on their charted field, e.g. LULCStats gives "VALUE
            ' > 0"; every other table is filtered on its Value field, which MapValTrans passes as
            ' its label.
            If strTable = "LULCStats" Or strTable = "LandformStats" Then
                pTabDef1.DefinitionExpression = strValue & " > 0"
            Else
                pTabDef1.DefinitionExpression = "Value > 0"
            End If

            Dim pSeriesProps As esriCartoUI.ISeriesProperties
            ' Only the template's first series is rebound, with strLabel supplying category labels
            ' and strValue put in field slot 1.
            pSeriesProps = pDataGraphT.SeriesProperties(0)
            pSeriesProps.SourceData = pStandaloneTable

            pSeriesProps.LabelField = strLabel
            pSeriesProps.SetField(1, strValue)

            Dim pDataGraphWindow2 As esriArcMapUI.IDataGraphWindow2 = New esriArcMapUI.DataGraphWindow

            pDataGraphWindow2.PutPosition(150, 500, 500, 720)
            pDataGraphWindow2.DataGraphBase = pDataGraphT
            pDataGraphWindow2.Application = m_application
            pDataGraphWindow2.Show(True)

            Dim pDataGraphCol As esriCartoUI.IDataGraphCollection
            pDataGraphCol = pDoc
            pDataGraphCol.AddDataGraph(pDataGraphT)

            pDoc.ContentsView(1).Refresh(vbNull)

            ' Reloaded only after the series source and filter are set, so the page element
            ' created next draws from the filtered table.
            pDataGraphT.Reload()

            pDGElement = New esriCartoUI.DataGraphTElement
            pDGElement.DataGraphT = pDataGraphT
            Dim pEnv As esriGeometry.IEnvelope = New esriGeometry.Envelope
            pEnv.XMin = xmin
            pEnv.YMin = ymin
            pEnv.XMax = xmax
            pEnv.YMax = ymax
            Dim pGeo As esriGeometry.IGeometry = pEnv

            Dim pElement As esriCarto.IElement
            pElement = pDGElement
            pElement.Geometry = pGeo

            ' Graphs go in at z-order 0, below the titles AddText adds at 3.
            pGraphicsCont.AddElement(pElement, 0)

            pDoc.UpdateContents()
            pDoc.ActiveView.Refresh()

        Catch ex As Exception
            MsgBox("failed " & ex.ToString)
        End Try

    End Sub


    ''' <summary>
    ''' Creates two black bold Courier New titles: the subgroup at 22 pt at (14, 13) and the value
    ''' type at 24 pt at (10, 13.8). Both sit above y 12.9, outside removePrev's sweep envelope, so
    ''' they are kept in pTSGElement and pTVTElement for explicit deletion. Relies on the pDoc field
    ''' set by MapValTrans.
    ''' </summary>
    Public Sub AddText(ByVal subGroup, ByVal ValueType)


        Dim pTextSymbol As esriDisplay.IFormattedTextSymbol = New esriDisplay.TextSymbol
        Dim pColor2 As esriDisplay.IColor = New esriDisplay.RgbColor

        Try

            'initialize text font and color properties
            pColor2.RGB = RGB(0, 0, 0)
            Dim pFontDisp As stdole.IFontDisp = New stdole.StdFont
            pFontDisp.Name = "Courier New"
            pFontDisp.Size = 22
            pFontDisp.Bold = True

            Dim pPoint As esriGeometry.IPoint = New esriGeometry.Point
            pTextSymbol.Font = pFontDisp
            pTextSymbol.Color = pColor2

            'Add subGroup
            pPoint.X = 14
            pPoint.Y = 13


            Dim pText As esriCarto.ITextElement = New esriCarto.TextElement
            pText.Symbol = pTextSymbol
            pText.Text = subGroup

            pTSGElement = pText
            pTSGElement.Geometry = pPoint


            'Add Valuetype
            pFontDisp.Size = 24
            pTextSymbol.Font = pFontDisp
            pPoint.X = 10
            pPoint.Y = 13.8
            Dim pText1 As esriCarto.ITextElement = New esriCarto.TextElement
            pText1.Symbol = pTextSymbol
            ' vtText is shared state: AddResultGrid opens the raster of this name and saveMXD puts
            ' it in the saved file name.
            vtText = ValueType
            pText1.Text = vtText

            pTVTElement = pText1
            pTVTElement.Geometry = pPoint


            'Add text elements to the graphics container of map
            Dim pPageLayout As esriCarto.IPageLayout
            pPageLayout = pDoc.PageLayout
            Dim pGraphicsContainer3 As esriCarto.IGraphicsContainer = pPageLayout
            pGraphicsContainer3.AddElement(pTSGElement, 3)
            pGraphicsContainer3.AddElement(pTVTElement, 3)

            pDoc.UpdateContents()
            pDoc.ActiveView.Refresh()

        Catch ex As Exception
            MsgBox(ex.ToString)
        End Try


    End Sub
    ''' <summary>
    ''' Opens the file geodatabase HomeDir\Results\&lt;resGDBName&gt;.gdb, so "Run1" gives
    ''' HomeDir\Results\Run1.gdb, and adds the raster dataset named RDSName as a new layer on
    ''' pSVMap; removePrev later looks for this layer at index 0 by its value-type name.
    ''' </summary>
    Public Sub AddResultGrid(ByVal RDSName As String, ByVal resGDBName As String)
        Try
            ' Add result to map
            Dim resGDBpath As String
            resGDBpath = HomeDir & "\Results\" & resGDBName & ".gdb"

            Dim pWorkspaceFact3 As esriGeodatabase.IWorkspaceFactory
            pWorkspaceFact3 = New esriDataSourcesGDB.FileGDBWorkspaceFactory

            Dim pPropSet1 As esriSystem.IPropertySet
            pPropSet1 = New esriSystem.PropertySet
            pPropSet1.SetProperty("DATABASE", resGDBpath)

            Dim pWorkspace3 As esriGeodatabase.IWorkspace

            Dim pFeatureWorkspace3 As esriGeodatabase.IFeatureWorkspace
            pFeatureWorkspace3 = pWorkspaceFact3.Open(pPropSet1, 0)

            Dim pRasterWorkspaceEx As esriGeodatabase.IRasterWorkspaceEx
            ' The file geodatabase workspace is cast to IRasterWorkspaceEx because rasters are
            ' opened through that interface, not the feature workspace.
            pRasterWorkspaceEx = pFeatureWorkspace3

            Dim pRasterDataset As esriGeodatabase.IRasterDataset
            pRasterDataset = pRasterWorkspaceEx.OpenRasterDataset(RDSName)

            Dim pRL As esriCarto.IRasterLayer
            pRL = New esriCarto.RasterLayer
            pRL.CreateFromDataset(pRasterDataset)

            pSVMap.AddLayer(pRL)
            ' Recolouring happens after the layer is in the map; if the raster has no attribute
            ' table the layer keeps its default renderer.
            ChangeRenderToUVRenderer(pRL)

            pDoc.UpdateContents()
            pDoc.ActiveView.Refresh()

            pWorkspace3 = Nothing
            pWorkspaceFact3 = Nothing
        Catch ex As Exception
            MsgBox(ex.ToString)
        End Try
    End Sub

    ''' <summary>
    ''' Replaces the layer's renderer with a unique-value renderer whose classes come from band 0's
    ''' attribute table, coloured from blue for low classes to red for high ones.
    ''' </summary>
    Public Sub ChangeRenderToUVRenderer(ByVal pRLayer As esriCarto.IRasterLayer)

        Try
            Dim classNum As Integer, valueField As String
            Dim rowCount As Integer
            Dim cellValue As Object
            Dim rowIndex As Long
            Dim pRaster As esriGeodatabase.IRaster
            Dim pTable As esriGeodatabase.ITable
            Dim pFillSymbol As esriDisplay.ISimpleFillSymbol
            pRaster = pRLayer.Raster
            Dim pRasterBandCol As esriDataSourcesRaster.IRasterBandCollection = pRaster

            ' Check if the raster dataset has an attribute table
            ' If there is no attribute table then exit the function
            Dim pRasterBand As esriDataSourcesRaster.IRasterBand = pRasterBandCol.Item(0)
            Dim bHasTable As Boolean
            pRasterBand.HasTable(bHasTable)
            If Not bHasTable Then Exit Sub

            '  Get the attribute table including its row count
            pTable = pRasterBand.AttributeTable
            ' rowCount sets both the renderer's class count and the last row ID the loop reads.
            rowCount = pTable.RowCount(Nothing)

            ' Get column index for the value field
            valueField = "Value"
            classNum = pTable.FindField(valueField)

            'Set class count
            Const classCount As Integer = 12
            ' Slots 0–10 are filled; slot 0 is a default RgbColor with transparency 0, and the
            ' loop draws colours from slot 1 upward.
            Dim oColors(classCount - 1) As esriDisplay.IColor
            oColors(0) = New esriDisplay.RgbColor
            oColors(0).Transparency = 0
            oColors(1) = New esriDisplay.RgbColor
            oColors(1).RGB = RGB(8, 8, 255)
            oColors(2) = New esriDisplay.RgbColor
            oColors(2).RGB = RGB(59, 157, 255)
            oColors(3) = New esriDisplay.RgbColor
            oColors(3).RGB = RGB(33, 229, 255)
            oColors(4) = New esriDisplay.RgbColor
            oColors(4).RGB = RGB(112, 255, 210)
            oColors(5) = New esriDisplay.RgbColor
            oColors(5).RGB = RGB(182, 255, 143)
            oColors(6) = New esriDisplay.RgbColor
            oColors(6).RGB = RGB(231, 255, 74)
            oColors(7) = New esriDisplay.RgbColor
            oColors(7).RGB = RGB(255, 234, 0)
            oColors(8) = New esriDisplay.RgbColor
            oColors(8).RGB = RGB(255, 166, 0)
            oColors(9) = New esriDisplay.RgbColor
            oColors(9).RGB = RGB(255, 102, 0)
            oColors(10) = New esriDisplay.RgbColor
            oColors(10).RGB = RGB(255, 0, 0)

            ' Create a new raster unique value renderer
            Dim pRasterRenderer As esriCarto.IRasterRenderer
            Dim pRasterUniqueValueRenderer As esriCarto.IRasterUniqueValueRenderer
            pRasterUniqueValueRenderer = New esriCarto.RasterUniqueValueRenderer
            pRasterRenderer = pRasterUniqueValueRenderer
            ' Set raster and update
            ' This will set the classes based on the raster data source and 
            ' will clear any existing classes
            pRasterRenderer.Raster = pRaster
            pRasterRenderer.Update()

            ' set the class count
            pRasterUniqueValueRenderer.ClassCount(0) = rowCount

            ' Set the field value used for value lookup; the other valid value is "Count"
            pRasterUniqueValueRenderer.Field = valueField

            ' Create the appropriate number of classes in the renderer
            Dim pRowValue As esriGeodatabase.IRow

            ' Rows are fetched by object ID 2 to rowCount and ID n fills class n−1, so the row
            ' with ID 1 gets no class here. Labels are class positions, not cell values: with
            ' rowCount 11, classes 1–10 are labelled "1 - Low", "2", … "10 - High" and coloured
            ' oColors(1) blue through oColors(10) red.
            For rowIndex = 2 To rowCount
                'get value at this row
                pRowValue = pTable.GetRow(rowIndex)
                cellValue = pRowValue.Value(classNum)

                'Add a new class with the value from the attribute table

                pRasterUniqueValueRenderer.AddValue(0, rowIndex - 1, cellValue)
                pRasterUniqueValueRenderer.Label(0, rowIndex - 1) = rowIndex - 1
                ' With rowCount 2 the single class gets both suffixes, giving "1 - Low - High".
                If rowIndex = 2 Then pRasterUniqueValueRenderer.Label(0, rowIndex - 1) = pRasterUniqueValueRenderer.Label(0, rowIndex - 1) & " - Low"
                If rowIndex = rowCount Then pRasterUniqueValueRenderer.Label(0, rowIndex - 1) = pRasterUniqueValueRenderer.Label(0, rowIndex - 1) & " - High"

                pFillSymbol = New esriDisplay.SimpleFillSymbol
                ' Set the color for the symbol equal to a color you define
                pFillSymbol.Color = oColors(rowIndex - 1)
                pRasterUniqueValueRenderer.Symbol(0, rowIndex - 1) = pFillSymbol

            Next rowIndex

            pRasterRenderer.Update()
            pRLayer.Renderer = pRasterUniqueValueRenderer
            pRLayer = Nothing
            pRasterUniqueValueRenderer = Nothing
            pRasterRenderer = Nothing
            pFillSymbol = Nothing
            pRaster = Nothing
            pRLayer = Nothing
            pRasterBand = Nothing
            pRasterBandCol = Nothing
            pTable = Nothing
            pRowValue = Nothing
        Catch ex As Exception
            MsgBox("Exception " & ex.ToString)
        End Try

    End Sub
    ''' <summary>
    ''' Clears what a previous MapValTrans run put on the page. It reads pSVMap's layer at index 0
    ''' unconditionally, so the map must hold at least one layer, and it has no Try block, so any
    ''' failure stops the whole MapValTrans run.
    ''' </summary>
    Public Sub removePrev()

        Dim pDoc As esriArcMapUI.IMxDocument = m_application.Document
        Dim pActiveView As esriCarto.IActiveView
        Dim pGraphicsCont As esriCarto.IGraphicsContainer


        Dim pPagelayout As esriCarto.IPageLayout
        pPagelayout = pDoc.PageLayout
        pActiveView = pPagelayout

        'Change the PageLayout focusmap to the correct
        'group map if it is not as this affects how the 
        'frame size will be sorted later

        'Check for existing layers in map
        Dim ResultLayer As String
        pActiveView.FocusMap = pSVMap
        ResultLayer = pSVMap.Layer(0).Name

        ' Only a top layer named as one of the twelve value types is deleted; any other layer at
        ' index 0 is left in place.
        If ResultLayer = "Aesthetic" _
        Or ResultLayer = "Biodiversity" _
        Or ResultLayer = "Cultural" _
        Or ResultLayer = "Economic" _
        Or ResultLayer = "Future" _
        Or ResultLayer = "Historic" _
        Or ResultLayer = "Intrinsic" _
        Or ResultLayer = "Learning" _
        Or ResultLayer = "Life_Sustaining" _
        Or ResultLayer = "Recreation" _
        Or ResultLayer = "Spiritual" _
        Or ResultLayer = "Therapeutic" Then

            Dim pRsLyr As esriCarto.IRasterLayer
            pRsLyr = pSVMap.Layer(0)
            pSVMap.DeleteLayer(pRsLyr)

        End If

        'Remove gaph, legend, and text
        pGraphicsCont = pPagelayout
        ' Titles and legend lie outside the sweep envelope below (titles at y 13 and 13.8, legend
        ' at x 5.4–6.9), so they are deleted through their stored references, which are then
        ' cleared so a repeated call skips them.
        If pTVTElement IsNot Nothing Then
            pGraphicsCont.DeleteElement(pTVTElement)
            pTVTElement = Nothing
        End If
        If pTSGElement IsNot Nothing Then
            pGraphicsCont.DeleteElement(pTSGElement)
            pTSGElement = Nothing
        End If
        If pLegendElement IsNot Nothing Then
            pGraphicsCont.DeleteElement(pLegendElement)
            pLegendElement = Nothing
        End If

        Dim pEnv As esriGeometry.IEnvelope
        Dim pEnumElement As esriCarto.IEnumElement

        ' Covers x 8–20, y 2.5–12.9, enclosing every graph element OpenGraph places (x 8.3–19.5, y
        ' 2.6–12.7); any other element found in this area is deleted too.
        pEnv = New esriGeometry.Envelope
        pEnv.XMin = 8.0
        pEnv.YMin = 2.5
        pEnv.XMax = 20.0
        pEnv.YMax = 12.9

        pEnumElement = Nothing
        pEnumElement = pGraphicsCont.LocateElementsByEnvelope(pEnv)

        If Not pEnumElement Is Nothing Then

            Dim pElement As esriCarto.IElement = pEnumElement.Next

            Do Until pElement Is Nothing
                pGraphicsCont.DeleteElement(pElement)
                pElement = pEnumElement.Next
            Loop

        End If

        'Remove data graphs
        Dim pDataGraphCol As esriCartoUI.IDataGraphCollection
        pDataGraphCol = pDoc
        ' The graph elements are already off the page; this also empties the document's data graph
        ' collection that OpenGraph adds to.
        pDataGraphCol.RemoveAllDataGraphs()


    End Sub

    ''' <summary>
    ''' Adds a legend titled "Value Index" in a 1.5 by 4 unit frame at (5.4, 0.8)–(6.9, 4.8), left
    ''' of the graph grid, after removing the map frame's border. The element is kept in
    ''' pLegendElement so removePrev can delete it, and formLeg then styles the legend it finds
    ''' among the focus map's surrounds.
    ''' </summary>
    Private Sub AddLegend()

        ' Access PageLayout graphics container.
        Dim pPageLayout As esriCarto.IPageLayout = pDoc.PageLayout
        Dim pActiveView As esriCarto.IActiveView = pPageLayout
        Dim pGraphicsContainer As esriCarto.IGraphicsContainer = pPageLayout

        ' Find the Map frame. (black border)
        Dim pMapFrame As esriCarto.IMapFrame = CType(pGraphicsContainer.FindFrame(pDoc.FocusMap), esriCarto.IMapFrame)

        ' Element for border
        pMapFrame.Border = Nothing


        ' Create legend
        Dim pLegendUID As New esriSystem.UID
        pLegendUID.Value = "esriCarto.Legend"
        Dim pMapSurround As esriCarto.IMapSurround = New esriCarto.Legend
        Dim pLegend As esriCarto.ILegend = CType(pMapSurround, esriCarto.ILegend)
        pLegend.Title = "Value Index"
        Dim pSurroundFrame As esriCarto.IMapSurroundFrame = pMapFrame.CreateSurroundFrame(pLegendUID, pMapSurround)
        Dim pSurroundFrameElement As esriCarto.IFrameElement = pSurroundFrame

        pLegendElement = CType(pSurroundFrameElement, esriCarto.IElement)
        ' Create an envelope; then set the legend's extents
        'to be equal to these extents.
        Dim pEnvelope As esriGeometry.IEnvelope
        pEnvelope = New esriGeometry.Envelope
        pEnvelope.PutCoords(5.4, 0.8, 6.9, 4.8)
        pLegendElement.Geometry = pEnvelope
        pLegendElement.Activate(pActiveView.ScreenDisplay)
        pGraphicsContainer.AddElement(pLegendElement, 0)
        formLeg()

    End Sub
    ''' <summary>
    ''' Gives the first legend among the focus map's surrounds fixed gaps and 14 pt bold Courier New
    ''' labels, drops items whose layer name equals Hillshade and hides layer names and headings on
    ''' the rest. Expects such a legend to exist on the focus map.
    ''' </summary>
    Public Sub formLeg()
        ' Find Legend from Map Surround
        Dim i As Long
        Dim pStdFont As stdole.StdFont = New stdole.StdFont
        With pStdFont
            .Name = "Courier New"
            .Size = 14
            .Bold = True
        End With
        Dim pLegendFormatExist As esriCarto.LegendFormat = New esriCarto.LegendFormat
        pLegendFormatExist.HeadingGap = 17
        pLegendFormatExist.VerticalItemGap = 15
        Dim pLegendExist As esriCarto.ILegend
        pLegendExist = Nothing
        For i = 0 To pDoc.FocusMap.MapSurroundCount - 1
            If TypeOf pDoc.FocusMap.MapSurround(i) Is esriCarto.ILegend Then
                pLegendExist = pDoc.FocusMap.MapSurround(i)
                Exit For
            End If
        Next

        Dim pLegendItem As esriCarto.ILegendItem = Nothing

        Dim pTextSymb As esriDisplay.ITextSymbol

        pLegendExist.Format = pLegendFormatExist

        ' Walks items from last to first so RemoveItem(i) only shifts items already visited; a
        ' forward loop would skip the item after each removal.
        For i = pLegendExist.ItemCount - 1 To 0 Step -1
            pTextSymb = pLegendExist.Item(i).LegendClassFormat.LabelSymbol
            pTextSymb.Font = pStdFont
            pLegendExist.Item(i).LegendClassFormat.LabelSymbol = pTextSymb
            If pLegendExist.Item(i).Layer.Name = Hillshade Then
                pLegendExist.RemoveItem(i)
            Else
                pLegendItem = pLegendExist.Item(i)
                pLegendItem.ShowLayerName = False
                pLegendItem.ShowHeading = False
            End If

        Next i
        pLegendExist.Refresh()

    End Sub

    ''' <summary>
    ''' Saves the document as HomeDir/&lt;subgroup&gt;_&lt;value type&gt;, with the subgroup taken
    ''' from field 1 of the Subgroup row with object ID 1 and the value type from vtText; e.g.
    ''' subgroup "Hikers" with "Aesthetic" gives HomeDir/Hikers_Aesthetic.
    ''' </summary>
    Public Sub saveMXD()

        Dim tempString As String
        Dim pTable As esriGeodatabase.ITable = pGDBWorkspace.OpenTable("Subgroup")
        Dim pRow As esriGeodatabase.IRow = pTable.GetRow(1)
        tempString = HomeDir & "/" & pRow.Value(1) & "_" & vtText
        ' False saves the open document under the new path rather than writing a copy.
        m_application.SaveAsDocument(tempString, False)

    End Sub

End Class
