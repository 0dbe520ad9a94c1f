' Collects a value type, a public use and an attitude from three combo boxes, reads one row of
' coefficients for that combination, and builds a value raster as a weighted sum of resampled
' landscape rasters, reclassified into classes 0 to 10 inside a results geodatabase named after
' the selection. It then computes zonal statistics of six landscape layers over those classes,
' adds unit-converted fields, joins two lookup rasters, copies the statistics tables into the data
' geodatabase, deletes the scratch rasters and maps the result through ValTransMap. Each
' geodatabase and geoprocessing step is a call on a support object, and the strings those calls
' return are appended to the message box. The help button swaps one of four rich text boxes into
' the right panel of a split container, chosen by helpText, which the combo box clicks set.
Imports System.Windows.Forms
Imports System.IO
Imports ESRI.ArcGIS.ArcMapUI
Imports ESRI.ArcGIS.Framework
Imports ESRI.ArcGIS.Carto
Imports ESRI.ArcGIS.Geodatabase
Imports ESRI.ArcGIS.CartoUI
Imports ESRI.ArcGIS.Geoprocessor
Imports ESRI.ArcGIS.Geometry
Imports ESRI.ArcGIS.esriSystem
Imports ESRI.ArcGIS.DataSourcesGDB
Imports ESRI.ArcGIS.DataManagementTools
Imports ESRI.ArcGIS.Display
Imports ESRI.ArcGIS.SpatialAnalystTools
Imports ESRI.ArcGIS.AnalysisTools
Imports ESRI.ArcGIS.SpatialStatisticsTools
Imports ESRI.ArcGIS.DataSourcesRaster
Imports System.Data
Imports VB = Microsoft.VisualBasic

