Imports ESRI.ArcGIS.ArcMapUI
Imports ESRI.ArcGIS.Carto
Imports ESRI.ArcGIS.SpatialAnalystTools
Imports ESRI.ArcGIS.Geodatabase
Imports ESRI.ArcGIS.esriSystem
Imports ESRI.ArcGIS.Geometry
Imports ESRI.ArcGIS.DataManagementTools
Imports ESRI.ArcGIS.AnalysisTools
Imports ESRI.ArcGIS.SpatialStatisticsTools
Imports ESRI.ArcGIS.Geoprocessor
Imports ESRI.ArcGIS.DataSourcesGDB

''' <summary>
''' Helpers that wrap geoprocessing tools and ArcObjects calls. Paths passed in are relative to
''' HomeDir and must start with a separator. Raster tools are masked to the SAFCName feature class
''' in Eco_Soc_Values.gdb. Named layers are removed from pSVMap after the tools run, and most
''' helpers return the tool messages or an error text.
''' </summary>
Public Class support
    'Data insertion/computation
    'Workspace, gdb functions
    'Createsfile gdbs
    Public Function CreateFGDB(ByVal fgdbName As String, ByVal gdbDir As String) As String
        'This function creates a new directory if necessary and a 
        'file geodatabase in there.  All layers and tables are inserted into
        'this gdb.  There is no need to add .gdb to end of the filename 
        Dim returnString As String = Nothing
        ' Returns Nothing on success, or a message when the geodatabase exists outside Scratch or
        ' creation fails.
        Try
            Dim pWSF As IWorkspaceFactory = New FileGDBWorkspaceFactory()
            'Check if directory and file exist
            If (System.IO.Directory.Exists(HomeDir & "\" & gdbDir & "\" & fgdbName) = True) Then
                'check if this is the scratch directory
                If gdbDir = "Scratch" Then
                    'If scratch.gdb exists delete it and recreate
                    Dim Fname As String = HomeDir & "\Scratch\scratch.gdb"
                    ' Opens scratch.gdb, then releases every COM reference and forces a
                    ' collection. This leaves no reference from this process holding the
                    ' geodatabase open when the Delete tool runs.
                    Dim pPropertySet As IPropertySet = Nothing
                    pPropertySet = New PropertySet
                    pPropertySet.SetProperty("DATABASE", Fname)
                    Dim pWorksp As IWorkspace
                    pWorksp = pWSF.Open(pPropertySet, 0)
                    If System.Runtime.InteropServices.Marshal.IsComObject(pWorksp) Then System.Runtime.InteropServices.Marshal.ReleaseComObject(pWorksp)
                    If System.Runtime.InteropServices.Marshal.IsComObject(pWSF) Then System.Runtime.InteropServices.Marshal.ReleaseComObject(pWSF)
                    If System.Runtime.InteropServices.Marshal.IsComObject(pPropertySet) Then System.Runtime.InteropServices.Marshal.ReleaseComObject(pPropertySet)
                    pPropertySet = Nothing
                    pWorksp = Nothing
                    pWSF = Nothing
                    System.GC.Collect()
                    System.GC.WaitForPendingFinalizers()
                    Dim gp As New ESRI.ArcGIS.Geoprocessor.Geoprocessor
                    Dim GetDelete As New ESRI.ArcGIS.DataManagementTools.Delete
                    GetDelete.in_data = HomeDir & "\" & gdbDir & "\" & fgdbName
                    ' If the Delete leaves the folder in place, nothing is recreated below and the
                    ' function still returns Nothing.
                    gp.Execute(GetDelete, Nothing)
                    Dim delMessages As String = gp.GetMessages(Nothing)
                    'test if scratch.gdb was removed then create new boundary scratch file gdb
                    If Not System.IO.Directory.Exists(HomeDir & "\Scratch\scratch.gdb") Then
                        Dim pWorkspaceFactory As IWorkspaceFactory = New FileGDBWorkspaceFactory()
                        ' Create File GDB workspace using IWorkspaceFactory.Create Method.
                        Dim pWorkspaceName As IWorkspaceName
                        ' Recreates the scratch geodatabase under HomeDir\gdbDir. A fresh, empty
                        ' scratch.gdb is in place before a run starts.
                        pWorkspaceName = pWorkspaceFactory.Create(HomeDir & "\" & gdbDir, fgdbName, Nothing, 0)
                        Dim pName As IName
                        pName = CType(pWorkspaceName, IName)
                        ' Open a Workspace.
                        Dim pWorkspace As IWorkspace
                        pWorkspace = CType(pName.Open(), IWorkspace)
                        If System.Runtime.InteropServices.Marshal.IsComObject(pWorkspace) Then System.Runtime.InteropServices.Marshal.ReleaseComObject(pWorkspace)
                        If System.Runtime.InteropServices.Marshal.IsComObject(pWorkspaceFactory) Then System.Runtime.InteropServices.Marshal.ReleaseComObject(pWorkspaceFactory)
                        If System.Runtime.InteropServices.Marshal.IsComObject(pWorkspaceName) Then System.Runtime.InteropServices.Marshal.ReleaseComObject(pWorkspaceName)
                        If System.Runtime.InteropServices.Marshal.IsComObject(pName) Then System.Runtime.InteropServices.Marshal.ReleaseComObject(pName)
                        pWorkspaceName = Nothing
                        pWorkspace = Nothing
                        pWorkspaceFactory = Nothing
                        pName = Nothing
                        System.GC.Collect()
                        System.GC.WaitForPendingFinalizers()
                    End If
                Else
                    ' Any existing geodatabase outside Scratch is never overwritten; the caller
                    ' gets this message and nothing is created.
                    returnString = "A " & fgdbName & " file exists.  Choose a different Public Use/Attitude combination."

                    Return returnString
                End If
            Else
                'create new filegeodatabase
                Dim pFGDBWSF As IWorkspaceFactory = New FileGDBWorkspaceFactory()
                Dim pFGDBWorkspaceName As IWorkspaceName
                pFGDBWorkspaceName = pFGDBWSF.Create(HomeDir & "\" & gdbDir, fgdbName, Nothing, 0)

                Dim pName As IName
                pName = CType(pFGDBWorkspaceName, IName)
                ' Open a Workspace.
                Dim pWorkspace As IWorkspace
                ' Opening the new workspace once confirms it is usable. The reference is released
                ' right away, and later calls open it again by path.
                pWorkspace = CType(pName.Open(), IWorkspace)
                If System.Runtime.InteropServices.Marshal.IsComObject(pWorkspace) Then System.Runtime.InteropServices.Marshal.ReleaseComObject(pWorkspace)
                If System.Runtime.InteropServices.Marshal.IsComObject(pFGDBWSF) Then System.Runtime.InteropServices.Marshal.ReleaseComObject(pFGDBWSF)
                If System.Runtime.InteropServices.Marshal.IsComObject(pFGDBWorkspaceName) Then System.Runtime.InteropServices.Marshal.ReleaseComObject(pFGDBWorkspaceName)
                If System.Runtime.InteropServices.Marshal.IsComObject(pName) Then System.Runtime.InteropServices.Marshal.ReleaseComObject(pName)

                pFGDBWorkspaceName = Nothing
                pWorkspace = Nothing
                pFGDBWSF = Nothing
                pName = Nothing
                System.GC.Collect()
                System.GC.WaitForPendingFinalizers()
            End If
        Catch ex As Exception
            ' The full exception text is returned rather than thrown.
            returnString = "Error creating FGDB " & ex.ToString
        End Try
        Return returnString
    End Function
    Public Sub writeValToTbl(ByVal val As String, _
                            ByVal tableNm As String, _
                            ByVal fieldName As String)

        'Params:
        'val = value to be used to update
        'tableNM - workspace and table to update
        'fieldName - field name where value gets placed
        ' Writes val into fieldName of only the first row the cursor returns, in a table inside
        ' Data\Eco_Soc_Values.gdb. An empty table or a missing field leaves the table unchanged,
        ' ends the edit session without saving and throws to the caller.
        Dim msWorkspace As IFeatureWorkspace = Nothing
        Dim pTable As ITable = Nothing
        Dim theField As Integer = 0
        Dim pQueryFilt As IQueryFilter = Nothing
        Dim pRowToModify As IRow = Nothing
        Dim pve As IWorkspaceEdit = Nothing
        Dim _UpdateCursor As ICursor = Nothing
        Try
            pQueryFilt = New QueryFilter
            msWorkspace = openFGDB("/Data/Eco_Soc_Values.gdb")
            ' Start the editing session and the operation
            Dim edited As Boolean = False

            pve = msWorkspace

            ' True starts the edit session with undo/redo enabled.
            pve.StartEditing(True)

            pve.StartEditOperation()

            pTable = msWorkspace.OpenTable(tableNm)
            ' Fetches only the one field being updated.
            pQueryFilt.SubFields = fieldName

            theField = pTable.FindField(fieldName)

            ' Recycling is off, so the fetched row is a separate object that UpdateRow can write
            ' back.
            _UpdateCursor = pTable.Update(pQueryFilt, False)
            pRowToModify = _UpdateCursor.NextRow
            pRowToModify.Value(theField) = val
            _UpdateCursor.UpdateRow(pRowToModify)
            _UpdateCursor.Flush()

            pve.StopEditOperation()
            pve.HasEdits(edited)
            ' Saves the edits only when the session reports changes.
            If edited Then pve.StopEditing(True)


        Catch ex As Exception
            If pve IsNot Nothing AndAlso pve.IsBeingEdited() Then pve.StopEditing(False)
            Throw
        Finally
            If _UpdateCursor IsNot Nothing AndAlso System.Runtime.InteropServices.Marshal.IsComObject(_UpdateCursor) Then System.Runtime.InteropServices.Marshal.ReleaseComObject(_UpdateCursor)
            If System.Runtime.InteropServices.Marshal.IsComObject(pTable) Then System.Runtime.InteropServices.Marshal.FinalReleaseComObject(pTable)
            pTable = Nothing
            pQueryFilt = Nothing
            pRowToModify = Nothing
            msWorkspace = Nothing
        End Try
    End Sub
    Public Function resampleDS(ByVal rasName As String, _
                                ByVal cSize As Integer) As String
        '---------------------------------------------------------------------------------------------
        'This subroutine changes raster xy cell size
        '
        'Params:
        'rasName - name of raster
        'cSize - new cell size
        '
        '---------------------------------------------------------------------------------------------
        Dim gp As New ESRI.ArcGIS.Geoprocessor.Geoprocessor
        ' Reads rasName from pGDBWorkspace and writes rasName_rs into scratch.gdb. cSize is in the
        ' input's map units.
        Dim Returnstring As String
        Dim ResampRas As IRasterLayer
        Dim pDataLayer As IDataLayer2 = Nothing
        Dim pRaster As IRaster = Nothing
        Try
            Dim pMxDocument As IMxDocument
            Dim pPageLayout As IPageLayout
            Dim pActiveView As IActiveView
            Dim pRasterWorkspace As IRasterWorkspaceEx
            Dim pRasterDataset As IRasterDataset
            Dim pResample As New ESRI.ArcGIS.DataManagementTools.Resample

            'Load input datasets and get the bands
            pMxDocument = m_application.Document
            pPageLayout = pMxDocument.PageLayout
            pActiveView = pPageLayout
            pActiveView.FocusMap = pSVMap
            pRasterWorkspace = pGDBWorkspace
            pRasterDataset = pRasterWorkspace.OpenRasterDataset(rasName)
            pResample.in_raster = pRasterDataset
            pResample.out_raster = HomeDir & "\Scratch\scratch.gdb\" & rasName & "_rs"
            pResample.cell_size = cSize
            ' Nearest-neighbour resampling copies existing cell values without interpolating, so
            ' class codes stay intact.
            pResample.resampling_type = "Nearest"
            'mask the result to be in the saf
            gp.SetEnvironmentValue("mask", HomeDir & "\Data\Eco_Soc_Values.gdb\" & SAFCName)
            ' The mask limits the output to cells inside the SAFCName feature class.
            gp.Execute(pResample, Nothing)
            Returnstring = gp.GetMessages(Nothing)
            pResample = Nothing
            System.GC.Collect()
            System.GC.WaitForPendingFinalizers()

            'Remove old raster dataset from map display if there
            If pSVMap.LayerCount > 1 Then

                Dim theUID As ESRI.ArcGIS.esriSystem.UID = New ESRI.ArcGIS.esriSystem.UID
                theUID.Value = "{6CA416B1-E160-11D2-9F4E-00C04F6BC78E}"
                Dim theLayers As IEnumLayer = pSVMap.Layers(theUID, True) 'returns raster layers
                Dim aLayer As ILayer
                aLayer = theLayers.Next
                Dim idx As Integer = 0
                Do Until aLayer Is Nothing

                    ' Only these four fixed names are removed. A resampled layer with any other
                    ' name stays in the map.
                    If aLayer.Name = "DTR_rs" Or aLayer.Name = "DEM_rs" Or aLayer.Name = "DTW_rs" Or aLayer.Name = "Slope_rs" Then
                        ResampRas = pSVMap.Layer(idx)
                        pDataLayer = ResampRas
                        pRaster = ResampRas.Raster
                        ' Disconnect makes the layer stop holding the scratch raster before the
                        ' layer is deleted, so the raster can later be overwritten or deleted.
                        pDataLayer.Disconnect()
                        pSVMap.DeleteLayer(ResampRas)
                        ' The deletion shifts the later indexes, so the enumeration starts again.
                        theLayers = pSVMap.Layers(theUID, True)
                        idx = -1
                    End If
                    aLayer = theLayers.Next
                    idx += 1

                Loop

                'refresh map view and toc
                pMxDocument.UpdateContents()
                pMxDocument.ActiveView.Refresh()
            End If
            Return Returnstring
        Catch ex As Exception
            ' Errors come back as text; the function does not throw.
            Returnstring = "Error in resample " & ex.Message
            Return Returnstring

        Finally
            gp = Nothing
            ResampRas = Nothing
            pDataLayer = Nothing
            pRaster = Nothing

        End Try

    End Function
    Public Function DeleteGeoDB(ByVal dsName As String) As String
        '---------------------------------------------------------------
        'The purpose is to delete a file from the geodatabase
        '
        '  Params:  dsName - file name to be deleted
        '---------------------------------------------------------------

        Dim gp As New ESRI.ArcGIS.Geoprocessor.Geoprocessor

        ' Deletes only raster datasets, and only from Scratch\scratch.gdb. A name that is not a
        ' raster there fails the open and returns an error text.
        Dim returnString As String
        Dim pDataset As IDataset
        Dim pRasterDS As IRasterDataset
        Dim pRasterWorkspace As IRasterWorkspaceEx
        Dim pWorkspace As IFeatureWorkspace
        Dim pPropertySet As IPropertySet = Nothing
        Dim Fname As String = HomeDir & "\Scratch\scratch.gdb"

        pWorkspace = Nothing
        Dim pWSF As IWorkspaceFactory = New FileGDBWorkspaceFactory()
        Try

            pPropertySet = New PropertySet
            pPropertySet.SetProperty("DATABASE", Fname)
            pWorkspace = pWSF.Open(pPropertySet, 0)

            pRasterWorkspace = pWorkspace
            pRasterDS = pRasterWorkspace.OpenRasterDataset(dsName)

            pDataset = pRasterDS
            pDataset.Delete()
            returnString = "Deleted " & dsName

        Catch ex As Exception
            returnString = "Error in deletegeodb " & ex.Message
        Finally
            ' Full release so no reference from this call keeps scratch.gdb open.
            If System.Runtime.InteropServices.Marshal.IsComObject(pWorkspace) Then System.Runtime.InteropServices.Marshal.FinalReleaseComObject(pWorkspace)
            If System.Runtime.InteropServices.Marshal.IsComObject(pWSF) Then System.Runtime.InteropServices.Marshal.FinalReleaseComObject(pWSF)
            If System.Runtime.InteropServices.Marshal.IsComObject(pPropertySet) Then System.Runtime.InteropServices.Marshal.FinalReleaseComObject(pPropertySet)
            gp = Nothing

        End Try
        Return returnString
    End Function
    Public Function openFGDB(ByVal gdbPath As String) As IFeatureWorkspace
        '-------------------------------------------------------------------------
        'The purpose is to  open a file geodatabase workspace
        '
        '  Params:
        '
        '   gdbpath - path to feature geodatabase
        '
        '-------------------------------------------------------------------------

        Dim gdbName As String = HomeDir & gdbPath
        ' gdbPath is appended directly to HomeDir, so it must begin with a separator. Callers here
        ' use both "/" and "\".
        Dim pPropertySet As IPropertySet
        Dim pFeatureWorkspace As IFeatureWorkspace
        Dim pWSF As IWorkspaceFactory

        Try
            'Set the properties of the file GDB by using the IPropertySet interface
            pPropertySet = New PropertySet
            pPropertySet.SetProperty("DATABASE", gdbName)

            pWSF = New FileGDBWorkspaceFactory
            pFeatureWorkspace = pWSF.Open(pPropertySet, 0)
            ' Returns Nothing instead of throwing when the open fails.
            openFGDB = pFeatureWorkspace
        Catch ex As Exception
            pFeatureWorkspace = Nothing
            pWSF = Nothing
            Return pFeatureWorkspace
        End Try
    End Function

    Public Function reclass(ByVal inRaster As String, _
                            ByVal outRaster As String, _
                            ByVal remap As String) As String
        '---------------------------------------------------------------
        'The purpose is to  reclassify using a remap table
        '
        '  Params:
        '   inRaster - name of input raster file
        '   outRaser - name of output file
        '   remap - remap table to be used
        '----------------------------------------------------------------
        Dim gp As New ESRI.ArcGIS.Geoprocessor.Geoprocessor
        ' inRaster and outRaster are paths under HomeDir. remap uses the tool's text form; for
        ' example, "1 10;2 20" maps 1 to 10 and 2 to 20.
        Dim Returnstring As String
        Dim Raster As IRaster = Nothing
        Dim pDataLayer As IDataLayer2 = Nothing
        Dim pMxDocument As IMxDocument
        pMxDocument = m_application.Document
        Dim pPageLayout As IPageLayout
        pPageLayout = pMxDocument.PageLayout
        Dim pActiveView As IActiveView
        pActiveView = pPageLayout
        Try

            Dim pReclass As New ESRI.ArcGIS.SpatialAnalystTools.Reclassify
            pReclass.in_raster = HomeDir & inRaster
            pReclass.reclass_field = "VALUE"
            pReclass.out_raster = HomeDir & outRaster
            ' Input values not listed in remap become NoData instead of keeping their value.
            pReclass.missing_values = "NODATA"
            pReclass.remap = remap
            gp.SetEnvironmentValue("mask", HomeDir & "\Data\Eco_Soc_Values.gdb\" & SAFCName)
            gp.Execute(pReclass, Nothing)
            Returnstring = gp.GetMessages(Nothing)
            pReclass = Nothing
            System.GC.Collect()
            System.GC.WaitForPendingFinalizers()
            Dim layName As String
            ' Each check reads position 1 again, because deleting the layer there moves the next
            ' one up. The order outRaster name, then Weighted, then Extent assumes those layers
            ' sit in that order directly below the top layer. Nothing is removed when the map has
            ' 3 layers or fewer.
            If pSVMap.LayerCount > 3 Then
                layName = pSVMap.Layer(1).Name
                ' Compares with the last path segment of outRaster, which is the name the output
                ' layer gets.
                If layName = outRaster.Substring(outRaster.LastIndexOf("\") + 1) Then
                    Dim pRasLayer As IRasterLayer
                    pRasLayer = pSVMap.Layer(1)
                    pDataLayer = pRasLayer
                    Raster = pRasLayer.Raster
                    pDataLayer.Disconnect()
                    pSVMap.DeleteLayer(pRasLayer)

                End If
                layName = pSVMap.Layer(1).Name
                If layName = "Weighted" Then
                    Dim pRasLayer As IRasterLayer
                    pRasLayer = pSVMap.Layer(1)
                    pDataLayer = pRasLayer
                    Raster = pRasLayer.Raster
                    pDataLayer.Disconnect()
                    pSVMap.DeleteLayer(pRasLayer)

                End If
                layName = pSVMap.Layer(1).Name
                If layName = "Extent" Then
                    Dim pRasLayer As IRasterLayer
                    pRasLayer = pSVMap.Layer(1)
                    pDataLayer = pRasLayer
                    Raster = pRasLayer.Raster
                    pDataLayer.Disconnect()
                    pSVMap.DeleteLayer(pRasLayer)

                End If
                'refresh map view and toc
                pMxDocument.UpdateContents()
                pMxDocument.ActiveView.Refresh()


            End If
            Return Returnstring
        Catch ex As Exception
            Returnstring = "Error in reclass " & ex.ToString
            Return Returnstring

        Finally
            gp = Nothing
            pActiveView = Nothing
            pDataLayer = Nothing
            Raster = Nothing
        End Try
    End Function
    Public Function zonStatTbl(ByVal inRaster As String, _
                                    ByVal outTbl As String, ByVal ValueType As String) As String

        '---------------------------------------------------------------
        'This function is obsolete but is kept in case we need this at a later date
        '
        'This function produces an output table of zonal stats
        ' for each value type in the saf
        ' type for the value type class layers
        '  Params:
        ' inRaster - name of the input raster dataset
        ' outTbl - name of the zonal stat table
        ' ValueType - zone data
        '---------------------------------------------------------------
        Dim gp As New ESRI.ArcGIS.Geoprocessor.Geoprocessor
        ' NoData cells in the value raster are left out of each zone's statistics.
        Dim Returnstring As String
        Try
            Dim pZstat As New ESRI.ArcGIS.SpatialAnalystTools.ZonalStatisticsAsTable

            pZstat.in_value_raster = HomeDir & inRaster
            pZstat.zone_field = "VALUE"
            pZstat.out_table = HomeDir & outTbl
            pZstat.ignore_nodata = "DATA"
            pZstat.in_zone_data = HomeDir & ValueType
            gp.SetEnvironmentValue("mask", HomeDir & "\Data\Eco_Soc_Values.gdb\" & SAFCName)
            gp.Execute(pZstat, Nothing)
            Returnstring = gp.GetMessages(Nothing)
            pZstat = Nothing
            System.GC.Collect()
            System.GC.WaitForPendingFinalizers()
            Return Returnstring

        Catch ex As Exception
            Returnstring = "Error in zonStatTbl " & ex.Message
            Return Returnstring

        Finally
            gp = Nothing
        End Try
    End Function
    Public Function zonStat(ByVal inZoneData As String, _
                            ByVal inValRas As String, _
                            ByVal outRas As String) As String
        '---------------------------------------------------------------
        'The purpose is to  produce an output table with 'landuse type ras' by Max value
        'type for the value type class layers
        '
        '  Params:
        '   inZoneData - input zone data raster
        '   inValRas - the new value grids
        '   outRas - the output max value grids
        '----------------------------------------------------------------
        Dim gp As New ESRI.ArcGIS.Geoprocessor.Geoprocessor
        ' Runs the tool 12 times with the same zones. The suffixes 1 to 12 are appended directly
        ' to inValRas and outRas, so "\x\Val" becomes Val1 to Val12. Messages from all runs are
        ' concatenated.
        Dim Returnstring As String = Nothing
        Dim Raster As IRaster = Nothing
        Dim pDataLayer As IDataLayer2 = Nothing
        Dim pMxDocument As IMxDocument
        pMxDocument = m_application.Document
        Dim pPageLayout As IPageLayout
        pPageLayout = pMxDocument.PageLayout
        Dim pActiveView As IActiveView
        pActiveView = pPageLayout
        Dim intCtr As Integer
        gp = New ESRI.ArcGIS.Geoprocessor.Geoprocessor
        returnstring = Nothing
        Dim pZonStats As ESRI.ArcGIS.SpatialAnalystTools.ZonalStatistics

        Try
            pZonStats = New ESRI.ArcGIS.SpatialAnalystTools.ZonalStatistics
            For intCtr = 1 To 12
                pZonStats.in_zone_data = HomeDir & inZoneData
                pZonStats.in_value_raster = HomeDir & inValRas & intCtr
                pZonStats.zone_field = "VALUE"
                pZonStats.out_raster = HomeDir & outRas & intCtr
                ' Every cell of a zone receives that zone's largest value.
                pZonStats.statistics_type = "MAXIMUM"
                pZonStats.ignore_nodata = "DATA"
                gp.SetEnvironmentValue("mask", HomeDir & "\Data\Eco_Soc_Values.gdb\" & SAFCName)
                gp.Execute(pZonStats, Nothing)
                returnstring = returnstring & gp.GetMessages(Nothing)
            Next intCtr
            pZonStats = Nothing

            System.GC.Collect()
            System.GC.WaitForPendingFinalizers()
            'remove output geodatabase files from map display
            If pSVMap.LayerCount > 1 Then

                Dim theUID As ESRI.ArcGIS.esriSystem.UID = New ESRI.ArcGIS.esriSystem.UID
                theUID.Value = "{6CA416B1-E160-11D2-9F4E-00C04F6BC78E}"
                Dim theLayers As IEnumLayer = pSVMap.Layers(theUID, True) 'returns raster layers
                Dim aLayer As ILayer
                aLayer = theLayers.Next
                Dim idx As Integer = 0
                ' After each deletion the enumeration is fetched again and idx is set to -1, so
                ' the next pass starts from index 0. Each pass removes one matching layer, so the
                ' loop ends once no name matches.
                Do Until aLayer Is Nothing
                    Dim pRasLayer As IRasterLayer
                    ' Substring(0, 3) throws on names shorter than 3 characters; this check skips
                    ' those layers.
                    If aLayer.Name.Length >= 3 Then
                        If aLayer.Name.Substring(0, 3) = "Max" Then
                            pRasLayer = pSVMap.Layer(idx)
                            pDataLayer = pRasLayer
                            Raster = pRasLayer.Raster
                            pDataLayer.Disconnect()
                            pSVMap.DeleteLayer(pRasLayer)
                            theLayers = pSVMap.Layers(theUID, True)
                            idx = -1
                        End If
                    End If
                    aLayer = theLayers.Next
                    idx += 1
                Loop
            End If
            'refresh map view and toc
            pMxDocument.UpdateContents()
            pMxDocument.ActiveView.Refresh()


            Return Returnstring

        Catch ex As Exception
            Returnstring = "Error in zonStat " & ex.Message
            Return Returnstring

        Finally
            gp = Nothing


        End Try

    End Function
    Public Function joinTbl(ByVal tableName As String, _
                         ByVal joinFld As String, _
                         ByVal rasTblName As String, _
                         ByVal outJnFld As String)
        '---------------------------------------------------------------
        'The purpose is to join a raster table to a feature class field name. 
        '
        '  Params:
        'tableName - name of feature layer
        'joinFld - Field in the feature layer to be join
        'rasTblName - name of raster table
        '----------------------------------------------------------------
        Dim gp As New ESRI.ArcGIS.Geoprocessor.Geoprocessor
        ' Declared without a return type, so it returns Object holding the message text.
        Dim Returnstring As String
        Try

            ' JoinField adds the join table's fields to in_data permanently, unlike AddJoin.
            ' Running it twice with the same tables adds the fields again.
            Dim join As New ESRI.ArcGIS.DataManagementTools.JoinField
            join.in_data = HomeDir & tableName
            join.in_field = joinFld
            join.join_table = HomeDir & rasTblName
            join.join_field = outJnFld
            gp.Execute(join, Nothing)
            Returnstring = gp.GetMessages(Nothing)
            join = Nothing
            System.GC.Collect()
            System.GC.WaitForPendingFinalizers()
            Return Returnstring

        Catch ex As Exception

            Returnstring = "Error in joinTbl " & ex.Message
            Return Returnstring

        Finally
            gp = Nothing

        End Try
    End Function
    Public Function CrtLyr(ByVal tableName As String, _
                         ByVal joinFld As String, _
                         ByVal TblName As String, _
                         ByVal outJnFld As String, _
                         ByVal outLyr As String)
        '---------------------------------------------------------------
        'The purpose is to create a new layer in the .gdb that is joined
        '
        '  Params:
        '   tableName - name of the feature class
        '   joinFld - name of layer field to join
        '   TblName - name of table to join on
        '   outJnFld - name of field of join table
        '   outLyr - name of the output layer
        '----------------------------------------------------------------
        Dim pMxDocument As IMxDocument
        pMxDocument = m_application.Document
        Dim pPageLayout As IPageLayout
        pPageLayout = pMxDocument.PageLayout
        Dim pActiveView As IActiveView
        pActiveView = pPageLayout
        pActiveView.FocusMap = pSVMap
        Dim gp As New ESRI.ArcGIS.Geoprocessor.Geoprocessor
        Dim Returnstring As String
        Try
            Dim create As New ESRI.ArcGIS.DataManagementTools.MakeFeatureLayer
            create.in_features = HomeDir & tableName
            ' The layer is named with the full HomeDir path string, and AddJoin below finds it
            ' only by that same text. Later calls such as AddJn must pass exactly this string.
            create.out_layer = HomeDir & outLyr
            gp.Execute(create, Nothing)
            Returnstring = gp.GetMessages(Nothing)
            ' AddJoin attaches the table to the in-memory layer only. The feature class on disk is
            ' not changed, and the join lasts only as long as the layer does.
            Dim join As New ESRI.ArcGIS.DataManagementTools.AddJoin
            join.in_layer_or_view = HomeDir & outLyr
            join.in_field = joinFld
            join.join_table = HomeDir & TblName
            join.join_field = outJnFld
            gp.Execute(join, Nothing)
            ' This overwrites the MakeFeatureLayer messages, so only the AddJoin messages are
            ' returned.
            Returnstring = gp.GetMessages(Nothing)
            create = Nothing
            join = Nothing
            System.GC.Collect()
            System.GC.WaitForPendingFinalizers()

            Return Returnstring

        Catch ex As Exception
            Returnstring = "Error " & ex.Message
            Return Returnstring

        Finally
            gp = Nothing

        End Try
    End Function
    Public Function CrtView(ByVal tableName As String, _
                         ByVal outView As String)
        '---------------------------------------------------------------
        'The purpose is to create a new table view
        '
        '  Params:
        '   tableName - name of the table
        '   outView - name of the output table view
        '----------------------------------------------------------------
        Dim gp As New ESRI.ArcGIS.Geoprocessor.Geoprocessor
        Dim Returnstring As String
        Try
            Dim view As New ESRI.ArcGIS.DataManagementTools.MakeTableView
            view.in_table = HomeDir & tableName
            ' The view's name is the full HomeDir path string. Later tools must refer to the view
            ' by this same text.
            view.out_view = HomeDir & outView
            gp.Execute(view, Nothing)
            Returnstring = gp.GetMessages(Nothing)
            view = Nothing
            System.GC.Collect()
            System.GC.WaitForPendingFinalizers()
            Return Returnstring

        Catch ex As Exception
            Returnstring = "Error in CrtView " & ex.Message
            Return Returnstring

        Finally
            gp = Nothing

        End Try
    End Function
    Public Function AddJn(ByVal LayName As String, _
                        ByVal joinFld As String, _
                        ByVal joinTbl As String, _
                        ByVal outJnFld As String)
        '---------------------------------------------------------------
        'The purpose is to add a join for the new layer
        '  Params:
        '   layName - name of the layer
        '   joinFld - name of the layer field to join
        '   joinTbl - name of the table to join
        '   outJnFld - field in joinTbl to join
        '----------------------------------------------------------------
        Dim gp As New ESRI.ArcGIS.Geoprocessor.Geoprocessor
        Dim Returnstring As String
        Try
            Dim join As New ESRI.ArcGIS.DataManagementTools.AddJoin
            ' LayName is used as given, without the HomeDir prefix. It must match the full name
            ' given to MakeFeatureLayer or MakeTableView, as CrtLyr and CrtView produce it.
            join.in_layer_or_view = LayName
            join.in_field = joinFld
            join.join_table = HomeDir & joinTbl
            join.join_field = outJnFld
            gp.Execute(join, Nothing)
            Returnstring = gp.GetMessages(Nothing)
            join = Nothing
            System.GC.Collect()
            System.GC.WaitForPendingFinalizers()
            Return Returnstring

        Catch ex As Exception
            Returnstring = "Error in AddJn " & ex.Message
            Return Returnstring

        Finally
            gp = Nothing

        End Try
    End Function
    Public Function selSurvPnts(ByVal inpFeat As String, _
                                ByVal outFeat As String, _
                                ByVal sql As String) As String
        '----------------------------------------------------------------
        'The purpose is select all survey pnts that are to remain

        'Param
        'inpFeat - input feature class, all survey ponts
        'outFeat - output feature class, all survey pnts
        '----------------------------------------------------------------
        ' A failed selection returns an error text.
        Dim pMxDocument As IMxDocument
        pMxDocument = m_application.Document
        Dim pPageLayout As IPageLayout
        pPageLayout = pMxDocument.PageLayout
        Dim pActiveView As IActiveView
        pActiveView = pPageLayout
        pActiveView.FocusMap = pSVMap
        Dim gp As New ESRI.ArcGIS.Geoprocessor.Geoprocessor
        Dim Returnstring As String = Nothing

        Try
            Dim selPts As New ESRI.ArcGIS.AnalysisTools.Select
            selPts.in_features = HomeDir & inpFeat
            selPts.out_feature_class = HomeDir & outFeat
            selPts.where_clause = sql
            gp.Execute(selPts, Nothing)
            Returnstring = gp.GetMessages(Nothing)
            selPts = Nothing
            System.GC.Collect()
            System.GC.WaitForPendingFinalizers()

        Catch ex As Exception
            Returnstring = "Error in selSurvPnts " & ex.Message
        Finally
            gp = Nothing

        End Try
        Return returnstring
    End Function
    Public Function selValAlloc(ByVal inpFeat As String, _
                                ByVal outFeat As String, _
                                 ByVal sql As String) As String
        '----------------------------------------------------------------
        'The purpose is to select records based on the expression
        '
        '  Params:
        'inpFeat - input feature class, the value allocation
        'outFeat - input feature class, value allocation copy
        'sql - where clause, for the expression
        '----------------------------------------------------------------
        Dim returnString As String = Nothing
        Dim pMxDocument As IMxDocument
        pMxDocument = m_application.Document
        Dim pPageLayout As IPageLayout
        pPageLayout = pMxDocument.PageLayout
        Dim pActiveView As IActiveView
        pActiveView = pPageLayout
        pActiveView.FocusMap = pSVMap
        Dim gp As New ESRI.ArcGIS.Geoprocessor.Geoprocessor


        Try
            ' TableSelect writes a table, without geometry, holding the rows that match sql.
            Dim selVA As New ESRI.ArcGIS.AnalysisTools.TableSelect
            selVA.in_table = HomeDir & inpFeat
            selVA.out_table = HomeDir & outFeat
            selVA.where_clause = sql
            gp.Execute(selVA, Nothing)
            returnString = gp.GetMessages(Nothing)
            selVA = Nothing
            System.GC.Collect()
            System.GC.WaitForPendingFinalizers()

        Catch ex As Exception
            returnString = "Error in selValAlloc " & ex.Message
        Finally
            gp = Nothing

        End Try
        Return returnString
    End Function
    Public Function sumValAllocSel(ByVal inpTbl As String, _
                                ByVal outTbl As String) As String
        '------------------------------------------------------------
        'The purpose is to sum the selected Value Allocation amounts
        'Param:
        ' inpTable - input value allocation table with selected records
        'outTbl - summed output table
        '------------------------------------------------------------
        Dim returnString As String = Nothing
        Dim gp As New ESRI.ArcGIS.Geoprocessor.Geoprocessor

        Try
            Dim selVA As New ESRI.ArcGIS.AnalysisTools.Statistics
            selVA.in_table = HomeDir & inpTbl
            selVA.out_table = HomeDir & outTbl
            ' The field names carry the Value_Allocation_ prefix that a join gives them. The input
            ' must come from a joined table with these fields.
            selVA.statistics_fields = "Value_Allocation_AMOUNT SUM"
            ' Writes one row per distinct value type. For example, two rows of type 3 with amounts
            ' 10 and 5 become one row of type 3 with a sum of 15.
            selVA.case_field = "Value_Allocation_VALUE_TYPE"
            gp.Execute(selVA, Nothing)
            returnString = gp.GetMessages(Nothing)
            selVA = Nothing
            System.GC.Collect()
            System.GC.WaitForPendingFinalizers()

        Catch ex As Exception
            returnString = "Error in sumValAllocSel " & ex.Message
        Finally
            gp = Nothing

        End Try
        Return returnString
    End Function
    Public Function selPntVals(ByVal inpFeat As String, _
                               ByVal outFeatCl As String, _
                                ByVal theLay As String) As String
        '-----------------------------------------------------------------
        'This process selects the points by value type and creates
        'a layer containing those points that can be used for training points
        'in the slocation allocation process
        '
        'Param:
        '
        'inpFeat - input file new points created from clip and editor
        'and extended columns
        'outFeatCL - output feature class contains the pnts for the training points
        'theLay - full path input file containing selected pnts from the clip and editor
        '-------------------------------------------------------------------

        'Copy the previously selected points into the scratch.gdb. These
        'are selected in the edit and clip process
        Dim returnString As String = Nothing
        ' Not wrapped in Try, so a failed copy or selection throws to the caller. Concatenating
        ' onto Nothing starts from an empty string.
        Dim pMxDocument As IMxDocument
        pMxDocument = m_application.Document
        Dim pPageLayout As IPageLayout
        pPageLayout = pMxDocument.PageLayout
        Dim pActiveView As IActiveView
        pActiveView = pPageLayout
        Dim Raster As IRaster = Nothing
        Dim pDataLayer As IDataLayer2 = Nothing
        Dim gp As New ESRI.ArcGIS.Geoprocessor.Geoprocessor
        Dim copyFC As New ESRI.ArcGIS.DataManagementTools.CopyFeatures
        ' theLay is a full path and is not prefixed with HomeDir.
        copyFC.in_features = theLay
        copyFC.out_feature_class = HomeDir & inpFeat
        gp.Execute(copyFC, Nothing)
        returnstring = returnstring & vbCrLf & gp.GetMessages(Nothing)
        'Make a selection from each value type and create a field comparing the value allocation amount
        'later all these will be appended to the final table
        Dim selPnts As New ESRI.ArcGIS.AnalysisTools.Select
        Dim intCtr As Integer = 1
        Do While intCtr <= 12
            selPnts.in_features = HomeDir & inpFeat
            selPnts.out_feature_class = HomeDir & outFeatCl & intCtr
            ' The field name carries the join-qualified prefix of the copied features. Output
            ' classes outFeatCl1 to outFeatCl12 use the same 1-to-12 suffix that genKernDens and
            ' cluster read.
            selPnts.where_clause = "PointsSelect_Survey_Points_VALUE_TYPE = " & intCtr
            ' The counter is bumped after the tool's properties are set, so each run still uses
            ' the value set before the increment.
            intCtr = intCtr + 1
            gp.Execute(selPnts, Nothing)
            returnstring = returnstring & vbCrLf & gp.GetMessages(Nothing)
        Loop
        selPnts = Nothing
        System.GC.Collect()
        System.GC.WaitForPendingFinalizers()

        If pSVMap.LayerCount > 1 Then


            Dim theUID As ESRI.ArcGIS.esriSystem.UID = New ESRI.ArcGIS.esriSystem.UID
            theUID.Value = "{6CA416B1-E160-11D2-9F4E-00C04F6BC78E}"
            Dim theLayers As IEnumLayer = pSVMap.Layers(theUID, True)
            Dim aLayer As ILayer
            aLayer = theLayers.Next
            Dim idx As Integer = 0
            ' Removes layers whose names start with "Points", or whose name equals the full
            ' scratch path of SurveyPointsLayer. That path is the name a layer gets when CrtLyr is
            ' given "\Scratch\scratch.gdb\SurveyPointsLayer" as outLyr.
            Do Until aLayer Is Nothing

                If aLayer.Name.Length >= 6 Then
                    If aLayer.Name.Substring(0, 6) = "Points" Or aLayer.Name = HomeDir & "\Scratch\scratch.gdb\SurveyPointsLayer" Then
                        aLayer = pSVMap.Layer(idx)
                        pDataLayer = aLayer
                        pDataLayer.Disconnect()
                        pSVMap.DeleteLayer(aLayer)
                        theLayers = pSVMap.Layers(theUID, True)
                        idx = -1
                    End If
                End If
                aLayer = theLayers.Next
                idx += 1

            Loop

        End If
        'refresh map view and toc
        pMxDocument.UpdateContents()
        pMxDocument.ActiveView.Refresh()
        Return returnString
    End Function
    Public Function genKernDens(ByVal inpFeat As String, ByVal popFld As String) As String
        '------------------------------------------------------------
        'This function computes density of points for newly selected survey pnts
        '(in search radius acerage weighted by population)
        '
        'Param:
        'inpFeat - input survey point feature classes
        'popFld - population field

        '-------------------------------------------------------------
        ' Not wrapped in Try, so a missing input class such as inpFeat & 7 throws to the caller,
        ' and the remaining value types are not processed.
        Dim pMxDocument As IMxDocument
        pMxDocument = m_application.Document
        Dim pPageLayout As IPageLayout
        pPageLayout = pMxDocument.PageLayout
        Dim pActiveView As IActiveView
        pActiveView = pPageLayout
        Dim Raster As IRaster = Nothing
        Dim pDataLayer As IDataLayer2 = Nothing
        Dim gp As New ESRI.ArcGIS.Geoprocessor.Geoprocessor
        Dim fgdb As IWorkspace = openFGDB("\Data\Eco_Soc_Values.gdb")
        Dim pFWS As IFeatureWorkspace = fgdb
        Dim pFClass As IFeatureClass = pFWS.OpenFeatureClass("Extent")
        Dim pGeoDataset As IGeoDataset = pFClass
        Dim pExtent As IEnvelope = pGeoDataset.Extent
        Dim XMin As Object = pExtent.XMin
        Dim YMin As Object = pExtent.YMin
        Dim XMax As Object = pExtent.XMax
        Dim YMax As Object = pExtent.YMax
        ' The extent is written as "XMin YMin XMax YMax", for example "100 200 5100 6200".
        Dim Extent As String = XMin.ToString & " " & YMin.ToString & " " & XMax.ToString & " " & YMax.ToString
        ' The fixed extent and cell size give all 12 KernelD grids the same cells, which lets
        ' maxGrid combine them cell by cell.
        gp.SetEnvironmentValue("Extent", Extent)
        gp.SetEnvironmentValue("mask", HomeDir & "\Data\Eco_Soc_Values.gdb\" & SAFCName)
        Dim strReturnString As String = Nothing
        Dim pKernD As New ESRI.ArcGIS.SpatialAnalystTools.KernelDensity
        Dim intCtr As Integer = 1
        Do While intCtr <= 12    '11/14/2014 Changed from 9 to 12 for updated LULC
            pKernD.in_features = HomeDir & inpFeat & intCtr
            pKernD.out_raster = HomeDir & "\Scratch\scratch.gdb\KernelD" & intCtr
            ' Each cell covers 450 × 450 = 202,500 square map units.
            pKernD.cell_size = 450
            pKernD.population_field = popFld
            ' The radius is about 11 cells at this cell size (5000 / 450).
            pKernD.search_radius = 5000
            ' Densities come out per square map unit, so they are very small numbers.
            pKernD.area_unit_scale_factor = "SQUARE_MAP_UNITS"

            intCtr = intCtr + 1
            gp.Execute(pKernD, Nothing)
            strReturnString = strReturnString & vbCrLf & gp.GetMessages(Nothing)
        Loop
        pKernD = Nothing
        System.GC.Collect()
        System.GC.WaitForPendingFinalizers()

        If pSVMap.LayerCount > 1 Then


            Dim theUID As ESRI.ArcGIS.esriSystem.UID = New ESRI.ArcGIS.esriSystem.UID
            theUID.Value = "{6CA416B1-E160-11D2-9F4E-00C04F6BC78E}"
            Dim theLayers As IEnumLayer = pSVMap.Layers(theUID, True)
            Dim aLayer As ILayer
            aLayer = theLayers.Next
            Dim idx As Integer = 0
            ' Removes every layer whose name starts with "KernelD", which covers all 12 outputs.
            ' The scan restarts after each deletion.
            Do Until aLayer Is Nothing


                If aLayer.Name.Length >= 7 Then
                    If aLayer.Name.Substring(0, 7) = "KernelD" Then
                        Dim pRasLayer As IRasterLayer
                        pRasLayer = pSVMap.Layer(idx)
                        pDataLayer = pRasLayer
                        Raster = pRasLayer.Raster
                        pDataLayer.Disconnect()
                        pSVMap.DeleteLayer(pRasLayer)
                        theLayers = pSVMap.Layers(theUID, True)
                        idx = -1
                    End If
                End If
                aLayer = theLayers.Next
                idx += 1
            Loop

        End If
        'refresh map view and toc
        pMxDocument.UpdateContents()
        pMxDocument.ActiveView.Refresh()
        Return strReturnString
    End Function
    Public Function addFld(ByVal tableNm As String, _
                          ByVal fldNm As String, _
                          ByVal fldType As String, ByVal mult As Double) As String
        '-------------------------------------------------------------------
        'This function adds a new field to a table
        '
        'Param:
        'tableNm - name of table
        'fldNm - name of field to add
        'fldType - type of field text long short double etc.
        'mult - multiplier applied to the MEAN field
        '----------------------------------------------------------------
        Dim gp As New ESRI.ArcGIS.Geoprocessor.Geoprocessor
        ' The table must have a MEAN field. For example, mult 2.5 gives the expression "[MEAN]
        ' *2.5".
        Dim Returnstring As String
        Try

            Dim pAddFld As New ESRI.ArcGIS.DataManagementTools.AddField
            pAddFld.in_table = HomeDir & tableNm
            pAddFld.field_name = fldNm
            pAddFld.field_type = fldType
            gp.Execute(pAddFld, Nothing)
            ' Severity 2 returns only error messages. This value is overwritten below, so only the
            ' CalculateField messages are returned.
            Returnstring = gp.GetMessages(2)
            Dim calcFld As New ESRI.ArcGIS.DataManagementTools.CalculateField
            calcFld.in_table = HomeDir & tableNm
            calcFld.field = fldNm
            calcFld.expression = "[MEAN] *" & mult
            gp.Execute(calcFld, Nothing)
            Returnstring = gp.GetMessages(Nothing)
            pAddFld = Nothing
            calcFld = Nothing
            System.GC.Collect()
            System.GC.WaitForPendingFinalizers()
            Return Returnstring
        Catch ex As Exception
            Returnstring = "Error in addFld " & ex.Message
            Return Returnstring

        Finally
            gp = Nothing

        End Try

    End Function
    Public Function maxGrid(ByVal inRas As String, _
                            ByVal outRas As String, _
                            ByVal theSqrRt As String, _
                            ByVal theMaxGrid As String) As String
        '-----------------------------------------------------------------
        'This function computes the maximum value grids for the 12
        'value types by min-maxing the 12 kernel density grids and the sqrt
        'input kernel density grids method
        '
        'Param:
        'inRas - input name of the 12 kernel density grids
        'outRas - output name of the maximums grids
        'theSqrRt - name of the sqrr grids
        'theMaxGrid - name of the maxmin grids
        '-----------------------------------------------------------------
        Dim pMxDocument As IMxDocument
        pMxDocument = m_application.Document
        Dim pPageLayout As IPageLayout
        pPageLayout = pMxDocument.PageLayout
        Dim pActiveView As IActiveView
        pActiveView = pPageLayout
        Dim Raster As IRaster = Nothing
        Dim pDataLayer As IDataLayer2 = Nothing
        Dim gp As New ESRI.ArcGIS.Geoprocessor.Geoprocessor
        gp.SetEnvironmentValue("mask", HomeDir & "\Data\Eco_Soc_Values.gdb\" & SAFCName)
        Dim returnstring As String
        Try

            ' CELL statistics with MAXIMUM keeps, for each cell, the largest value among the 12
            ' rasters. The result is a grid, not one overall maximum.
            Dim pMaxGrid As New ESRI.ArcGIS.SpatialAnalystTools.CellStatistics
            Dim intCtr As Integer = 1
            ' Builds a semicolon-separated list with suffixes 1 to 12. For inRas
            ' "\Scratch\scratch.gdb\KernelD" this gives "...KernelD1;...KernelD2;...;KernelD12".
            ' Each of the 12 rasters must exist.
            Dim theRastList As String = HomeDir & inRas & intCtr
            intCtr = intCtr + 1
            Do While intCtr <= 12
                theRastList = theRastList & ";" & HomeDir & inRas & intCtr
                intCtr = intCtr + 1
            Loop
            pMaxGrid.in_rasters_or_constants = theRastList
            pMaxGrid.out_raster = HomeDir & outRas
            pMaxGrid.statistics_type = "MAXIMUM"
            gp.Execute(pMaxGrid, Nothing)
            ' Each Execute overwrites returnstring, so only the messages of the last tool that ran
            ' are returned.
            returnstring = gp.GetMessages(Nothing)
            Dim pSqrRt As New ESRI.ArcGIS.SpatialAnalystTools.SquareRoot
            'Take sqrt of input layers
            pSqrRt.in_raster_or_constant = HomeDir & outRas
            pSqrRt.out_raster = HomeDir & theSqrRt
            gp.Execute(pSqrRt, Nothing)
            returnstring = gp.GetMessages(Nothing)
            ' Dividing the square root by 10 gives the divisor that valIndGrid uses. Where the
            ' largest of the 12 densities in a cell is 400, this grid holds sqrt 20 / 10 = 2. A
            ' density of 400 then scores 20 / 2 = 10 in valIndGrid, so the top type in each cell
            ' reaches 10.
            Dim pDiv = New ESRI.ArcGIS.SpatialAnalystTools.Divide
            pDiv.in_raster_or_constant1 = HomeDir & theSqrRt
            pDiv.in_raster_or_constant2 = 10
            pDiv.out_raster = HomeDir & theMaxGrid
            gp.Execute(pDiv, Nothing)
            returnstring = gp.GetMessages(Nothing)


            pMaxGrid = Nothing
            pSqrRt = Nothing
            pDiv = Nothing
            System.GC.Collect()
            System.GC.WaitForPendingFinalizers()
            'remove output geodatabase files from map display

            If pSVMap.LayerCount > 1 Then
                Dim theUID As ESRI.ArcGIS.esriSystem.UID = New ESRI.ArcGIS.esriSystem.UID
                theUID.Value = "{6CA416B1-E160-11D2-9F4E-00C04F6BC78E}"
                Dim theLayers As IEnumLayer = pSVMap.Layers(theUID, True) 'returns raster layers
                Dim aLayer As ILayer
                aLayer = theLayers.Next
                Dim idx As Integer = 0
                ' Same restart-after-delete scan as in zonStat. It removes layers whose names
                ' start with "Max" or "sqrt", the intermediate outputs of this function.
                Do Until aLayer Is Nothing

                    Dim pRasLayer As IRasterLayer
                    If aLayer.Name.Length >= 3 Then
                        If aLayer.Name.Substring(0, 3) = "Max" Then
                            pRasLayer = pSVMap.Layer(idx)
                            pDataLayer = pRasLayer
                            Raster = pRasLayer.Raster
                            pDataLayer.Disconnect()
                            pSVMap.DeleteLayer(pRasLayer)
                            theLayers = pSVMap.Layers(theUID, True)
                            idx = -1
                        End If
                    End If
                    If aLayer.Name.Length >= 4 Then
                        If aLayer.Name.Substring(0, 4) = "sqrt" Then
                            pRasLayer = pSVMap.Layer(idx)
                            pDataLayer = pRasLayer
                            Raster = pRasLayer.Raster
                            pDataLayer.Disconnect()
                            pSVMap.DeleteLayer(pRasLayer)
                            theLayers = pSVMap.Layers(theUID, True)
                            idx = -1
                        End If
                    End If
                    aLayer = theLayers.Next
                    idx += 1

                Loop
            End If
            'refresh map view and toc
            pMxDocument.UpdateContents()
            pMxDocument.ActiveView.Refresh()


        Catch ex As Exception
            Returnstring = "Error in maxGrid " & ex.Message
            Return Returnstring
        Finally
            gp = Nothing

        End Try
        Return ReturnString
    End Function


    Public Function cluster(ByVal inRows As String, _
                            ByVal fgdb As String, _
                            ByVal temp As String) As String
        '--------------------------------------------------------------
        'This function calculates average nearest neighbor values for 
        ' N-Count, R-type and Zscore for results page.
        '
        'Param:
        ' inRows - input cluster value grid for each value type
        ' fgdb - output feature geodatabase name
        ' temp - template table for the cluster stats table
        '--------------------------------------------------------------

        Dim gp As New ESRI.ArcGIS.Geoprocessor.Geoprocessor
        Dim Returnstring As String
        Try
            'create the cluster stats table
            Dim ClusterTable As New ESRI.ArcGIS.DataManagementTools.CreateTable
            ClusterTable.out_path = HomeDir & fgdb
            ClusterTable.out_name = "ClusterStats"
            ClusterTable.template = HomeDir & temp
            gp.Execute(ClusterTable, Nothing)
            Returnstring = gp.GetMessages(Nothing)
            'Write values to the cluster stats table
            Dim valueTypes(13) As String
            valueTypes(0) = Nothing
            valueTypes(1) = "Aesthetic"
            valueTypes(2) = "Biodiversity"
            valueTypes(3) = "Cultural"
            valueTypes(4) = "Economic"
            valueTypes(5) = "Future"
            valueTypes(6) = "Historic"
            valueTypes(7) = "Intrinsic"
            valueTypes(8) = "Learning"
            valueTypes(9) = "Life Sustaining"
            valueTypes(10) = "Recreation"
            valueTypes(11) = "Spiritual"
            valueTypes(12) = "Therapeutic"
            'Add count for each value
            Dim intCtr As Integer = 0
            Dim countTbl As New ESRI.ArcGIS.DataManagementTools.GetCount
            ' NNRatio below 1 indicates clustering and above 1 dispersion; NNZScore measures how
            ' far the pattern departs from random. Both values, like row_count, are read from the
            ' tool objects after Execute.
            Dim ClusterAvg As New ESRI.ArcGIS.SpatialStatisticsTools.AverageNearestNeighbor
            ' The counter is incremented at the top, so the body sees 1 to 12. The result of
            ' insData is discarded, so a failed insert neither stops the loop nor shows in the
            ' returned messages. Returnstring is reset each pass, so only the last type's messages
            ' come back.
            Do While intCtr < 12
                intCtr = intCtr + 1
                countTbl.in_rows = HomeDir & inRows & intCtr
                gp.Execute(countTbl, Nothing)
                Returnstring = gp.GetMessages(Nothing)
                'Calculate Nearest Neighbor R and Z values
                ClusterAvg.Input_Feature_Class = HomeDir & inRows & intCtr
                ClusterAvg.Distance_Method = "Euclidean Distance"
                gp.Execute(ClusterAvg, Nothing)
                Returnstring = Returnstring & gp.GetMessages(Nothing)
                'insert values into cluster stats table using values
                'from average neighbors and get count
                insData(valueTypes(intCtr), countTbl.row_count, ClusterAvg.NNRatio, ClusterAvg.NNZScore, fgdb)
            Loop
            countTbl = Nothing
            ClusterTable = Nothing
            System.GC.Collect()
            System.GC.WaitForPendingFinalizers()
            Return Returnstring
        Catch ex As Exception
            Returnstring = "Error in cluster " & ex.Message
            Return Returnstring
        Finally
            gp = Nothing

        End Try
    End Function


    Public Function insData(ByVal valueType As String, ByVal cnt As Integer, ByVal nnRatio As String, _
                             ByVal nnZScore As String, ByVal fgdb As String) As String
        '----------------------------------------------------------
        'This function inserts values into cluster stats table
        ' used for results page
        '
        'Param:
        'valuType - type of value
        'cnt - number of points for this value type
        'nnRatio - nearest neighbore ratio , R value
        'nnZscore - Z score
        'fgdb - name of the fgdb
        '-----------------------------------------------------------

        Dim theMessage As String = Nothing
        ' Opens the geodatabase on every call, one row per call. Returns Nothing on success,
        ' because the function falls through without assigning a result.
        Dim theCur As ICursor = Nothing
        Dim pws As IWorkspace = Nothing
        Try
            pws = openFGDB(fgdb)
            Dim msWorkspace As IFeatureWorkspace = pws
            Dim table As ITable = msWorkspace.OpenTable("ClusterStats")
            ' Insert(True) buffers rows. The Flush below writes the row now and raises any insert
            ' error inside this Try.
            theCur = table.Insert(True)
            Dim rowBuffer As IRowBuffer
            rowBuffer = table.CreateRowBuffer
            ' FindField returns -1 for a missing field. Setting Value(-1) throws, so the row is
            ' not inserted and an error text is returned.
            rowBuffer.Value(rowBuffer.Fields.FindField("Value_Type")) = valueType
            rowBuffer.Value(rowBuffer.Fields.FindField("N_Count")) = cnt
            rowBuffer.Value(rowBuffer.Fields.FindField("R_Score")) = nnRatio
            rowBuffer.Value(rowBuffer.Fields.FindField("Z_Score")) = nnZScore

            theCur.InsertRow(rowBuffer)
            theCur.Flush()
        Catch ex As Exception
            theMessage = "Error in insData " & ex.Message
            Return theMessage
        Finally
            If theCur IsNot Nothing AndAlso System.Runtime.InteropServices.Marshal.IsComObject(theCur) Then System.Runtime.InteropServices.Marshal.ReleaseComObject(theCur)
            If System.Runtime.InteropServices.Marshal.IsComObject(pws) Then System.Runtime.InteropServices.Marshal.FinalReleaseComObject(pws)
            pws = Nothing
        End Try
    End Function


    Public Function valIndGrid(ByVal valGrid As String, _
                                ByVal sqrRoot As String, _
                                ByVal maxGrid As String, _
                                ByVal normGrid As String, _
                                ByVal plusGrid As String, _
                                ByVal outRas As String) As String
        '----------------------------------------------------------------------
        'This function computes the final value index grid of the 12 value types
        'Computed in 2 steps, ValGridX divided by the 12th root of the
        'maximems grid times 10 then the first grid added to 0.5 the 
        'resulting grids converted to integers

        'Param:
        'valGrid - 7 new value index grids
        'sqrRoot - a sqrt grid created using the 7 value indeces
        'MaxGrid - output max grid
        'NormGrid - normative value after dividing the 7 valGrids by the maxGrid
        'PlusGrid - final value index grid that has step1 min-max normalizer
        'added to 0.5
        'outRas - final value index grids integarized
        '-----------------------------------------------------------------------
        Dim Raster As IRaster = Nothing
        Dim pMxDocument As IMxDocument
        pMxDocument = m_application.Document
        Dim pPageLayout As IPageLayout
        pPageLayout = pMxDocument.PageLayout
        Dim pActiveView As IActiveView
        pActiveView = pPageLayout
        Dim pDataLayer As IDataLayer2 = Nothing
        Dim gp As New ESRI.ArcGIS.Geoprocessor.Geoprocessor
        gp.SetEnvironmentValue("mask", HomeDir & "\Data\Eco_Soc_Values.gdb\" & SAFCName)
        Dim returnstring As String

        Try


            ' The text after the last backslash is the name the output layer shows in the map, for
            ' example "\Scratch\scratch.gdb\ValInd3" gives "ValInd3". With no backslash,
            ' LastIndexOf returns -1 and the whole string is used.
            Dim tempOut As String = outRas.Substring(outRas.LastIndexOf("\") + 1, (outRas.Length - (outRas.LastIndexOf("\") + 1)))

            ' The square root compresses the range of the density values before they are scaled.
            ' With valGrid 100 and a maxGrid cell of 2, the cell becomes sqrt 10, then 10 / 2 = 5,
            ' then 5.5, then 5.
            Dim pSqrRt = New ESRI.ArcGIS.SpatialAnalystTools.SquareRoot
            pSqrRt.in_raster_or_constant = HomeDir & valGrid
            pSqrRt.out_raster = HomeDir & sqrRoot
            gp.Execute(pSqrRt, Nothing)
            returnstring = gp.GetMessages(Nothing)

            ' The division is done cell by cell against the maxGrid raster, not against a single
            ' number. A cell whose density equals the one maxGrid was built from scores exactly
            ' 10.
            Dim pDiv = New ESRI.ArcGIS.SpatialAnalystTools.Divide
            pDiv.in_raster_or_constant1 = HomeDir & sqrRoot
            pDiv.in_raster_or_constant2 = HomeDir & maxGrid
            pDiv.out_raster = HomeDir & normGrid
            gp.Execute(pDiv, Nothing)
            returnstring = gp.GetMessages(Nothing)
            Dim pAdd = New ESRI.ArcGIS.SpatialAnalystTools.Plus
            pAdd.in_raster_or_constant1 = HomeDir & normGrid
            ' Int truncates, so adding 0.5 first rounds these non-negative values to the nearest
            ' whole number: 5.4 becomes 5.9 and then 5, while 5.5 becomes 6.0 and then 6.
            pAdd.in_raster_or_constant2 = 0.5
            pAdd.out_raster = HomeDir & plusGrid
            gp.Execute(pAdd, Nothing)
            returnstring = gp.GetMessages(Nothing)
            Dim pInt = New ESRI.ArcGIS.SpatialAnalystTools.Int
            pInt.in_raster_or_constant = HomeDir & plusGrid
            pInt.out_raster = HomeDir & outRas
            gp.Execute(pInt, Nothing)
            returnstring = gp.GetMessages(Nothing)

            pSqrRt = Nothing
            pDiv = Nothing
            pAdd = Nothing
            pInt = Nothing
            System.GC.Collect()
            System.GC.WaitForPendingFinalizers()
            'remove output geodatabase files from map display
            If pSVMap.LayerCount > 1 Then

                Dim theUID As ESRI.ArcGIS.esriSystem.UID = New ESRI.ArcGIS.esriSystem.UID
                theUID.Value = "{6CA416B1-E160-11D2-9F4E-00C04F6BC78E}"
                Dim theLayers As IEnumLayer = pSVMap.Layers(theUID, True) 'returns raster layers
                Dim aLayer As ILayer
                aLayer = theLayers.Next
                Dim idx As Integer = 0
                Do Until aLayer Is Nothing


                    ' Names shorter than 6 characters are never removed, even when they equal
                    ' tempOut.
                    If aLayer.Name.Length >= 6 Then
                        If aLayer.Name = "PlusGrid" Or aLayer.Name = "NormGrid" Or aLayer.Name = "SqrtGrid" Or aLayer.Name = tempOut Then

                            Dim pRasLayer As IRasterLayer
                            pRasLayer = pSVMap.Layer(idx)
                            pDataLayer = pRasLayer
                            Raster = pRasLayer.Raster
                            pDataLayer.Disconnect()
                            pSVMap.DeleteLayer(pRasLayer)
                            theLayers = pSVMap.Layers(theUID, True)
                            idx = -1
                        End If
                    End If
                    aLayer = theLayers.Next
                    idx += 1


                Loop

            End If
            'refresh map view and toc
            pMxDocument.UpdateContents()
            pMxDocument.ActiveView.Refresh()


        Catch ex As Exception
            returnstring = "Error in valIndGrid " & ex.ToString
        Finally
            gp = Nothing

        End Try
        Return returnstring

    End Function
    Public Function valIndGrid100(ByVal normGrid As String, _
                                ByVal normGrid100 As String, _
                                ByVal plusGrid As String, _
                                ByVal outRas As String)
        '----------------------------------------------------------------------
        'This function computes the final value index grid of the 12 value types
        'Computed in 2 steps, ValGridX divided by the 12th root of the
        'maximems grid times 10 then the first grid added to 0.5 the 
        'resulting grids converted to integers

        'Param:
        'NormGrid - normative value after dividing the 12 valGrids by the maxGrid
        'normGrid100 - normative value grid times 10
        'PlusGrid - final value index grid that has step1 min-max normalizer
        'added to 0.5
        'outRas - final value index grids integarized
        '-----------------------------------------------------------------------
        Dim Raster As IRaster = Nothing
        ' Scales normGrid to a 0 to 10 integer grid. The cleanup removes the intermediate grids by
        ' name, along with the output layer.
        Dim pMxDocument As IMxDocument
        Dim gp As New ESRI.ArcGIS.Geoprocessor.Geoprocessor
        pMxDocument = m_application.Document
        Dim pPageLayout As IPageLayout
        pPageLayout = pMxDocument.PageLayout
        Dim pActiveView As IActiveView
        pActiveView = pPageLayout
        Dim pDataLayer As IDataLayer2 = Nothing
        gp.SetEnvironmentValue("mask", HomeDir & "\Data\Eco_Soc_Values.gdb\" & SAFCName)
        Dim returnstring As String

        Try

            Dim tempOut As String = outRas.Substring(outRas.LastIndexOf("\") + 1, (outRas.Length - (outRas.LastIndexOf("\") + 1)))

            Dim pMult As New ESRI.ArcGIS.SpatialAnalystTools.Times
            pMult.in_raster_or_constant1 = HomeDir & normGrid
            ' Scales the 0 to 1 normalized values to 0 to 10. A normGrid cell of 0.73 becomes 7.3,
            ' then 7.8 after Plus, then 7 after Int; a cell of 1 ends at 10.
            pMult.in_raster_or_constant2 = 10
            pMult.out_raster = HomeDir & normGrid100
            gp.Execute(pMult, Nothing)
            returnstring = gp.GetMessages(Nothing)
            Dim pAdd = New ESRI.ArcGIS.SpatialAnalystTools.Plus
            pAdd.in_raster_or_constant1 = HomeDir & normGrid100
            pAdd.in_raster_or_constant2 = 0.5
            pAdd.out_raster = HomeDir & plusGrid
            gp.Execute(pAdd, Nothing)
            returnstring = gp.GetMessages(Nothing)
            Dim pInt = New ESRI.ArcGIS.SpatialAnalystTools.Int
            pInt.in_raster_or_constant = HomeDir & plusGrid
            pInt.out_raster = HomeDir & outRas
            gp.Execute(pInt, Nothing)
            returnstring = gp.GetMessages(Nothing)

            pMult = Nothing
            pAdd = Nothing
            pInt = Nothing
            System.GC.Collect()
            System.GC.WaitForPendingFinalizers()
            'remove output geodatabase files from map display
            If pSVMap.LayerCount > 1 Then

                Dim theUID As ESRI.ArcGIS.esriSystem.UID = New ESRI.ArcGIS.esriSystem.UID
                theUID.Value = "{6CA416B1-E160-11D2-9F4E-00C04F6BC78E}"
                Dim theLayers As IEnumLayer = pSVMap.Layers(theUID, True) 'returns raster layers
                Dim aLayer As ILayer
                aLayer = theLayers.Next
                Dim idx As Integer = 0
                Do Until aLayer Is Nothing


                    If aLayer.Name.Length >= 6 Then
                        If aLayer.Name = "PlusGrid100" Or aLayer.Name = "normGrid100" Or aLayer.Name = "SqrtGrid" Or aLayer.Name = tempOut Then

                            Dim pRasLayer As IRasterLayer
                            pRasLayer = pSVMap.Layer(idx)
                            pDataLayer = pRasLayer
                            Raster = pRasLayer.Raster
                            pDataLayer.Disconnect()
                            pSVMap.DeleteLayer(pRasLayer)
                            theLayers = pSVMap.Layers(theUID, True)
                            idx = -1
                        End If
                    End If
                    aLayer = theLayers.Next
                    idx += 1


                Loop

            End If
            'refresh map view and toc
            pMxDocument.UpdateContents()
            pMxDocument.ActiveView.Refresh()


        Catch ex As Exception
            returnstring = "Error valIndGrid100 " & ex.Message
        Finally
            gp = Nothing

        End Try
        Return returnstring
    End Function


    Public Function copyToSrc(ByVal inTable As String, _
                                ByVal outTable As String) As String
        '----------------------------------------------------
        'This function copies a table to another table
        '
        'Param:
        'inTable - input table to copy
        'outTable - output copy table

        '----------------------------------------------------
        Dim gp As New ESRI.ArcGIS.Geoprocessor.Geoprocessor
        Dim Returnstring As String
        Try
            ' Copies rows only. The output's format follows the workspace of the output path.
            Dim copyTbl As New ESRI.ArcGIS.DataManagementTools.CopyRows
            copyTbl.in_rows = HomeDir & inTable
            copyTbl.out_table = HomeDir & outTable
            gp.Execute(copyTbl, Nothing)
            Returnstring = gp.GetMessages(Nothing)
            Return Returnstring

        Catch ex As Exception
            Returnstring = "Error in copyToSrc " & ex.Message
            Return Returnstring

        Finally
            gp = Nothing

        End Try
    End Function
    Public Function delTbls() As String
        '-------------------------------------------------------
        'The purpose is to remove  standalone tables for the
        'charting window before starting a new query and finshing
        'a new survey and when closing the extension

        '-------------------------------------------------------
        Dim returnString As String = " Successfully removed tables"
        ' Returns the success text unless an exception replaces it.
        Try

            Dim pMxDocument As IMxDocument
            pMxDocument = m_application.Document
            Dim pPageLayout As IPageLayout
            pPageLayout = pMxDocument.PageLayout
            Dim pActiveView As IActiveView
            pActiveView = pPageLayout
            Dim pStandaloneTableColl As IStandaloneTableCollection
            Dim pTable As IStandaloneTable
            ' Acts on whichever map has focus, not on pSVMap.
            pStandaloneTableColl = pMxDocument.FocusMap
            Dim intCtr As Integer
            ' Runs from the last index down to 0, so removing a table does not shift the indexes
            ' of tables still to be visited.
            For intCtr = pStandaloneTableColl.StandaloneTableCount - 1 To 0 Step -1
                ' The seven tables named here are kept, and every other standalone table is
                ' removed. The empty Then branch is what keeps them.
                If pStandaloneTableColl.StandaloneTable(intCtr).Name = "ClusterStats" Or _
                pStandaloneTableColl.StandaloneTable(intCtr).Name = "ElevStats" Or _
                pStandaloneTableColl.StandaloneTable(intCtr).Name = "DTRStats" Or _
                pStandaloneTableColl.StandaloneTable(intCtr).Name = "DTWStats" Or _
                pStandaloneTableColl.StandaloneTable(intCtr).Name = "SlopeStats" Or _
                pStandaloneTableColl.StandaloneTable(intCtr).Name = "LULCStats" Or _
                pStandaloneTableColl.StandaloneTable(intCtr).Name = "LandformStats" Then
                Else
                    pTable = pStandaloneTableColl.StandaloneTable(intCtr)
                    ' Stops the whole loop if a slot returns Nothing.
                    If pTable Is Nothing Then Exit For
                    pStandaloneTableColl.RemoveStandaloneTable(pTable)
                End If
            Next
            pMxDocument.UpdateContents()
            pMxDocument.ActiveView.Refresh()

        Catch ex As Exception
            returnString = " Error deleting tables: " & ex.ToString
        End Try
        Return returnString
    End Function

End Class
