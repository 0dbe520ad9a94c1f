<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class ESSVForm
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(ESSVForm))
        Me.SplitContainer1 = New System.Windows.Forms.SplitContainer()
        Me.rtb_mess_essv = New System.Windows.Forms.TextBox()
        Me.lbl_AttPref = New System.Windows.Forms.Label()
        Me.lbl_PubUse = New System.Windows.Forms.Label()
        Me.cb_AttPref = New System.Windows.Forms.ComboBox()
        Me.cb_PubUse = New System.Windows.Forms.ComboBox()
        Me.pnl_bottom = New System.Windows.Forms.Panel()
        Me.btn_Run = New System.Windows.Forms.Button()
        Me.bt_Cancel = New System.Windows.Forms.Button()
        Me.bt_help = New System.Windows.Forms.Button()
        Me.pnl_bottom_rt = New System.Windows.Forms.Panel()
        Me.bt_toolHelp = New System.Windows.Forms.Button()
        Me.tb_pubUse = New System.Windows.Forms.RichTextBox()
        Me.tb_attPref = New System.Windows.Forms.RichTextBox()
        Me.tb_Model = New System.Windows.Forms.RichTextBox()
        Me.SplitContainer1.Panel1.SuspendLayout()
        Me.SplitContainer1.Panel2.SuspendLayout()
        Me.SplitContainer1.SuspendLayout()
        Me.pnl_bottom.SuspendLayout()
        Me.pnl_bottom_rt.SuspendLayout()
        Me.SuspendLayout()
        '
        'SplitContainer1
        '
        Me.SplitContainer1.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.SplitContainer1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.SplitContainer1.Location = New System.Drawing.Point(0, 0)
        Me.SplitContainer1.Name = "SplitContainer1"
        '
        'SplitContainer1.Panel1
        '
        Me.SplitContainer1.Panel1.Controls.Add(Me.rtb_mess_essv)
        Me.SplitContainer1.Panel1.Controls.Add(Me.lbl_AttPref)
        Me.SplitContainer1.Panel1.Controls.Add(Me.lbl_PubUse)
        Me.SplitContainer1.Panel1.Controls.Add(Me.cb_AttPref)
        Me.SplitContainer1.Panel1.Controls.Add(Me.cb_PubUse)
        Me.SplitContainer1.Panel1.Controls.Add(Me.pnl_bottom)
        '
        'SplitContainer1.Panel2
        '
        Me.SplitContainer1.Panel2.Controls.Add(Me.pnl_bottom_rt)
        Me.SplitContainer1.Panel2Collapsed = True
        Me.SplitContainer1.Size = New System.Drawing.Size(367, 393)
        Me.SplitContainer1.TabIndex = 0
        '
        'rtb_mess_essv
        '
        Me.rtb_mess_essv.Location = New System.Drawing.Point(32, 158)
        Me.rtb_mess_essv.Multiline = True
        Me.rtb_mess_essv.Name = "rtb_mess_essv"
        Me.rtb_mess_essv.ScrollBars = System.Windows.Forms.ScrollBars.Both
        Me.rtb_mess_essv.Size = New System.Drawing.Size(301, 168)
        Me.rtb_mess_essv.TabIndex = 14
        '
        'lbl_AttPref
        '
        Me.lbl_AttPref.AutoSize = True
        Me.lbl_AttPref.Location = New System.Drawing.Point(29, 89)
        Me.lbl_AttPref.Name = "lbl_AttPref"
        Me.lbl_AttPref.Size = New System.Drawing.Size(158, 13)
        Me.lbl_AttPref.TabIndex = 13
        Me.lbl_AttPref.Text = "Attitude or Preference (Optional)"
        '
        'lbl_PubUse
        '
        Me.lbl_PubUse.AutoSize = True
        Me.lbl_PubUse.Location = New System.Drawing.Point(29, 33)
        Me.lbl_PubUse.Name = "lbl_PubUse"
        Me.lbl_PubUse.Size = New System.Drawing.Size(106, 13)
        Me.lbl_PubUse.TabIndex = 12
        Me.lbl_PubUse.Text = "Public Use (Optional)"
        '
        'cb_AttPref
        '
        Me.cb_AttPref.FormattingEnabled = True
        Me.cb_AttPref.Items.AddRange(New Object() {"Favor or Strongly Favor", "Oppose or Strongly Oppose"})
        Me.cb_AttPref.Location = New System.Drawing.Point(32, 105)
        Me.cb_AttPref.Name = "cb_AttPref"
        Me.cb_AttPref.Size = New System.Drawing.Size(301, 21)
        Me.cb_AttPref.TabIndex = 2
        Me.cb_AttPref.TabStop = False
        '
        'cb_PubUse
        '
        Me.cb_PubUse.FormattingEnabled = True
        Me.cb_PubUse.Items.AddRange(New Object() {"Sightseeing", "Sport Fishing", "Non-Motorized Recreation", "Sport Hunting", "Helicopter Skiing and Hiking", "Wildlife Viewing and Observing", "Motorized Recreation", "Logging for Fuels Reduction", "Commercial Mining", "Gathering Forest Products", "Logging for Increased Water Collection", "Oil and Gas Drilling", "Logging for Wood Products", "Commercial Outfitting and Guiding", "Communication Sites and Utility Easements", "Wilderness", "Fish and Wildlife Habitat", "Other"})
        Me.cb_PubUse.Location = New System.Drawing.Point(32, 49)
        Me.cb_PubUse.Name = "cb_PubUse"
        Me.cb_PubUse.Size = New System.Drawing.Size(301, 21)
        Me.cb_PubUse.TabIndex = 1
        Me.cb_PubUse.TabStop = False
        '
        'pnl_bottom
        '
        Me.pnl_bottom.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.pnl_bottom.Controls.Add(Me.btn_Run)
        Me.pnl_bottom.Controls.Add(Me.bt_Cancel)
        Me.pnl_bottom.Controls.Add(Me.bt_help)
        Me.pnl_bottom.Location = New System.Drawing.Point(-1, 346)
        Me.pnl_bottom.Name = "pnl_bottom"
        Me.pnl_bottom.Size = New System.Drawing.Size(367, 46)
        Me.pnl_bottom.TabIndex = 11
        '
        'btn_Run
        '
        Me.btn_Run.Location = New System.Drawing.Point(60, 8)
        Me.btn_Run.Name = "btn_Run"
        Me.btn_Run.Size = New System.Drawing.Size(75, 23)
        Me.btn_Run.TabIndex = 4
        Me.btn_Run.Text = "Run Model"
        Me.btn_Run.UseVisualStyleBackColor = True
        '
        'bt_Cancel
        '
        Me.bt_Cancel.Location = New System.Drawing.Point(174, 8)
        Me.bt_Cancel.Name = "bt_Cancel"
        Me.bt_Cancel.Size = New System.Drawing.Size(75, 23)
        Me.bt_Cancel.TabIndex = 3
        Me.bt_Cancel.Text = "Cancel"
        Me.bt_Cancel.UseVisualStyleBackColor = True
        '
        'bt_help
        '
        Me.bt_help.Location = New System.Drawing.Point(280, 8)
        Me.bt_help.Name = "bt_help"
        Me.bt_help.Size = New System.Drawing.Size(75, 23)
        Me.bt_help.TabIndex = 0
        Me.bt_help.TabStop = False
        Me.bt_help.Text = "Show Help"
        Me.bt_help.UseVisualStyleBackColor = True
        '
        'pnl_bottom_rt
        '
        Me.pnl_bottom_rt.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.pnl_bottom_rt.Controls.Add(Me.bt_toolHelp)
        Me.pnl_bottom_rt.Location = New System.Drawing.Point(-1, 346)
        Me.pnl_bottom_rt.Name = "pnl_bottom_rt"
        Me.pnl_bottom_rt.Size = New System.Drawing.Size(325, 46)
        Me.pnl_bottom_rt.TabIndex = 0
        '
        'bt_toolHelp
        '
        Me.bt_toolHelp.Location = New System.Drawing.Point(25, 9)
        Me.bt_toolHelp.Name = "bt_toolHelp"
        Me.bt_toolHelp.Size = New System.Drawing.Size(75, 23)
        Me.bt_toolHelp.TabIndex = 10
        Me.bt_toolHelp.Text = "Tool Help"
        '
        'tb_pubUse
        '
        Me.tb_pubUse.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.tb_pubUse.Location = New System.Drawing.Point(3, -1)
        Me.tb_pubUse.Name = "tb_pubUse"
        Me.tb_pubUse.Size = New System.Drawing.Size(325, 345)
        Me.tb_pubUse.TabIndex = 1
        Me.tb_pubUse.Text = resources.GetString("tb_pubUse.Text")
        '
        'tb_attPref
        '
        Me.tb_attPref.Location = New System.Drawing.Point(3, -1)
        Me.tb_attPref.Name = "tb_attPref"
        Me.tb_attPref.Size = New System.Drawing.Size(325, 345)
        Me.tb_attPref.TabIndex = 6
        Me.tb_attPref.Text = "Attitude or Preference (Optional) " & Global.Microsoft.VisualBasic.ChrW(10) & Global.Microsoft.VisualBasic.ChrW(10) & "Select the desired attitude or preference regarding the selected public use."
        '
        'tb_Model
        '
        Me.tb_Model.Location = New System.Drawing.Point(3, -1)
        Me.tb_Model.Name = "tb_Model"
        Me.tb_Model.Size = New System.Drawing.Size(325, 345)
        Me.tb_Model.TabIndex = 6
        Me.tb_Model.Text = resources.GetString("tb_Model.Text")
        '
        'ESSVForm
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(367, 393)
        Me.Controls.Add(Me.SplitContainer1)
        Me.Name = "ESSVForm"
        Me.Text = "ESSV Model"
        Me.SplitContainer1.Panel1.ResumeLayout(False)
        Me.SplitContainer1.Panel1.PerformLayout()
        Me.SplitContainer1.Panel2.ResumeLayout(False)
        Me.SplitContainer1.ResumeLayout(False)
        Me.pnl_bottom.ResumeLayout(False)
        Me.pnl_bottom_rt.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents SplitContainer1 As System.Windows.Forms.SplitContainer
    Friend WithEvents cb_PubUse As System.Windows.Forms.ComboBox
    Friend WithEvents cb_AttPref As System.Windows.Forms.ComboBox
    Friend WithEvents bt_help As System.Windows.Forms.Button
    Friend WithEvents tb_pubUse As System.Windows.Forms.RichTextBox
    Friend WithEvents pnl_bottom As System.Windows.Forms.Panel
    Friend WithEvents pnl_bottom_rt As System.Windows.Forms.Panel
    Friend WithEvents tb_attPref As System.Windows.Forms.RichTextBox
    Friend WithEvents tb_Model As System.Windows.Forms.RichTextBox
    Friend WithEvents bt_toolHelp As System.Windows.Forms.Button
    Friend WithEvents bt_Cancel As System.Windows.Forms.Button
    Friend WithEvents btn_Run As System.Windows.Forms.Button
    Friend WithEvents lbl_AttPref As System.Windows.Forms.Label
    Friend WithEvents lbl_PubUse As System.Windows.Forms.Label
    Friend WithEvents rtb_mess_essv As System.Windows.Forms.TextBox
End Class