Public Class ValTransForm

    ''' <summary>
    ''' Names the help text to show: "PubUse", "AttPref" or "ValType" pick a combo box's help, and
    ''' anything else, including the empty string set when help is hidden, picks the general model
    ''' help.
    ''' </summary>
    Public helpText As String

    ''' <summary>
    ''' Each step writes into scratch.gdb or the results geodatabase under names a later step reads,
    ''' so the order matters: the resampled rasters must exist before the extent and the weighted
    ''' sum, and the scratch rasters are deleted only after the reclass and zonal statistics have
    ''' read them.
    ''' </summary>
    Private Sub btn_Run_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btn_Run.Click
        tb_mess.Text = "Process starting " & Now() & vbNewLine
        ' The application stays hidden while processing. The success path and the Catch path make
        ' it visible again before mapping, and so does the exit for an existing results database.
        GlobalMod.m_application.Visible = False
        Dim valueTypeNum As Integer
        Dim RstrNameStats As String
        Dim gp As ESRI.ArcGIS.Geoprocessor.Geoprocessor
        Dim strMsg As String
        Dim ValueType As String
        Dim public_use As String
        Dim per_attitude As String
        ' A fresh support object per run; all file and geoprocessing work below goes through it.
        Dim support As New support
        Dim value_transfer_concat As String
        ' The same ValTransMap instance clears the previous run's layers at the start and adds the
        ' new layers at the end.
        Dim mapValues As New ValTransMap

        'get input values
        public_use = Me.cb_PubUse_Tran.Text
        per_attitude = Me.cb_AttPref_tran.Text
        ValueType = Me.cb_ValType_Tran.Text

        Dim public_use_back As String = Nothing
        Dim user_group_back As String = Nothing
        ' Stays Nothing if no attitude branch below matches, and is passed to MapValTrans in that
        ' state from the Catch block.
        value_transfer_concat = Nothing

        gp = New ESRI.ArcGIS.Geoprocessor.Geoprocessor

        'begin value transfer analysis
        Dim pWorkspaceFact As IWorkspaceFactory = Nothing


        Try

            'remove layers from previous model run
            mapValues.removePrev()

            ' A thrown message ends up in the Catch block, which shows it as "ERROR: ..." and
            ' still runs the mapping and closing steps.
            If ValueType = "" Then
                Throw New System.Exception("A value type must be entered.")

            ElseIf (public_use <> "" And per_attitude = "") Or (public_use = "" And per_attitude <> "") Then
                Throw New System.Exception("Both the public use and the attitude or preference parameters " & _
                "must be selected if either is selected.")

            End If

            'user leaves mapping options blank, fill field with generic options
            If public_use = "" And per_attitude = "" Then
                public_use = "All Surveys"
                per_attitude = "All Surveys"
            End If

            'assign value field names
            Select Case ValueType
                Case "Aesthetic"
                    ' The numbers follow the order of the value type drop-down. valueTypeNum is used
                    ' as the numeric VALUE_TYPE in the coefficient query and as the suffix of the
                    ' results name, e.g. Recreation gives 10.
                    valueTypeNum = 1
                Case "Biodiversity"
                    valueTypeNum = 2
                Case "Cultural"
                    valueTypeNum = 3
                Case "Economic"
                    valueTypeNum = 4
                Case "Future"
                    valueTypeNum = 5
                Case "Historic"
                    valueTypeNum = 6
                Case "Intrinsic"
                    valueTypeNum = 7
                Case "Learning"
                    valueTypeNum = 8
                Case "Life Sustaining"
                    valueTypeNum = 9
                Case "Recreation"
                    valueTypeNum = 10
                Case "Spiritual"
                    valueTypeNum = 11
                Case "Therapeutic"
                    valueTypeNum = 12
            End Select

            'assign public use option abbreviations
            Select Case public_use
                Case "Sightseeing"
                    public_use_back = "SIGHT_SEE"
                Case "Sport Fishing"
                    public_use_back = "SPORT_FISH"
                Case "Non-Motorized Recreation"
                    public_use_back = "NON_MOTOR"
                Case "Sport Hunting"
                    public_use_back = "SPORT_HUNT"
                Case "Helicopter Skiing and Hiking"
                    public_use_back = "HELI_SKI_HIKE"
                Case "Wildlife Viewing and Observing"
                    public_use_back = "WILDLIFE_VIEW"
                Case "Motorized Recreation"
                    public_use_back = "MOTOR"
                Case "Logging for Fuels Reduction"
                    public_use_back = "LOG_FUEL_RED"
                Case "Commercial Mining"
                    public_use_back = "MINING"
                Case "Gathering Forest Products"
                    public_use_back = "GATHERING"
                Case "Logging for Increased Water Collection"
                    public_use_back = "LOG_WATER"
                Case "Oil and Gas Drilling"
                    public_use_back = "OIL_GAS"
                Case "Logging for Wood Products"
                    public_use_back = "LOG_WOOD"
                Case "Commercial Outfitting and Guiding"
                    public_use_back = "OUTFITTING"
                Case "Communication Sites and Utility Easements"
                    public_use_back = "COMM_UTILITY"
                Case "Wilderness"
                    public_use_back = "WILDERNESS"
                Case "Fish and Wildlife Habitat"
                    public_use_back = "HABITAT"
                Case "Other"
                    public_use_back = "OTHER"
            End Select

            'assign attitute or preference fields
            If public_use = "All Surveys" And per_attitude = "All Surveys" Then
                'no attitude or preference was selected
                user_group_back = "All Surveys"
                value_transfer_concat = "ALL_SURVEYS_VT" & valueTypeNum

            ElseIf public_use <> "" And per_attitude = "Favor or Strongly Favor" Then
                user_group_back = per_attitude & " " & public_use
                value_transfer_concat = public_use_back & "_FAVOR_VT" & valueTypeNum

            ElseIf public_use <> "" And per_attitude = "Oppose or Strongly Oppose" Then
                user_group_back = per_attitude & " " & public_use
                value_transfer_concat = public_use_back & "_OPPOSE_VT" & valueTypeNum

            End If

            'create a scratch database
            tb_mess.AppendText(" Creating scratch.gdb " & Now() & vbNewLine)
            ' The returned string of this call is not checked, unlike the results database call
            ' below.
            support.CreateFGDB("scratch.gdb", "Scratch")

            'Call support's module to create a results database and add it to the results pick list
            Dim sResultsPath As String = Nothing 'the path to and name of the results geodatabase

            ' The database is named from value_transfer_concat, e.g. "ALL_SURVEYS_VT1.gdb" for all
            ' surveys with Aesthetic.
            sResultsPath = support.CreateFGDB("" & value_transfer_concat & ".gdb", "Results")

            ' A returned string means the results database was not created and is shown as the
            ' message; Nothing means success.
            If sResultsPath Is Nothing = False Then
                'there was an error when creating the results geodatabase
                tb_mess.AppendText(vbNewLine & sResultsPath & Now() & vbNewLine)
                GlobalMod.m_application.Visible = True
                Exit Sub
            Else
                'the results geodatabase was created
                tb_mess.AppendText(" Creating Results.gdb " & Now() & vbNewLine)
            End If

            Dim ElevStr As String = Nothing
            Dim SlopeStr As String = Nothing
            Dim DTRStr As String = Nothing
            Dim DTWStr As String = Nothing
            Dim IntStr As String = Nothing
            Dim strRemap As String
            Dim rasterCalcInputs As String

            tb_mess.AppendText(" Creating coefficients " & Now() & vbNewLine)
            Dim pQueryFilt As IQueryFilter = New QueryFilter
            ' The text values are quoted and VALUE_TYPE is numeric, e.g. "PUBLIC_USE = 'All
            ' Surveys' and ATTITUDE = 'All Surveys' and VALUE_TYPE = 3" for Cultural.
            pQueryFilt.WhereClause = "PUBLIC_USE = '" & public_use & "' and ATTITUDE = '" & _
            per_attitude & "' and VALUE_TYPE = " & valueTypeNum
            Dim pWS As IFeatureWorkspace = support.openFGDB("/Data/Eco_Soc_Values.gdb")
            Dim pTbl As ITable = pWS.OpenTable("Coefficients")
            Dim pCursor As ESRI.ArcGIS.Geodatabase.ICursor = pTbl.Search(pQueryFilt, False)
            ' Only the first matching row is read. If no row matches, NextRow gives Nothing, the
            ' field reads below raise, and control goes to the Catch block.
            Dim pRow As IRow = pCursor.NextRow()

            ' These strings are put verbatim into the weighted sum as weights.
            ElevStr = pRow.Value(pRow.Fields.FindField("ELEV"))
            SlopeStr = pRow.Value(pRow.Fields.FindField("Slope"))
            DTRStr = pRow.Value(pRow.Fields.FindField("DTR"))
            DTWStr = pRow.Value(pRow.Fields.FindField("DTW"))
            IntStr = pRow.Value(pRow.Fields.FindField("INT"))
            ' The coefficients are already copied into strings, so the cursor and workspace are
            ' released now rather than left to garbage collection.
            If System.Runtime.InteropServices.Marshal.IsComObject(pCursor) Then System.Runtime.InteropServices.Marshal.ReleaseComObject(pCursor)
            If System.Runtime.InteropServices.Marshal.IsComObject(pWS) Then System.Runtime.InteropServices.Marshal.ReleaseComObject(pWS)

            tb_mess.AppendText(" Resampling landscape data " & Now() & vbNewLine)
            ' Later steps read dem_rs, slope_rs, dtr_rs and dtw_rs from scratch.gdb by name, so
            ' these four calls must produce them there.
            strMsg = support.resampleDS("DEM", 450)
            strMsg = strMsg & " " & support.resampleDS("Slope", 450)
            strMsg = strMsg & " " & support.resampleDS("DTR", 450)
            strMsg = strMsg & " " & support.resampleDS("DTW", 450)
            tb_mess.AppendText(strMsg & vbNewLine)

            tb_mess.AppendText(" Creating Extent " & Now() & vbNewLine)
            ' Every DEM_RS cell between -100000 and 100000 becomes 1, giving a constant raster
            ' over the resampled extent. In the weighted sum it is multiplied by the INT
            ' coefficient, so that coefficient acts as a constant term added to each cell.
            strRemap = "-100000 100000 1"
            support.reclass("\Scratch\scratch.gdb\DEM_RS", "\Scratch\scratch.gdb\Extent", strRemap)

            tb_mess.AppendText(" Calculating weighted sum " & Now() & vbNewLine)
            Dim pWeightedSum As New WeightedSum
            ' Each entry is "raster VALUE weight", separated by semicolons; the tool multiplies
            ' each raster's VALUE by its weight and adds them. For example, elevation 2000 with
            ' weight 0.01 contributes 20, and the extent raster adds 1 times the INT coefficient.
            rasterCalcInputs = GlobalMod.HomeDir & "\Scratch\scratch.gdb\dem_rs VALUE " & ElevStr & _
                "; " & GlobalMod.HomeDir & "\Scratch\scratch.gdb\slope_rs VALUE " & SlopeStr & "; " & _
                GlobalMod.HomeDir & "\Scratch\scratch.gdb\dtr_rs VALUE " & DTRStr & "; " & _
                GlobalMod.HomeDir & "\Scratch\scratch.gdb\dtw_rs VALUE " & DTWStr & "; " & _
                GlobalMod.HomeDir & "\Scratch\scratch.gdb\extent VALUE " & IntStr
            pWeightedSum.in_rasters = rasterCalcInputs
            pWeightedSum.out_raster = GlobalMod.HomeDir & "\Scratch\scratch.gdb\Weighted"
            ' The mask is set on this geoprocessor before Execute, so the weighted sum is only
            ' computed inside the feature class named by GlobalMod.SAFCName.
            gp.SetEnvironmentValue("mask", GlobalMod.HomeDir & "\Data\Eco_Soc_Values.gdb\" & GlobalMod.SAFCName)
            gp.Execute(pWeightedSum, Nothing)
            tb_mess.AppendText(gp.GetMessages(Nothing) & vbNewLine)

            tb_mess.AppendText(" Reclassifying weighted grid " & Now() & vbNewLine)
            ' Bins of width 10 centred on multiples of 10: below 5 gives 0, 5 to 14.999999 gives
            ' 1, 37.2 gives 3, and 95 or more gives 10.
            strRemap = _
            "-100000 4.999999 0; 5 14.999999 1; 15 24.999999 2; 25 34.999999 3; 35 44.999999 4; 45 54.999999 5; " & _
            "55 64.999999 6; 65 74.999999 7; 75 84.999999 8; 85 94.999999 9; 95 100000 10;"
            ' The classified raster is named after the value type inside the results geodatabase,
            ' e.g. \Results\ALL_SURVEYS_VT10.gdb\Recreation, and it is the only raster of the run
            ' that is kept.
            strMsg = support.reclass("\Scratch\scratch.gdb\Weighted", "\Results\" & value_transfer_concat & _
            ".gdb\" & ValueType, strRemap)
            tb_mess.AppendText(strMsg & vbNewLine)

            'Setting up environment
            'start zonal statistics
            tb_mess.AppendText(" Creating zonal statistics " & Now() & vbNewLine)
            ' The classified raster is the zone input, and its path is also the prefix of each
            ' statistics table, e.g. ...\RecreationelevStats.
            RstrNameStats = "\Results\" & value_transfer_concat & ".gdb\" & ValueType
            'this is the full name of the zonal geometry
            strMsg = support.zonStatTbl("\Data\Eco_Soc_Values.gdb\DEM", RstrNameStats & "elevStats", RstrNameStats)
            strMsg = strMsg & " " & support.zonStatTbl("\Data\Eco_Soc_Values.gdb\Slope", RstrNameStats & "slopeStats", RstrNameStats)
            strMsg = strMsg & " " & support.zonStatTbl("\Data\Eco_Soc_Values.gdb\DTR", RstrNameStats & "dtrStats", RstrNameStats)
            strMsg = strMsg & " " & support.zonStatTbl("\Data\Eco_Soc_Values.gdb\DTW", RstrNameStats & "dtwStats", RstrNameStats)
            strMsg = strMsg & " " & support.zonStatTbl("\Data\Eco_Soc_Values.gdb\Landform", RstrNameStats & "landformStats", RstrNameStats)
            strMsg = strMsg & " " & support.zonStatTbl("\Data\Eco_Soc_Values.gdb\LULC", RstrNameStats & "LULCStats", RstrNameStats)
            tb_mess.AppendText(strMsg & vbNewLine)

            Dim FeetPerMeter As Double = 3.2808399   ' conversion factor 1 meter = 3.2808399 feet, m to ft
            Dim MilesPerMeter As Double = 0.000621371192  ' conversion factor 1 meter = 0.000621371192 miles, m to mi
            ' Only the elevation and DTW tables get a feet field and only the DTR table a miles
            ' field; each call gets the conversion factor for its field.
            strMsg = support.addFld(RstrNameStats & "elevStats", "Mean_Feet", "Double", FeetPerMeter)
            strMsg = strMsg & " " & support.addFld(RstrNameStats & "dtrStats", "Mean_Miles", "Double", MilesPerMeter)
            strMsg = strMsg & " " & support.addFld(RstrNameStats & "dtwStats", "Mean_Feet", "Double", FeetPerMeter)
            tb_mess.AppendText(strMsg & vbNewLine)

            ' Landform and LULC are summarised by their Majority value, which is joined to the
            ' "value" field of the source raster.
            strMsg = support.joinTbl(RstrNameStats & "LandformStats", "Majority", "\Data\Eco_Soc_Values.gdb\Landform", "value")
            strMsg = strMsg & " " & support.joinTbl(RstrNameStats & "LULCStats", "Majority", "\Data\Eco_Soc_Values.gdb\LULC", "value")
            tb_mess.AppendText(strMsg & vbNewLine)

            ' The destination names in the data geodatabase are fixed and do not include the
            ' selection, unlike the results geodatabase name.
            strMsg = support.copyToSrc(RstrNameStats & "elevStats", "\Data\Eco_Soc_Values.gdb\ElevStats")
            strMsg = strMsg & " " & support.copyToSrc(RstrNameStats & "dtrStats", "\Data\Eco_Soc_Values.gdb\dtrStats")
            strMsg = strMsg & " " & support.copyToSrc(RstrNameStats & "dtwStats", "\Data\Eco_Soc_Values.gdb\dtwStats")
            strMsg = strMsg & " " & support.copyToSrc(RstrNameStats & "SlopeStats", "\Data\Eco_Soc_Values.gdb\SlopeStats")
            strMsg = strMsg & " " & support.copyToSrc(RstrNameStats & "LandformStats", "\Data\Eco_Soc_Values.gdb\LandformStats")
            strMsg = strMsg & " " & support.copyToSrc(RstrNameStats & "LULCStats", "\Data\Eco_Soc_Values.gdb\LULCStats")
            tb_mess.AppendText(strMsg & vbNewLine)

            tb_mess.AppendText(" Deleting Scratch Files " & vbNewLine)
            ' Removes the four resampled rasters plus the weighted and extent rasters once nothing
            ' later reads them.
            strMsg = support.DeleteGeoDB("dem_rs")
            strMsg = strMsg & " " & support.DeleteGeoDB("slope_rs")
            strMsg = strMsg & " " & support.DeleteGeoDB("dtw_rs")
            strMsg = strMsg & " " & support.DeleteGeoDB("dtr_rs")
            strMsg = strMsg & " " & support.DeleteGeoDB("weighted")
            strMsg = strMsg & " " & support.DeleteGeoDB("extent")
            tb_mess.AppendText(strMsg & vbNewLine)

            ' Made visible before mapping so the added layers show in the application.
            GlobalMod.m_application.Visible = True

            mapValues.MapValTrans(user_group_back, value_transfer_concat, ValueType)
            tb_mess.Focus()
            tb_mess.AppendText(" Value Transfer Mapping Transfer Model finished " & Now() & vbNewLine)
            ' The button keeps the cancel handler; only its label and colour change to show the
            ' run has ended.
            Me.bt_Cancel.Text = "Close"
            Me.bt_Cancel.ForeColor = Color.Red

            'Release the gdbs
            Dim strFileGDB As String = GlobalMod.HomeDir & "\Scratch\scratch.gdb"
            pWorkspaceFact = New FileGDBWorkspaceFactory
            Dim workspace2 As IRasterWorkspaceEx
            workspace2 = pWorkspaceFact.OpenFromFile(strFileGDB, 0)
            pWorkspaceFact = Nothing
            workspace2 = Nothing

            GC.Collect()

        Catch ex As Exception
            MsgBox("ERROR: " & ex.Message)
            GlobalMod.m_application.Visible = True
            mapValues.MapValTrans(user_group_back, value_transfer_concat, ValueType)
            tb_mess.Focus()
            tb_mess.AppendText(" Value Transfer Mapping Transfer Model finished " & Now() & vbNewLine)
            Me.bt_Cancel.Text = "Close"
            Me.bt_Cancel.ForeColor = Color.Red

            Dim strFileGDB As String = GlobalMod.HomeDir & "\Scratch\scratch.gdb"
            pWorkspaceFact = New FileGDBWorkspaceFactory
            Dim workspaceEx As IRasterWorkspaceEx
            workspaceEx = pWorkspaceFact.OpenFromFile(strFileGDB, 0)

            'Release raster dataset and workspace
            pWorkspaceFact = Nothing

            GC.Collect()
        Finally
            ' Runs on every path, including the early Exit Sub when the results database was not
            ' created.
            gp = Nothing
        End Try
    End Sub

    ''' <summary>
    ''' Used both to cancel before a run and, once relabelled "Close", to close afterwards.
    ''' </summary>
    Private Sub bt_Cancel_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles bt_Cancel.Click
        DialogResult = Windows.Forms.DialogResult.Cancel
        Me.Close()
    End Sub
    ''' <summary>
    ''' Toggles the help panel. Showing widens the form from 375 to 700 and adds the box chosen by
    ''' helpText after removing the other three. Hiding removes all four boxes, collapses the panel
    ''' and shrinks the form.
    ''' </summary>
    Private Sub bt_help_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles bt_help.Click
        If SplitContainer1.Panel2Collapsed = True Then
            Me.bt_help.Text = "Hide Help"
            SplitContainer1.Panel2Collapsed = False
            Me.Size = New Size(700, 420)
            SplitContainer1.Size = New Size(687, 387)
            SplitContainer1.SplitterDistance = 362
            SplitContainer1.SplitterWidth = 2
            ' Removing the other three boxes first leaves only one help box in the panel at a
            ' time.
            If helpText = "PubUse" Then
                SplitContainer1.Panel2.Controls.Remove(Me.tb_Model_Tran)
                SplitContainer1.Panel2.Controls.Remove(Me.tb_attPref_Tran)
                SplitContainer1.Panel2.Controls.Remove(Me.tb_ValType_Tran)
                SplitContainer1.Panel2.Controls.Add(Me.tb_pubUse_Tran)
            ElseIf helpText = "AttPref" Then
                SplitContainer1.Panel2.Controls.Remove(Me.tb_Model_Tran)
                SplitContainer1.Panel2.Controls.Remove(Me.tb_pubUse_Tran)
                SplitContainer1.Panel2.Controls.Remove(Me.tb_ValType_Tran)
                SplitContainer1.Panel2.Controls.Add(Me.tb_attPref_Tran)
            ElseIf helpText = "ValType" Then
                SplitContainer1.Panel2.Controls.Remove(Me.tb_Model_Tran)
                SplitContainer1.Panel2.Controls.Remove(Me.tb_pubUse_Tran)
                SplitContainer1.Panel2.Controls.Remove(Me.tb_attPref_Tran)
                SplitContainer1.Panel2.Controls.Add(Me.tb_ValType_Tran)
            Else
                SplitContainer1.Panel2.Controls.Remove(Me.tb_pubUse_Tran)
                SplitContainer1.Panel2.Controls.Remove(Me.tb_attPref_Tran)
                SplitContainer1.Panel2.Controls.Remove(Me.tb_ValType_Tran)
                SplitContainer1.Panel2.Controls.Add(Me.tb_Model_Tran)
            End If
        Else
            Me.bt_help.Text = "Show Help"
            SplitContainer1.Panel2.Controls.Remove(Me.tb_pubUse_Tran)
            SplitContainer1.Panel2.Controls.Remove(Me.tb_attPref_Tran)
            SplitContainer1.Panel2.Controls.Remove(Me.tb_Model_Tran)
            SplitContainer1.Panel2.Controls.Remove(Me.tb_ValType_Tran)
            ' Cleared so the next show gives the general model help unless a combo box is clicked
            ' first.
            helpText = ""
            SplitContainer1.Panel2Collapsed = True
            Me.Size = New Size(375, 420)
            SplitContainer1.Size = New Size(360, 387)
        End If
    End Sub
    ''' <summary>
    ''' If the panel is open the box is swapped at once; if it is closed the choice is kept in
    ''' helpText for the next show. The other two combo box handlers below follow the same pattern.
    ''' </summary>
    Private Sub cb_PubUse_Tran_MouseClick(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles cb_PubUse_Tran.MouseClick
        helpText = "PubUse"
        If SplitContainer1.Panel2Collapsed = False Then
            SplitContainer1.Panel2.Controls.Remove(Me.tb_Model_Tran)
            SplitContainer1.Panel2.Controls.Remove(Me.tb_attPref_Tran)
            SplitContainer1.Panel2.Controls.Remove(Me.tb_ValType_Tran)
            SplitContainer1.Panel2.Controls.Add(Me.tb_pubUse_Tran)
        End If
    End Sub
    Private Sub cb_AttPref_tran_MouseClick(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles cb_AttPref_tran.MouseClick
        helpText = "AttPref"
        If SplitContainer1.Panel2Collapsed = False Then
            SplitContainer1.Panel2.Controls.Remove(Me.tb_Model_Tran)
            SplitContainer1.Panel2.Controls.Remove(Me.tb_pubUse_Tran)
            SplitContainer1.Panel2.Controls.Remove(Me.tb_ValType_Tran)
            SplitContainer1.Panel2.Controls.Add(Me.tb_attPref_Tran)
        End If
    End Sub
    Private Sub cb_ValType_Tran_MouseClick(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles cb_ValType_Tran.MouseClick
        helpText = "ValType"
        If SplitContainer1.Panel2Collapsed = False Then
            SplitContainer1.Panel2.Controls.Remove(Me.tb_Model_Tran)
            SplitContainer1.Panel2.Controls.Remove(Me.tb_pubUse_Tran)
            SplitContainer1.Panel2.Controls.Remove(Me.tb_attPref_Tran)
            SplitContainer1.Panel2.Controls.Add(Me.tb_ValType_Tran)
        End If
    End Sub

    ''' <summary>
    ''' Formats the help boxes once at load: headings are bolded by fixed character counts, and list
    ''' items are located by searching their text.
    ''' </summary>
    Private Sub ValTransForm_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load

        'Format pub_use section
        Me.tb_pubUse_Tran.Select(0, 21)
        Me.tb_pubUse_Tran.SelectionFont = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        ' Everything from the first "Sightseeing" to the end of the text becomes a single
        ' indented, bulleted block.
        Me.tb_pubUse_Tran.Select(Me.tb_pubUse_Tran.Find("Sightseeing"), Me.tb_pubUse_Tran.Text.Length)
        Me.tb_pubUse_Tran.SelectionCharOffset = 20
        Me.tb_pubUse_Tran.SelectionBullet = True
        Me.tb_pubUse_Tran.SelectionIndent = 20

        'Format AttPref section
        Me.tb_attPref_Tran.Select(0, 33)
        Me.tb_attPref_Tran.SelectionFont = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))

        'Format ValType section
        Me.tb_ValType_Tran.Select(0, 10)
        Me.tb_ValType_Tran.SelectionFont = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        ' Each item runs from its word to one character before the next item's word. Example:
        ' Aesthetic at 100 and Biodiversity at 180 select 79 characters from 100. This depends on
        ' every word appearing in this order.
        Me.tb_ValType_Tran.Select(Me.tb_ValType_Tran.Find("Aesthetic"), Me.tb_ValType_Tran.Find("Biodiversity") - Me.tb_ValType_Tran.Find("Aesthetic") - 1)
        Me.tb_ValType_Tran.SelectionBullet = True
        Me.tb_ValType_Tran.SelectionIndent = 20
        Me.tb_ValType_Tran.Select(Me.tb_ValType_Tran.Find("Biodiversity"), Me.tb_ValType_Tran.Find("Cultural") - Me.tb_ValType_Tran.Find("Biodiversity") - 1)
        Me.tb_ValType_Tran.SelectionBullet = True
        Me.tb_ValType_Tran.SelectionIndent = 20
        Me.tb_ValType_Tran.Select(Me.tb_ValType_Tran.Find("Cultural"), Me.tb_ValType_Tran.Find("Economic") - Me.tb_ValType_Tran.Find("Cultural") - 1)
        Me.tb_ValType_Tran.SelectionBullet = True
        Me.tb_ValType_Tran.SelectionIndent = 20
        Me.tb_ValType_Tran.Select(Me.tb_ValType_Tran.Find("Economic"), Me.tb_ValType_Tran.Find("Future") - Me.tb_ValType_Tran.Find("Economic") - 1)
        Me.tb_ValType_Tran.SelectionBullet = True
        Me.tb_ValType_Tran.SelectionIndent = 20
        Me.tb_ValType_Tran.Select(Me.tb_ValType_Tran.Find("Future"), Me.tb_ValType_Tran.Find("Historic") - Me.tb_ValType_Tran.Find("Future") - 1)
        Me.tb_ValType_Tran.SelectionBullet = True
        Me.tb_ValType_Tran.SelectionIndent = 20
        Me.tb_ValType_Tran.Select(Me.tb_ValType_Tran.Find("Historic"), Me.tb_ValType_Tran.Find("Intrinsic") - Me.tb_ValType_Tran.Find("Historic") - 1)
        Me.tb_ValType_Tran.SelectionBullet = True
        Me.tb_ValType_Tran.SelectionIndent = 20
        Me.tb_ValType_Tran.Select(Me.tb_ValType_Tran.Find("Intrinsic"), Me.tb_ValType_Tran.Find("Learning") - Me.tb_ValType_Tran.Find("Intrinsic") - 1)
        Me.tb_ValType_Tran.SelectionBullet = True
        Me.tb_ValType_Tran.SelectionIndent = 20
        Me.tb_ValType_Tran.Select(Me.tb_ValType_Tran.Find("Learning"), Me.tb_ValType_Tran.Find("Life Sustaining") - Me.tb_ValType_Tran.Find("Learning") - 1)
        Me.tb_ValType_Tran.SelectionBullet = True
        Me.tb_ValType_Tran.SelectionIndent = 20
        Me.tb_ValType_Tran.Select(Me.tb_ValType_Tran.Find("Life Sustaining"), Me.tb_ValType_Tran.Find("Recreation") - Me.tb_ValType_Tran.Find("Life Sustaining") - 1)
        Me.tb_ValType_Tran.SelectionBullet = True
        Me.tb_ValType_Tran.SelectionIndent = 20
        Me.tb_ValType_Tran.Select(Me.tb_ValType_Tran.Find("Recreation"), Me.tb_ValType_Tran.Find("Spiritual") - Me.tb_ValType_Tran.Find("Recreation") - 1)
        Me.tb_ValType_Tran.SelectionBullet = True
        Me.tb_ValType_Tran.SelectionIndent = 20
        Me.tb_ValType_Tran.Select(Me.tb_ValType_Tran.Find("Spiritual"), Me.tb_ValType_Tran.Find("Therapeutic") - Me.tb_ValType_Tran.Find("Spiritual") - 1)
        Me.tb_ValType_Tran.SelectionBullet = True
        Me.tb_ValType_Tran.SelectionIndent = 20
        ' The last item has no following word, so it runs to the end of the text.
        Me.tb_ValType_Tran.Select(Me.tb_ValType_Tran.Find("Therapeutic"), Me.tb_ValType_Tran.TextLength - Me.tb_ValType_Tran.Find("Therapeutic"))
        Me.tb_ValType_Tran.SelectionBullet = True
        Me.tb_ValType_Tran.SelectionIndent = 20


        'Format Model_tran
        Me.tb_Model_Tran.Select(0, 28)
        Me.tb_Model_Tran.SelectionFont = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))


    End Sub

    ''' <summary>
    ''' Opens the help page with the program associated with .htm files, using a path relative to
    ''' GlobalMod.HomeDir.
    ''' </summary>
    Private Sub btn_VTtoolHelp_MouseClick(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles btn_VTtoolHelp.MouseClick
        'open help for value transfer tool
        System.Diagnostics.Process.Start(GlobalMod.HomeDir & "\Doc\help\helpValTrans.htm")
    End Sub

End Class
