' Runs one value type of a value-mapping model as a Windows form, and switches its help panel. The
' run button hides the host application. It builds a value-index grid and a ×100 copy of it in a
' results geodatabase named resGDBName. It then builds zonal-statistics tables over the source
' rasters, adds unit-converted fields, joins lookup tables, and copies tables back to the data
' geodatabase. It deletes the temporary tables, shows the application again and calls ValMapping.
' All paths are relative strings passed to the support methods, and the form-level helpText
' records which help text the user last asked for.
Imports ESRI.ArcGIS.DataSourcesGDB
Imports ESRI.ArcGIS.Geodatabase
Public Class VMMForm

    ''' <summary>
    ''' Holds Nothing at start, "ValType" after the value-type combo is clicked, and "" after help
    ''' is hidden.
    ''' </summary>
    Dim helpText As String = Nothing

    ''' <summary>
    ''' Every support call returns a status string that is appended to tb_mess_vmm. On any
    ''' exception, the catch block still shows the application and calls ValMapping, so the map step
    ''' runs on both paths.
    ''' </summary>
    Private Sub btn_RunVMM_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btn_RunVMM.Click
        tb_mess_vmm.AppendText("Process starting " & Now() & vbCrLf)

        ' m_application stays hidden until just before ValMapping, in both the success and error
        ' paths.
        m_application.Visible = False

        Dim supp As New support
        Dim strMsg As String = Nothing
        Dim vmm As New VMMMap
        ' strValType starts as the combo text and names the output datasets, so it must match one
        ' of the Case labels below.
        Dim strValType As String = cb_ValType_VMM.Text, strLandCov As String = Nothing, strKern As String = Nothing
        Dim gdbName As String, strPath As String
        Dim fileWS As IWorkspaceFactory = Nothing

        Try
            ' set kernel name and landcover name
            Select Case strValType
                Case "Aesthetic"
                    strLandCov = "1"
                Case "Biodiversity"
                    strLandCov = "2"
                Case "Cultural"
                    strLandCov = "3"
                Case "Economic"
                    strLandCov = "4"
                Case "Future"
                    strLandCov = "5"
                Case "Historic"
                    strLandCov = "6"
                Case "Intrinsic"
                    strLandCov = "7"
                Case "Learning"
                    strLandCov = "8"
                Case "Life Sustaining"
                    ' Only this type is renamed, so the dataset names built from strValType and
                    ' the name passed to ValMapping contain no space.
                    strValType = "Life_Sustaining"
                    strLandCov = "9"
                Case "Recreation"
                    strLandCov = "10"
                Case "Spiritual"
                    strLandCov = "11"
                Case "Therapeutic"
                    strLandCov = "12"
            End Select

            'get kernels
            strKern = "kernelD" & strLandCov
            ' Takes the kernel grid and four scratch grids, and writes the value-index grid to the
            ' results geodatabase under the value type's name.
            strMsg = supp.valIndGrid("\Scratch\scratch.gdb\" & strKern, "\Scratch\scratch.gdb\SqrtGrid", _
                    "\Scratch\scratch.gdb\MaxGrid", "\Scratch\scratch.gdb\NormGrid", "\Scratch\scratch.gdb\PlusGrid", "\Results\" & resGDBName & ".gdb\" & strValType)
            tb_mess_vmm.AppendText(strMsg & vbCrLf)

            'get value index grid multiplied by 100
            strMsg = supp.valIndGrid100("\Scratch\scratch.gdb\normGrid", "\Scratch\scratch.gdb\normGrid100", _
                    "\Scratch\scratch.gdb\PlusGrid100", "\Results\" & resGDBName & ".gdb\" & strValType & "100")
            tb_mess_vmm.AppendText(strMsg & vbCrLf)

            'do actual ESRI zonal stats, add fields, join tables
            gdbName = "\Results\" & resGDBName & ".gdb\" & strValType

            'do zonal stats
            strMsg = supp.zonStatTbl("\Data\Eco_Soc_Values.gdb\DEM", gdbName & "ElevStats", gdbName)
            strMsg = strMsg & " " & supp.zonStatTbl("\Data\Eco_Soc_Values.gdb\Slope", gdbName & "SlopeStats", gdbName)
            strMsg = strMsg & " " & supp.zonStatTbl("\Data\Eco_Soc_Values.gdb\DTR", gdbName & "DTRStats", gdbName)
            strMsg = strMsg & " " & supp.zonStatTbl("\Data\Eco_Soc_Values.gdb\DTW", gdbName & "DTWStats", gdbName)
            strMsg = strMsg & " " & supp.zonStatTbl("\Data\Eco_Soc_Values.gdb\LULC", gdbName & "LULCStats", gdbName)
            strMsg = strMsg & " " & supp.zonStatTbl("\Data\Eco_Soc_Values.gdb\Landform", gdbName & "LandformStats", gdbName)
            tb_mess_vmm.AppendText(strMsg & vbCrLf)

            'add fields
            strMsg = supp.addFld(gdbName & "elevStats", "Mean_Feet", "Double", 3.2808399)
            strMsg = strMsg & " " & supp.addFld(gdbName & "dtrStats", "Mean_Miles", "Double", 0.000621371192)
            strMsg = strMsg & " " & supp.addFld(gdbName & "dtwStats", "Mean_Feet", "Double", 3.2808399)
            tb_mess_vmm.AppendText(strMsg & vbCrLf)

            'join tables
            strMsg = supp.joinTbl(gdbName & "LandformStats", "Majority", "\Data\Eco_Soc_Values.gdb\Landform", "value")
            strMsg = strMsg & " " & supp.joinTbl(gdbName & "LULCStats", "Majority", "\Data\Eco_Soc_Values.gdb\LULC", "value")
            tb_mess_vmm.AppendText(strMsg & vbCrLf)

            'copy tables to Source
            strMsg = supp.copyToSrc(gdbName & "elevStats", "\Data\Eco_Soc_Values.gdb\ElevStats")
            strMsg = strMsg & " " & supp.copyToSrc(gdbName & "dtrStats", "\Data\Eco_Soc_Values.gdb\DTRStats")
            strMsg = strMsg & " " & supp.copyToSrc(gdbName & "dtwStats", "\Data\Eco_Soc_Values.gdb\DTWStats")
            strMsg = strMsg & " " & supp.copyToSrc(gdbName & "SlopeStats", "\Data\Eco_Soc_Values.gdb\SlopeStats")
            strMsg = strMsg & " " & supp.copyToSrc(gdbName & "LandformStats", "\Data\Eco_Soc_Values.gdb\LandformStats")
            strMsg = strMsg & " " & supp.copyToSrc(gdbName & "LULCStats", "\Data\Eco_Soc_Values.gdb\LULCStats")
            tb_mess_vmm.AppendText(strMsg & vbCrLf)

            'do zonal stats for 100 versions of grids
            gdbName = "\Results\" & resGDBName & ".gdb\" & strValType & "100"
            strMsg = supp.zonStatTbl("\Data\Eco_Soc_Values.gdb\DEM", gdbName & "ElevStats", gdbName)
            strMsg = strMsg & " " & supp.zonStatTbl("\Data\Eco_Soc_Values.gdb\Slope", gdbName & "SlopeStats", gdbName)
            strMsg = strMsg & " " & supp.zonStatTbl("\Data\Eco_Soc_Values.gdb\DTR", gdbName & "DTRStats", gdbName)
            strMsg = strMsg & " " & supp.zonStatTbl("\Data\Eco_Soc_Values.gdb\DTW", gdbName & "DTWStats", gdbName)
            tb_mess_vmm.AppendText(strMsg & vbCrLf)

            'delete temp tables
            strMsg = supp.delTbls()
            tb_mess_vmm.AppendText(strMsg & " " & Now() & vbCrLf)

            m_application.Visible = True

            ' Receives the adjusted strValType, e.g. "Life_Sustaining" rather than the combo text.
            vmm.ValMapping(subGrp, resGDBName, strValType)

            tb_mess_vmm.Focus()
            tb_mess_vmm.AppendText(" Value Mapping Model finished " & Now() & vbCrLf)
            ' Relabels the cancel button once a run ends. The button still sets
            ' DialogResult.Cancel and closes the form.
            btn_VMMCancel.Text = "Close"
            btn_VMMCancel.ForeColor = Color.Red
        Catch ex As Exception
            tb_mess_vmm.AppendText("ERROR: " & ex.ToString)
            m_application.Visible = True

            vmm.ValMapping(subGrp, resGDBName, strValType)

            tb_mess_vmm.Focus()
            tb_mess_vmm.AppendText(" Value Mapping Model finished with errors " & Now() & vbCrLf)
            btn_VMMCancel.Text = "Close"
            btn_VMMCancel.ForeColor = Color.Red

            'close workspace
            strPath = HomeDir & "\Scratch\scratch.gdb"
            fileWS = New FileGDBWorkspaceFactory
            Dim rasterWorkspaceEx As IRasterWorkspaceEx = fileWS.OpenFromFile(strPath, 0)
            If System.Runtime.InteropServices.Marshal.IsComObject(fileWS) Then System.Runtime.InteropServices.Marshal.ReleaseComObject(fileWS)
            If System.Runtime.InteropServices.Marshal.IsComObject(rasterWorkspaceEx) Then System.Runtime.InteropServices.Marshal.ReleaseComObject(rasterWorkspaceEx)

            fileWS = Nothing
            GC.Collect()
            GC.WaitForPendingFinalizers()
        End Try

    End Sub

    ''' <summary>
    ''' Toggles the help panel. Expanding widens the form from 375 to 700 pixels and sets the
    ''' splitter at 362. It shows the value-type help when helpText is "ValType" and otherwise
    ''' removes it. Collapsing removes both help boxes and clears helpText.
    ''' </summary>
    Private Sub btn_VMMHelp_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btn_VMMHelp.Click
        If SC_VMM.Panel2Collapsed Then
            btn_VMMHelp.Text = "Hide Help"
            SC_VMM.Panel2Collapsed = False
            Me.Size = New System.Drawing.Size(700, 420)
            SC_VMM.Size = New Size(687, 387)
            SC_VMM.SplitterDistance = 362
            SC_VMM.SplitterWidth = 2
            If helpText = "ValType" Then
                SC_VMM.Panel2.Controls.Remove(tb_model_VMM)
                SC_VMM.Panel2.Controls.Add(tb_ValType_VMM)
            Else
                SC_VMM.Panel2.Controls.Remove(tb_ValType_VMM)
            End If
        Else
            btn_VMMHelp.Text = "Show Help"
            SC_VMM.Panel2.Controls.Remove(tb_model_VMM)
            SC_VMM.Panel2.Controls.Remove(tb_ValType_VMM)
            helpText = ""
            SC_VMM.Panel2Collapsed = True
            Me.Size = New System.Drawing.Size(375, 420)
            SC_VMM.Size = New Size(360, 387)
        End If
        ' Runs in both branches, so tb_model_VMM is back in Panel2 after every toggle, alongside
        ' tb_ValType_VMM when that was added.
        SC_VMM.Panel2.Controls.Add(tb_model_VMM)
    End Sub

    ''' <summary>
    ''' Remembers that value-type help was requested. If the panel is already open, it swaps the
    ''' model help for the value-type help at once. Otherwise the swap waits for the next expand in
    ''' btn_VMMHelp_Click.
    ''' </summary>
    Private Sub cb_ValType_VMM_MouseClick(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles cb_ValType_VMM.MouseClick
        helpText = "ValType"
        If Not SC_VMM.Panel2Collapsed Then
            SC_VMM.Panel2.Controls.Remove(tb_model_VMM)
            SC_VMM.Panel2.Controls.Add(tb_ValType_VMM)
        End If
    End Sub

    Private Sub btn_VMMCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btn_VMMCancel.Click
        Me.DialogResult = Windows.Forms.DialogResult.Cancel
        Me.Close()
    End Sub

    ''' <summary>
    ''' Bolds the first 10 characters of the value-type help and the first 19 of the model help. It
    ''' bullets and indents by 20 each value type's entry. The entries must appear in the text in
    ''' this order, since each span runs from one name to the next.
    ''' </summary>
    Private Sub VMMForm_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load

        tb_ValType_VMM.Select(0, 10)
        tb_ValType_VMM.SelectionFont = New Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        ' Find returns the character index of the first match. The length is the next name's index
        ' minus this one minus 1, which leaves out the character just before the next name. For
        ' example, Aesthetic at 40 and Biodiversity at 95 select 54 characters, 40 to 93.
        tb_ValType_VMM.Select(tb_ValType_VMM.Find("Aesthetic"), tb_ValType_VMM.Find("Biodiversity") - tb_ValType_VMM.Find("Aesthetic") - 1)
        tb_ValType_VMM.SelectionBullet = True
        tb_ValType_VMM.SelectionIndent = 20
        tb_ValType_VMM.Select(tb_ValType_VMM.Find("Biodiversity"), tb_ValType_VMM.Find("Cultural") - tb_ValType_VMM.Find("Biodiversity") - 1)
        tb_ValType_VMM.SelectionBullet = True
        tb_ValType_VMM.SelectionIndent = 20
        tb_ValType_VMM.Select(tb_ValType_VMM.Find("Cultural"), tb_ValType_VMM.Find("Economic") - tb_ValType_VMM.Find("Cultural") - 1)
        tb_ValType_VMM.SelectionBullet = True
        tb_ValType_VMM.SelectionIndent = 20

        tb_ValType_VMM.Select(tb_ValType_VMM.Find("Economic"), tb_ValType_VMM.Find("Future") - tb_ValType_VMM.Find("Economic") - 1)
        tb_ValType_VMM.SelectionBullet = True
        tb_ValType_VMM.SelectionIndent = 20
        tb_ValType_VMM.Select(tb_ValType_VMM.Find("Future"), tb_ValType_VMM.Find("Historic") - tb_ValType_VMM.Find("Future") - 1)
        tb_ValType_VMM.SelectionBullet = True
        tb_ValType_VMM.SelectionIndent = 20
        tb_ValType_VMM.Select(tb_ValType_VMM.Find("Historic"), tb_ValType_VMM.Find("Intrinsic") - tb_ValType_VMM.Find("Historic") - 1)
        tb_ValType_VMM.SelectionBullet = True
        tb_ValType_VMM.SelectionIndent = 20
        tb_ValType_VMM.Select(tb_ValType_VMM.Find("Intrinsic"), tb_ValType_VMM.Find("Learning") - tb_ValType_VMM.Find("Intrinsic") - 1)
        tb_ValType_VMM.SelectionBullet = True
        tb_ValType_VMM.SelectionIndent = 20
        tb_ValType_VMM.Select(tb_ValType_VMM.Find("Learning"), tb_ValType_VMM.Find("Life Sustaining") - tb_ValType_VMM.Find("Learning") - 1)
        tb_ValType_VMM.SelectionBullet = True
        tb_ValType_VMM.SelectionIndent = 20

        tb_ValType_VMM.Select(tb_ValType_VMM.Find("Life Sustaining"), tb_ValType_VMM.Find("Recreation") - tb_ValType_VMM.Find("Life Sustaining") - 1)
        tb_ValType_VMM.SelectionBullet = True
        tb_ValType_VMM.SelectionIndent = 20
        tb_ValType_VMM.Select(tb_ValType_VMM.Find("Recreation"), tb_ValType_VMM.Find("Spiritual") - tb_ValType_VMM.Find("Recreation") - 1)
        tb_ValType_VMM.SelectionBullet = True
        tb_ValType_VMM.SelectionIndent = 20
        tb_ValType_VMM.Select(tb_ValType_VMM.Find("Spiritual"), tb_ValType_VMM.Find("Therapeutic") - tb_ValType_VMM.Find("Spiritual") - 1)
        tb_ValType_VMM.SelectionBullet = True
        tb_ValType_VMM.SelectionIndent = 20
        ' The last entry has no following name, so its span runs to the end of the text.
        tb_ValType_VMM.Select(tb_ValType_VMM.Find("Therapeutic"), tb_ValType_VMM.TextLength - tb_ValType_VMM.Find("Therapeutic"))
        tb_ValType_VMM.SelectionBullet = True
        tb_ValType_VMM.SelectionIndent = 20

        tb_model_VMM.Select(0, 19)
        tb_model_VMM.SelectionFont = New Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
    End Sub

    Private Sub btn_VMMtoolHelp_MouseClick(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles btn_VMMtoolHelp.MouseClick
        ' Opens the HTML help page under HomeDir with the shell's default handler for .htm files.
        System.Diagnostics.Process.Start(HomeDir & "\Doc\help\helpVMM.htm")
    End Sub


End Class
