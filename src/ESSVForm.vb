' Runs a survey-value mapping model from two combo box choices and manages a collapsible help
' panel. The Run handler checks the choices, turns the public use label into a field code, and
' builds a where clause from the attitude choice. It then calls a fixed chain of support methods
' that write to a scratch geodatabase and to a results geodatabase named from the choices,
' appending each returned message to the rich text box. Clicking a combo box records which help
' text to show in helpText, and the help button swaps that text box into the second panel and
' resizes the form. Load bolds the heading of each help text.
Imports ESRI.ArcGIS.ArcMapUI
Imports ESRI.ArcGIS.Geodatabase
Imports ESRI.ArcGIS.Framework
Imports ESRI.ArcGIS.Carto
Imports ESRI.ArcGIS.Geometry
Imports ESRI.ArcGIS.esriSystem
Imports ESRI.ArcGIS.Geoprocessor
Public Class ESSVForm
    'Declarations
    Public helpText As String = Nothing
    ''' <summary>
    ''' Each support call reads datasets that an earlier call wrote, so the order of steps must be
    ''' kept. For example, sumValAllocSel reads the ValueAllocationSelect written by the chosen
    ''' branch, and cluster reads PointsValueSelect.
    ''' </summary>
    Private Sub btn_Run_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btn_Run.Click
        rtb_mess_essv.AppendText("Process starting " & Now & vbNewLine)
        ' The application window stays hidden while the model runs. It is shown again at the end
        ' of the Try on success and in the Catch on failure.
        m_application.Visible = False
        Dim gp As Geoprocessor
        Dim msg As String
        Dim supp As New support
        'Set new objects
        Dim PubUse As String = cb_PubUse.Text
        Dim AttPref As String = cb_AttPref.Text
        Dim ssvidNm As String = Nothing
        Dim vmm As New VMMMap
        gp = New Geoprocessor

        Try

            'clear standalone layers
            'CLEARS ALL PREVIOUS LAYERS FROM CURRENT MAP
            vmm.removePrev()
            ' Removes at most one table named ClusterStats from pSVMap. The loop's upper bound is
            ' fixed when the loop starts, so Exit For keeps it from indexing past the shrunken
            ' collection after a removal.
            Dim pStTabColl2 As IStandaloneTableCollection = pSVMap
            Dim j As Integer
            Dim pStTab As IStandaloneTable
            For j = 0 To pStTabColl2.StandaloneTableCount - 1
                pStTab = pStTabColl2.StandaloneTable(j)
                If pStTab.Name = "ClusterStats" Then
                    pStTabColl2.RemoveStandaloneTable(pStTab)
                    Exit For
                End If
            Next
            ' Throws when exactly one of the two boxes has a value. Both empty runs the
            ' all-surveys case, and both filled runs one of the attitude branches.
            If (Not PubUse = "" And AttPref = "") Or (PubUse = "" And Not AttPref = "") _
            Then Throw New Exception("Both the public use and the attitude or preference parameters must be selected if either is selected.")

            ' Maps the display label to the field name used in the where clauses below. A label
            ' not listed here leaves ssvidNm as Nothing.
            Select Case PubUse
                Case Is = "Sightseeing"
                    ssvidNm = "SIGHT_SEE"
                Case Is = "Sport Fishing"
                    ssvidNm = "SPORT_FISH"
                Case Is = "Non-Motorized Recreation"
                    ssvidNm = "NON_MOTOR"
                Case Is = "Sport Hunting"
                    ssvidNm = "SPORT_HUNT"
                Case Is = "Helicopter Skiing and Hiking"
                    ssvidNm = "HELI_SKI_HIKE"
                Case Is = "Wildlife Viewing and Observing"
                    ssvidNm = "WILDLIFE_VIEW"
                Case Is = "Motorized Recreation"
                    ssvidNm = "MOTOR"
                Case Is = "Logging for Fuels Reduction"
                    ssvidNm = "LOG_FUEL_RED"
                Case Is = "Commercial Mining"
                    ssvidNm = "MINING"
                Case Is = "Gathering Forest Products"
                    ssvidNm = "GATHERING"
                Case Is = "Logging for Increased Water Collection"
                    ssvidNm = "LOG_WATER"
                Case Is = "Oil and Gas Drilling"
                    ssvidNm = "OIL_GAS"
                Case Is = "Logging for Wood Products"
                    ssvidNm = "LOG_WOOD"
                Case Is = "Commercial Outfitting and Guiding"
                    ssvidNm = "OUTFITTING"
                Case Is = "Communication Sites and Utility Easements"
                    ssvidNm = "COMM_UTILITY"
                Case Is = "Wilderness"
                    ssvidNm = "WILDERNESS"
                Case Is = "Fish and Wildlife Habitat"
                    ssvidNm = "HABITAT"
                Case Is = "Other"
                    ssvidNm = "OTHER"
            End Select
            'prints name of geodatabase scratch gdb that is created
            rtb_mess_essv.AppendText(" Creating Scratch\scratch.gdb " & Now & vbNewLine)

            ' The scratch geodatabase has to exist before the following calls write layers and
            ' views into it. This call's returned message is not logged, unlike the later calls.
            supp.CreateFGDB("scratch.gdb", "Scratch")

            'Create Survey Points point layer
            msg = supp.CrtLyr("\Data\Eco_Soc_Values.gdb\Survey_Points", "SURVEY_ID", "\Data\Eco_Soc_Values.gdb\Uses", "SURVEY_ID", "\Scratch\scratch.gdb\SurveyPointsLayer")
            rtb_mess_essv.AppendText(msg & vbNewLine)
            msg = supp.CrtView("\Data\Eco_Soc_Values.gdb\Value_Allocation", "\Scratch\scratch.gdb\ValueAllocationView")           'Create value allocation view
            rtb_mess_essv.AppendText(msg & vbNewLine)
            ' Joins Uses on SURVEY_ID, the same key the survey point layer was built on just
            ' above.
            msg = supp.AddJn(HomeDir + "\Scratch\scratch.gdb\ValueAllocationView", "SURVEY_ID", "\Data\Eco_Soc_Values.gdb\Uses", "SURVEY_ID")           'join uses table to value allocation view
            rtb_mess_essv.AppendText(msg & vbNewLine)

            'apply where clause logic
            'first case none of the fields need a where clause
            Dim strWhere As String = Nothing
            ' With neither choice made, strWhere stays Nothing for both selections and the results
            ' go to ALL_SURVEYS.gdb. In every branch subGrp is only assigned, never read, in this
            ' form.
            If PubUse = "" And AttPref = "" Then
                subGrp = "All Surveys"
                resGDBName = "ALL_SURVEYS"

                msg = supp.CreateFGDB(resGDBName & ".gdb", "Results")
                rtb_mess_essv.AppendText(msg & vbNewLine)

                'Select survey points
                msg = supp.selSurvPnts("\Scratch\scratch.gdb\SurveyPointsLayer", "\Results\" & resGDBName & ".gdb\PointsSelect", strWhere)
                rtb_mess_essv.AppendText(msg & vbNewLine)

                'Select value allocation 
                msg = supp.selValAlloc("\Scratch\scratch.gdb\ValueAllocationView", "\Results\" & resGDBName & ".gdb\ValueAllocationSelect", strWhere)
                rtb_mess_essv.AppendText(msg & vbNewLine)

            ElseIf Not PubUse = "" And AttPref = "Favor or Strongly Favor" Then
                'marked by the user. Ends up giving a result such as "all surveys that found sight seeing important and factor or strongly favored it"
                subGrp = AttPref & " " & PubUse
                'equals something like "SIGHT_SEE_FAVOR"
                resGDBName = ssvidNm & "_FAVOR"
                ' Worked example: "Sightseeing" gives ssvidNm SIGHT_SEE, the clause "SIGHT_SEE = 1
                ' or SIGHT_SEE = 2", and the results geodatabase SIGHT_SEE_FAVOR.gdb.
                strWhere = (ssvidNm & " = 1 or " & ssvidNm & " = 2")
                msg = supp.CreateFGDB(resGDBName & ".gdb", "Results")
                rtb_mess_essv.AppendText(msg & vbNewLine)
                'Select survey points
                msg = supp.selSurvPnts("\Scratch\scratch.gdb\SurveyPointsLayer", "\Results\" & resGDBName & ".gdb\PointsSelect", strWhere)
                rtb_mess_essv.AppendText(msg & vbNewLine)

                'Select value allocation 
                msg = supp.selValAlloc("\Scratch\scratch.gdb\ValueAllocationView", "\Results\" & resGDBName & ".gdb\ValueAllocationSelect", strWhere)
                rtb_mess_essv.AppendText(msg & vbNewLine)

            ElseIf Not PubUse = "" And AttPref = "Oppose or Strongly Oppose" Then
                subGrp = AttPref & " " & PubUse
                resGDBName = ssvidNm & "_OPPOSE"
                ' Oppose selects codes 4 and 5 and favor selects codes 1 and 2, so a code of 3 is
                ' picked up by neither branch.
                strWhere = (ssvidNm & " = 4 or " & ssvidNm & " = 5")
                msg = supp.CreateFGDB(resGDBName & ".gdb", "Results")
                rtb_mess_essv.AppendText(msg & vbNewLine)

                'Select survey points
                msg = supp.selSurvPnts("\Scratch\scratch.gdb\SurveyPointsLayer", "\Results\" & resGDBName & ".gdb\PointsSelect", strWhere)
                rtb_mess_essv.AppendText(msg & vbNewLine)

                'Select value allocation 
                msg = supp.selValAlloc("\Scratch\scratch.gdb\ValueAllocationView", "\Results\" & resGDBName & ".gdb\ValueAllocationSelect", strWhere)
                rtb_mess_essv.AppendText(msg & vbNewLine)

            End If

            'Summary statistics based on amount of value and based on Values Per Acre
            msg = supp.sumValAllocSel("\Results\" & resGDBName & ".gdb\ValueAllocationSelect", "\Scratch\scratch.gdb\ValueAllocationStats")
            ' From here on all branches share one path, and every step depends on resGDBName
            ' having been set by the branch above.
            rtb_mess_essv.AppendText(msg & vbNewLine)

            'Add Join Pt Sec and Sum Stats
            msg = supp.CrtView("\Scratch\scratch.gdb\ValueAllocationStats", "\Scratch\scratch.gdb\ValueAllocationStatsView")
            ' The summary table is wrapped in a view so it can be joined to PointsSelect.
            ' PointsSelect is passed by layer name rather than by path, and the join matches value
            ' type fields.
            rtb_mess_essv.AppendText(msg & vbNewLine)


            'join sumstats to PointsSelect
            msg = supp.AddJn("PointsSelect", "survey_points_VALUE_TYPE", "\Scratch\scratch.gdb\ValueAllocationStatsView", "Value_Allocation_VALUE_TYPE")
            rtb_mess_essv.AppendText(msg & vbNewLine)


            ' Writes PointsValueSelect, which both the kernel density step and the cluster step
            ' below read.
            msg = supp.selPntVals("\Scratch\scratch.gdb\PointsValue", "\Scratch\scratch.gdb\PointsValueSelect", "PointsSelect")
            rtb_mess_essv.AppendText(msg & vbNewLine)

            ' Weights the density by SUM_Value_Allocation_AMOUNT, a summary field brought in by
            ' the join above. The next step reads the result as scratch KernelD.
            msg = supp.genKernDens("\Scratch\scratch.gdb\PointsValueSelect", "SUM_Value_Allocation_AMOUNT")
            rtb_mess_essv.AppendText(msg & vbNewLine)

            ' Zonal statistics over the Extent dataset are written to scratch Max, which maxGrid
            ' reads next to build MaxAll, sqrtMax and MaxGrid.
            msg = supp.zonStat("\Data\Eco_Soc_Values.gdb\Extent", "\Scratch\scratch.gdb\KernelD", "\Scratch\scratch.gdb\Max")
            rtb_mess_essv.AppendText(msg & vbNewLine)

            '   -Creates raster to standarize the Max cell size
            msg = supp.maxGrid("\Scratch\scratch.gdb\Max", "\Scratch\scratch.gdb\MaxAll", "\Scratch\scratch.gdb\sqrtMax", "\Scratch\scratch.gdb\MaxGrid")
            rtb_mess_essv.AppendText(msg & vbNewLine)

            'cluster and outlier analysis

            msg = supp.cluster("\Scratch\scratch.gdb\PointsValueSelect", "\Results\" & resGDBName & ".gdb", "\Data\Eco_Soc_Values.gdb\Cluster_Stats_Temp")
            ' Writes its output into the results geodatabase picked by the branch above, using
            ' Cluster_Stats_Temp from the data geodatabase.
            rtb_mess_essv.AppendText(msg & vbNewLine)

            'delete tables that are no longer needed
            msg = supp.delTbls()
            ' Cleanup runs only after every step has succeeded. On failure the Catch skips it, so
            ' scratch outputs from the steps already run remain.
            rtb_mess_essv.AppendText(msg & " " & Now & vbNewLine)

            m_application.Visible = True

            'sets the bar back on focus
            rtb_mess_essv.Focus()
            rtb_mess_essv.AppendText(" ESSV Model finished " & Now & vbNewLine)
            ' After a successful run the Cancel button reads Close in red. Its click handler still
            ' returns DialogResult.Cancel.
            bt_Cancel.Text = "Close"
            bt_Cancel.ForeColor = System.Drawing.Color.Red
        Catch ex As Exception
            ' Any exception, including the validation above, stops the rest of the chain and
            ' reports only ex.Message.
            MsgBox("ERROR: " & ex.Message)
            m_application.Visible = True
        Finally
            gp = Nothing

        End Try

    End Sub


    ''' <summary>
    ''' The panel's collapsed state decides whether this click shows or hides help. Showing widens
    ''' the form to 700, and hiding shrinks it back to 375.
    ''' </summary>
    Private Sub bt_help_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles bt_help.Click
        If SplitContainer1.Panel2Collapsed = True Then
            'show help
            bt_help.Text = "Hide Help"
            SplitContainer1.Panel2Collapsed = False
            Me.Size = New Size(700, 420)
            SplitContainer1.Size = New Size(687, 367)
            SplitContainer1.SplitterDistance = 362
            SplitContainer1.SplitterWidth = 2
            ' Removes the other two text boxes before adding the chosen one, so the panel holds
            ' only one help text at a time.
            If helpText = "PubUse" Then
                SplitContainer1.Panel2.Controls.Remove(tb_Model)
                SplitContainer1.Panel2.Controls.Remove(tb_attPref)
                SplitContainer1.Panel2.Controls.Add(tb_pubUse)
            ElseIf helpText = "AttPref" Then
                SplitContainer1.Panel2.Controls.Remove(tb_Model)
                SplitContainer1.Panel2.Controls.Remove(tb_pubUse)
                SplitContainer1.Panel2.Controls.Add(tb_attPref)
            Else
                SplitContainer1.Panel2.Controls.Remove(tb_pubUse)
                SplitContainer1.Panel2.Controls.Remove(tb_attPref)
                SplitContainer1.Panel2.Controls.Add(tb_Model)
            End If

        Else
            'hide help
            bt_help.Text = "Show Help"
            SplitContainer1.Panel2.Controls.Remove(tb_pubUse)
            SplitContainer1.Panel2.Controls.Remove(tb_attPref)
            SplitContainer1.Panel2.Controls.Remove(tb_Model)
            ' Resetting helpText means the next Show Help opens the model text unless a combo box
            ' is clicked first.
            helpText = ""
            SplitContainer1.Panel2Collapsed = True
            Me.Size = New Size(375, 420)
            SplitContainer1.Size = New Size(360, 367)

        End If
    End Sub


    ''' <summary>
    ''' The choice is recorded even while help is hidden, so the next Show Help opens this text. If
    ''' help is already open, the text is swapped at once.
    ''' </summary>
    Private Sub cb_PubUse_MouseClick(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles cb_PubUse.MouseClick
        helpText = "PubUse"
        If Not SplitContainer1.Panel2Collapsed Then
            SplitContainer1.Panel2.Controls.Remove(tb_Model)
            SplitContainer1.Panel2.Controls.Remove(tb_attPref)
            SplitContainer1.Panel2.Controls.Add(tb_pubUse)
        End If
    End Sub

    ''' <summary>
    ''' Same as the public use handler, but records and shows the attitude or preference text.
    ''' </summary>
    Private Sub cb_AttPref_MouseClick(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles cb_AttPref.MouseClick
        helpText = "AttPref"
        If Not SplitContainer1.Panel2Collapsed Then
            SplitContainer1.Panel2.Controls.Remove(tb_Model)
            SplitContainer1.Panel2.Controls.Remove(tb_pubUse)
            SplitContainer1.Panel2.Controls.Add(tb_attPref)
        End If
    End Sub

    Private Sub bt_Cancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles bt_Cancel.Click
        ' DialogResult is set before Close so a caller that opened the form with ShowDialog gets
        ' Cancel, even after a successful run.
        Me.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.Close()
    End Sub

    Private Sub ESSVForm_Load(sender As System.Object, e As System.EventArgs) Handles MyBase.Load

        ' Bolds the first 21 characters, then bullets and indents everything from the first
        ' "Sightseeing" to the end of the text.
        tb_pubUse.[Select](0, 21)
        tb_pubUse.SelectionFont = New System.Drawing.Font("Microsoft Sans Serif", 8.25F, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        tb_pubUse.[Select](tb_pubUse.Find("Sightseeing"), tb_pubUse.Text.Length)
        tb_pubUse.SelectionCharOffset = 20
        tb_pubUse.SelectionBullet = True
        tb_pubUse.SelectionIndent = 20

        ' Only the first 33 characters of the attitude text and the first 38 of the model text are
        ' bolded, with no bullets.
        tb_attPref.[Select](0, 33)
        tb_attPref.SelectionFont = New System.Drawing.Font("Microsoft Sans Serif", 8.25F, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))

        tb_Model.[Select](0, 38)
        tb_Model.SelectionFont = New System.Drawing.Font("Microsoft Sans Serif", 8.25F, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))


    End Sub

    Private Sub bt_toolHelp_MouseClick(ByVal sender As Object, _
                                   ByVal e As System.Windows.Forms.MouseEventArgs) _
                                   Handles bt_toolHelp.MouseClick

        ' Opens the HTML help under HomeDir through the shell, so the system's default handler for
        ' .htm files displays it.
        System.Diagnostics.Process.Start(HomeDir & "\Doc\help\helpESSV.htm")
    End Sub
End Class
