Imports System.Windows.Forms
Imports ESRI.ArcGIS.DataManagementTools
Imports ESRI.ArcGIS.Framework
Imports ESRI.ArcGIS.ArcMapUI
Imports ESRI.ArcGIS.Carto
Imports ESRI.ArcGIS.Geodatabase
Imports ESRI.ArcGIS.Geometry
Imports ESRI.ArcGIS.Geoprocessor
Imports ESRI.ArcGIS.esriSystem
Imports ESRI.ArcGIS.DataSourcesGDB
Imports ESRI.ArcGIS.DataSourcesRaster
Imports ESRI.ArcGIS.Display
''' <summary>
''' Project setup dialog. Init must be called before showing it. On OK it adds the titles, the main
''' map layers and the locator inset to the page layout, in that order.
''' </summary>
Public Class ProjSetupDialog
    Private m_pApplication As IApplication
    Private pDoc As IMxDocument
    Friend WithEvents ToolTip1 As System.Windows.Forms.ToolTip

    Private Sub OK_Button_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles OK_Button.Click
        ' AddLocDataFrame reads pGDBWorkspace, which AddGeodatabase reopens from HomeDir. It also
        ' leaves the page layout as the active view, so it must run last.
        AddText()
        AddGeodatabase()
        AddLocDataFrame()
        Me.DialogResult = System.Windows.Forms.DialogResult.OK
        Me.Close()
    End Sub

    Private Sub Cancel_Button_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Cancel_Button.Click
        Me.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.Close()
    End Sub

    ' Initialize the form.
    Public Function Init(ByVal pApplication As IApplication) As Boolean
        m_pApplication = pApplication
        pDoc = m_pApplication.Document

        'tooltips
        Me.ToolTip1 = New System.Windows.Forms.ToolTip()
        ToolTip1.SetToolTip(tb_HomeDir, "Navigate to the directory where your files are located.")
        ToolTip1.SetToolTip(tb_forest_Nm, "Enter the name of the forest where your data lies.")
        ToolTip1.SetToolTip(cb_SA_FC, "Navigate to the study area polygon.")
        ToolTip1.SetToolTip(tb_SA_Name, "Enter a name for the study area.")
        ToolTip1.SetToolTip(cb_hillshade, "Navigate to the hillshade image.")
        ToolTip1.SetToolTip(tb_hillshade_name, "Enter a name for the hillshade.")
        ToolTip1.SetToolTip(cb_locBnd, "Navigate to the polygon to be used for the locator map.")
        ToolTip1.SetToolTip(tb_LocBnd_Name, "Enter a name for the polygon to be used for the locator map.")

        'default layer names
        cb_SA_FC.Text = "Study_Area"
        cb_hillshade.Text = "Hillshade"
        cb_locBnd.Text = "State"

        Return True
    End Function

    ''' <summary>
    ''' Adds the forest title and the locator label as page-layout text. Both use one shared font
    ''' object whose size is changed between them.
    ''' </summary>
    Public Sub AddText()
        'add forest name in text element on map
        Dim pTextElement As ITextElement
        Dim pElement As IElement
        Dim pElement2 As IElement

        'Create a new TextSymbol and set color and font face
        Dim txtSymbol As IFormattedTextSymbol = New TextSymbolClass
        Dim color As IColor = New RgbColor
        color.RGB = RGB(0, 0, 0)
        'Font is optional because the default system font is used if not specified
        Dim stdFont As stdole.IFontDisp = New stdole.StdFont
        stdFont.Name = "Courier New"
        stdFont.Size = 28
        stdFont.Bold = True

        'Set the map text location with point
        Dim pPoint As IPoint = New ESRI.ArcGIS.Geometry.Point
        txtSymbol.Font = stdFont
        txtSymbol.Color = color
        txtSymbol.HorizontalAlignment = esriTextHorizontalAlignment.esriTHACenter
        ' Page coordinates in inches. With center alignment the title is centered on X = 10, the
        ' middle of the 20 inch page set in AddLocDataFrame.
        pPoint.X = 10
        pPoint.Y = 14.5

        'Create the text element
        pTextElement = New TextElement
        pTextElement.Symbol = txtSymbol
        pTextElement.Text = tb_forest_Nm.Text
        pElement = pTextElement

        'Apply Geometry and generate text
        pElement.Geometry = pPoint

        'add locator label
        stdFont.Size = 18
        pPoint = New ESRI.ArcGIS.Geometry.Point
        txtSymbol = New TextSymbol
        txtSymbol.Font = stdFont
        txtSymbol.Color = color
        ' This sits just above the locator frame, whose top edge is at Y = 2.87 and which spans X
        ' 0.6 to 3.3.
        pPoint.X = 1.9
        pPoint.Y = 3.15

        'Create the text element
        pTextElement = New TextElement
        pTextElement.Symbol = txtSymbol
        pTextElement.Text = tb_LocBnd_Name.Text
        pElement2 = pTextElement

        'Apply Geometry and generate text
        pElement2.Geometry = pPoint

        'add the text to the page layout and repaint
        Dim pLayOut As IPageLayout = pDoc.PageLayout
        Dim pGraphicsContainer As IGraphicsContainer = CType(pLayOut, IGraphicsContainer)
        pGraphicsContainer.AddElement(pElement, 3)
        pGraphicsContainer.AddElement(pElement2, 3)

        'Refresh The View Only Changes Actually Performed In ArcMap
        pDoc.UpdateContents()
        pDoc.ActiveView.Refresh()
    End Sub

    ''' <summary>
    ''' Sets up the focus map with the hillshade and the study area, then positions its frame and
    ''' adds a scale bar and north arrow.
    ''' </summary>
    Public Sub AddGeodatabase()
        'create project-wide geodatabase
        Try
            pSVMap = pDoc.FocusMap
            pSVMap.Name = "Social Value Mapping"
            ' The scale is 1:3,000,000 for the main map.
            pSVMap.MapScale = 3000000.0

            'create variable to hold file path
            Dim ValuesDB As String = HomeDir & "\Data\Eco_Soc_Values.gdb"

            'add study area, location boundary, county boundaries, and hillshade layer to geodatabase
            'set up a propsetset object
            Dim pPropSet1 As IPropertySet = New PropertySet
            pPropSet1.SetProperty("DATABASE", ValuesDB)

            Dim pWorkspaceFactory As IWorkspaceFactory = New FileGDBWorkspaceFactory
            pGDBWorkspace = pWorkspaceFactory.Open(pPropSet1, 0)

            'hillshade
            Dim rwsEx As IRasterWorkspaceEx
            'cast the geodatabase workspace as a raster workspace
            rwsEx = CType(pGDBWorkspace, IRasterWorkspaceEx)
            'open a raster from the workspace
            Dim rDataset As IRasterDataset
            ' The combo text is used as the exact dataset name, so a typed name works without
            ' browsing.
            rDataset = rwsEx.OpenRasterDataset(cb_hillshade.Text)
            'set the new layer for this raster and name the layer
            Dim rLayer As IRasterLayer
            rLayer = New RasterLayer
            rLayer.CreateFromDataset(rDataset)
            rLayer.Name = tb_hillshade_name.Text
            Hillshade = tb_hillshade_name.Text
            pSVMap.AddLayer(rLayer)

            'study area
            'create the name for the study area feature class in Folder
            SAFCName = cb_SA_FC.Text
            Dim pSAfeatCls As IFeatureClass = pGDBWorkspace.OpenFeatureClass(SAFCName)
            Dim pSAfeatLayer As IFeatureLayer = New FeatureLayer
            SAName = tb_SA_Name.Text
            pSAfeatLayer.FeatureClass = pSAfeatCls
            pSAfeatLayer.Name = SAName
            'change hollow fill to dark red
            Dim PolyColor As ESRI.ArcGIS.Display.IColor = New ESRI.ArcGIS.Display.RGBColor
            Dim polyFillSymbol As ISimpleFillSymbol = New SimpleFillSymbol
            Dim polyLineProps As ILineProperties = New CartographicLineSymbol
            Dim polyLineSymbol As ILineSymbol
            PolyColor.RGB = RGB(170, 25, 0)
            Dim pSAfeaturelayer As IGeoFeatureLayer = CType(pSAfeatLayer, IGeoFeatureLayer)
            ' This relies on a new layer's default renderer being a simple renderer, otherwise the
            ' cast throws.
            Dim pSArenderer As ISimpleRenderer = CType(pSAfeaturelayer.Renderer, ISimpleRenderer)
            polyFillSymbol.Color = PolyColor
            polyLineSymbol = CType(polyLineProps, ILineSymbol)
            polyLineSymbol.Color = polyFillSymbol.Color
            polyLineSymbol.Width = 3
            polyFillSymbol.Outline = polyLineSymbol
            ' Hollow style draws only the outline, so the fill color shows only through the
            ' outline color copied from it.
            polyFillSymbol.Style = esriSimpleFillStyle.esriSFSHollow
            pSArenderer.Symbol = polyFillSymbol
            pSVMap.AddLayer(pSAfeaturelayer)

            'set up extent
            Dim pEnv As IEnvelope = New Envelope
            Dim pGeo As ESRI.ArcGIS.Geometry.IGeometry
            ' Main map frame is 6.4 by 8.01 inches, from Y 5.11 up to 13.12, just under the title
            ' at 14.5.
            pEnv.XMin = 0.6
            pEnv.YMin = 5.11
            pEnv.XMax = 7
            pEnv.YMax = 13.12
            pGeo = pEnv
            Dim pGraphicsContainer As IGraphicsContainer = pDoc.PageLayout
            Dim pMapFrame As IMapFrame
            Dim pElem As IElement
            pMapFrame = pGraphicsContainer.FindFrame(pDoc.FocusMap)
            pMapFrame.Border = Nothing
            pElem = pGraphicsContainer.FindFrame(pDoc.FocusMap)
            pElem.Geometry = pGeo

            'add scale bar
            AddScalebar(CType(pMapFrame, IElement))

            'add north arrow
            AddNorthArrow(CType(pMapFrame, IElement))

            'Refresh The View Only Changes Actually Performed In ArcMap
            pDoc.UpdateContents()
            pDoc.ActiveView.Refresh()
        Catch ex As Exception
            MsgBox(ex.ToString)
        End Try
    End Sub

    ''' <summary>
    ''' Builds the locator inset from the boundary class, zoomed to the boundaries that touch the
    ''' study area, then sets the page size and orientation.
    ''' </summary>
    Public Sub AddLocDataFrame()
        'add locator map drop-down to figure out where study area is
        'add new map frame from study area polygon extent
        Dim qextent As IEnvelope
        Dim pFeatCursor As IFeatureCursor
        Dim pFeature As IFeature
        Dim pFeatCursor1 As IFeatureCursor
        Dim pFeature1 As IFeature
        Dim pFeatcls As IFeatureClass
        Dim pfeatureLayer As IFeatureLayer
        'based on query and return cursor
        Dim pQFilter As IQueryFilter
        Dim pFeatcls1 As IFeatureClass
        ' Only the first study area feature seeds qextent. An empty class leaves pFeature Nothing,
        ' so this line throws, and with no handler here OK_Button_Click exits before DialogResult
        ' is set.
        pFeatcls1 = pGDBWorkspace.OpenFeatureClass(cb_SA_FC.Text)
        pQFilter = New QueryFilter
        pFeatCursor = pFeatcls1.Search(pQFilter, False)
        pFeature = pFeatCursor.NextFeature
        qextent = pFeature.Extent
        pDoc = CType(m_pApplication.Document, IMxDocument)
        Dim pView As IActiveView = pDoc.ActiveView
        'find the maps collection of active document
        Dim pMaps As IMaps = pDoc.Maps
        Dim pLocMap As IMap
        pLocMap = pMaps.Create()
        pLocMap.Name = "Locator Map"
        pMaps.Add(pLocMap)
        Dim pContentsView As IContentsView = pDoc.CurrentContentsView
        pContentsView.Refresh(pDoc)
        Dim pMapFrame As IMapFrame
        Dim pEnv As IEnvelope
        Dim pGeo As ESRI.ArcGIS.Geometry.IGeometry
        Dim pElem As IElement
        pMapFrame = New MapFrame
        pEnv = New Envelope
        pMapFrame.Map = pLocMap
        ' Locator frame is 2.7 by 2.47 inches in the lower left of the page, below the scale bar.
        pEnv.XMin = 0.6
        pEnv.YMin = 0.4
        pEnv.XMax = 3.3
        pEnv.YMax = 2.87
        pElem = pMapFrame
        pGeo = pEnv
        pElem.Geometry = pGeo

        pMapFrame.Border = Nothing
        'adds the locator map frame to page
        pDoc.ActiveView = pLocMap
        Dim pGraphicsContainer As IGraphicsContainer = pDoc.PageLayout
        pGraphicsContainer.AddElement(pElem, 2)
        pView.Refresh()

        Dim State_Boundary As IFeatureClass = pGDBWorkspace.OpenFeatureClass(cb_locBnd.Text)
        'Determine the total extent of the locator map based on the extents of the polygon features
        Dim cntyExtent As IEnvelope = Nothing
        'loops through features and adds find and counties
        Do Until pFeature Is Nothing
            qextent.Union(pFeature.Extent)

            'finds each county that intersects with the forest
            Dim pSpatialFilterClass As ISpatialFilter = New SpatialFilter
            pSpatialFilterClass.Geometry = pFeature.Shape
            pSpatialFilterClass.SpatialRel = esriSpatialRelEnum.esriSpatialRelIntersects
            'replaces the county feature class with a query based class
            pFeatCursor1 = State_Boundary.Search(pSpatialFilterClass, True)
            pFeature1 = pFeatCursor1.NextFeature
            ' cntyExtent starts at the first boundary found and grows over the boundaries that
            ' intersect any study area feature. A feature that no boundary intersects adds nothing.
            If cntyExtent Is Nothing AndAlso pFeature1 IsNot Nothing Then cntyExtent = pFeature1.Extent
            Do Until pFeature1 Is Nothing
                cntyExtent.Union(pFeature1.Extent)
                pFeature1 = pFeatCursor1.NextFeature
            Loop
            If System.Runtime.InteropServices.Marshal.IsComObject(pFeatCursor1) Then System.Runtime.InteropServices.Marshal.ReleaseComObject(pFeatCursor1)
            pFeature = pFeatCursor.NextFeature
        Loop
        If System.Runtime.InteropServices.Marshal.IsComObject(pFeatCursor) Then System.Runtime.InteropServices.Marshal.ReleaseComObject(pFeatCursor)

        'create the feature layer based on the locator boundary feature class
        pfeatureLayer = New FeatureLayer
        pfeatureLayer.FeatureClass = State_Boundary
        pfeatureLayer.Name = tb_LocBnd_Name.Text
        Dim PolyColor As ESRI.ArcGIS.Display.IColor = New ESRI.ArcGIS.Display.RGBColor
        Dim polyFillSymbol As ISimpleFillSymbol = New SimpleFillSymbol
        Dim polyLineProps As ILineProperties = New CartographicLineSymbol
        Dim polyLineSymbol As ILineSymbol
        PolyColor.RGB = RGB(0, 45, 0)
        Dim pGeoFeatLayer As IGeoFeatureLayer = CType(pfeatureLayer, IGeoFeatureLayer)
        Dim psimpRender As ISimpleRenderer = CType(pGeoFeatLayer.Renderer, ISimpleRenderer)
        polyFillSymbol.Color = PolyColor
        polyLineSymbol = CType(polyLineProps, ILineSymbol)
        polyLineSymbol.Color = polyFillSymbol.Color
        polyLineSymbol.Width = 1
        polyFillSymbol.Outline = polyLineSymbol
        polyFillSymbol.Style = esriSimpleFillStyle.esriSFSHollow

        psimpRender.Symbol = polyFillSymbol
        pLocMap.AddLayer(pGeoFeatLayer)

        'create the feature layer based on the study area feature class
        pFeatcls = pGDBWorkspace.OpenFeatureClass(cb_SA_FC.Text)
        pfeatureLayer = New FeatureLayer
        pfeatureLayer.FeatureClass = pFeatcls
        pfeatureLayer.Name = "Study Area"
        PolyColor = New ESRI.ArcGIS.Display.RGBColor
        polyFillSymbol = New SimpleFillSymbol
        polyLineProps = New CartographicLineSymbol
        PolyColor.RGB = RGB(135, 45, 0)
        pGeoFeatLayer = CType(pfeatureLayer, IGeoFeatureLayer)
        psimpRender = CType(pGeoFeatLayer.Renderer, ISimpleRenderer)
        polyFillSymbol.Color = PolyColor
        polyLineSymbol = CType(polyLineProps, ILineSymbol)
        polyLineSymbol.Color = polyFillSymbol.Color
        polyLineSymbol.Width = 2
        polyFillSymbol.Outline = polyLineSymbol
        polyFillSymbol.Style = esriSimpleFillStyle.esriSFSHollow
        psimpRender.Symbol = polyFillSymbol
        'add to the locator map focus map for focus of locator map
        ' With no boundary touching the study area, the locator shows the study area's extent.
        If cntyExtent Is Nothing Then cntyExtent = qextent
        cntyExtent.Expand(50000, 50000, False)

        ' This sets the locator map's extent only because ActiveView is still pLocMap. It must
        ' stay before the switch back to the page layout.
        pDoc.ActiveView.Extent = cntyExtent
        pLocMap.AddLayer(pGeoFeatLayer)

        'Set paper to horizontal
        Dim pLayOut As IPageLayout = pDoc.PageLayout
        Dim pAv As IActiveView = CType(pLayOut, IActiveView)
        pLayOut.Page.Orientation = 2
        'width inches, height inches
        pLayOut.Page.PutCustomSize(20, 15)
        'switches to page layout if not already
        If pDoc.ActiveView IsNot pDoc.PageLayout Then
            pDoc.ActiveView = pAv
            pAv.Refresh()
        End If

        'Refresh The View Only Changes Actually Performed In ArcMap
        pDoc.UpdateContents()
        pDoc.ActiveView.Refresh()
    End Sub

    'Add scale bar
    Private Sub AddScalebar(ByVal pElement As IElement)

        Dim pPageLayout As IPageLayout = pDoc.PageLayout

        ' Create a new UID object and set its value to that of the AlternatingScaleBar,
        ' then use the UID to add a new instance of the scale bar to the page.
        Dim gcUID As UID = New UID
        Dim pGraphicsContainer As IGraphicsContainer = pPageLayout
        Dim pActiveView As IActiveView = CType(pPageLayout, IActiveView)
        Dim pMapFrame As IMapFrame = CType(pElement, IMapFrame)
        gcUID.Value = "esriCarto.AlternatingScaleBar"
        Dim pMapSurround As IMapSurround = New AlternatingScaleBar
        Dim pMapSurroundFrame As IMapSurroundFrame = pMapFrame.CreateSurroundFrame(gcUID, pMapSurround)

        ' Set the scale bar size and position
        Dim pElement2 As IElement = pMapSurroundFrame
        Dim pEnv As IEnvelope = New Envelope
        ' The 3.92 by 0.57 inch bar lies between the locator frame top (2.87) and the main frame
        ' bottom (5.11).
        pEnv.PutCoords(0.4, 3.8, 4.32, 4.37)
        pElement2.Geometry = pEnv
        pElement2.Activate(pActiveView.ScreenDisplay)
        pGraphicsContainer.AddElement(pElement2, 0)

    End Sub

    'Add North Arrow
    Private Sub AddNorthArrow(ByVal pElement As IElement)

        Dim pPageLayout As IPageLayout = pDoc.PageLayout

        ' Create a new UID object and set its value to that of the MarkerNorthArrow,
        ' then use the UID to add a new instance of the north arrow to the page.
        Dim gcUID As UID = New UID
        Dim pGraphicsContainer As IGraphicsContainer = pPageLayout
        Dim pActiveView As IActiveView = CType(pPageLayout, IActiveView)
        Dim pMapFrame As IMapFrame = CType(pElement, IMapFrame)
        gcUID.Value = "esriCarto.MarkerNorthArrow"
        Dim pMapSurround As IMapSurround = New MarkerNorthArrow
        Dim pMapSurroundFrame As IMapSurroundFrame = pMapFrame.CreateSurroundFrame(gcUID, pMapSurround)

        ' Change the north arrow symbol and sizing
        Dim pElement2 As IElement = pMapSurroundFrame
        Dim pEnv As IEnvelope = New Envelope
        ' The 1.36 by 1.4 inch arrow sits right of the locator frame, which ends at X = 3.3.
        pEnv.PutCoords(3.6, 1.44, 4.96, 2.84)
        pElement2.Geometry = pEnv
        Dim pMarkerNorthArrow As IMarkerNorthArrow = pMapSurround
        ' The cast assumes the default marker is a character marker. 44 is a glyph index in that
        ' marker's own font, so the drawn arrow depends on the font.
        Dim pCharMarkerSym As ICharacterMarkerSymbol = pMarkerNorthArrow.MarkerSymbol
        pCharMarkerSym.CharacterIndex = 44
        pMarkerNorthArrow.MarkerSymbol = pCharMarkerSym
        pElement2.Activate(pActiveView.ScreenDisplay)
        pGraphicsContainer.AddElement(pElement2, 0)

    End Sub

    Private Sub pb_GeoDB_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        'select file geodatabase for project
        Dim gdbDlg As New OpenFileDialog
        Dim pFileDialog As New FolderBrowserDialog
        pFileDialog.SelectedPath = HomeDir

    End Sub

    Private Sub PictureBox1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles PictureBox1.Click
        'select folder for project
        Dim pFileDialog As New FolderBrowserDialog
        If pFileDialog.ShowDialog() = DialogResult.OK Then
            tb_HomeDir.Text = pFileDialog.SelectedPath
            'to use later in the code, for simplicity
            HomeDir = tb_HomeDir.Text

            'create variable to hold file path
            Dim ValuesGDB As String = HomeDir & "\Data\Eco_Soc_Values.gdb"

            'add study area, location boundary, county boundaries, and hillshade layer to geodatabase
            'set up a propsetset object
            Dim pPropSet As IPropertySet = New ESRI.ArcGIS.esriSystem.PropertySet
            pPropSet.SetProperty("DATABASE", ValuesGDB)

            Dim pworkspacefactory As IWorkspaceFactory = New FileGDBWorkspaceFactory
            ' This throws if HomeDir has no Data\Eco_Soc_Values.gdb. There is no handler in this
            ' method.
            pGDBWorkspace = pworkspacefactory.Open(pPropSet, 0)

            'add feature classes and hillshade image to combo boxes on dialog
            Dim pDataSet, pDataSet2 As IDataset
            pDataSet = pGDBWorkspace
            Dim pEnumDS As IEnumDataset
            pEnumDS = pDataSet.Subsets
            pDataSet2 = pEnumDS.Next
            ' The lists are emptied first, so they hold only the datasets of the folder picked last.
            cb_SA_FC.Items.Clear()
            cb_locBnd.Items.Clear()
            cb_hillshade.Items.Clear()
            Do Until pDataSet2 Is Nothing
                ' Categories are compared as exact strings. Feature classes go into both the study
                ' area and the locator lists, and datasets of any other category are skipped.
                If pDataSet2.Category = "File Geodatabase Feature Class" Then
                    cb_SA_FC.Items.Add(pDataSet2.Name)
                    cb_locBnd.Items.Add(pDataSet2.Name)
                ElseIf pDataSet2.Category = "Fgdb Raster Dataset" Then
                    cb_hillshade.Items.Add(pDataSet2.Name)
                End If
                pDataSet2 = pEnumDS.Next
            Loop

        End If

    End Sub

End Class
