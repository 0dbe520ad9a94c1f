<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class ValTransForm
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(ValTransForm))
        Me.cb_PubUse_Tran = New System.Windows.Forms.ComboBox
        Me.cb_AttPref_tran = New System.Windows.Forms.ComboBox
        Me.cb_ValType_Tran = New System.Windows.Forms.ComboBox
        Me.lbl_PubUse_Tran = New System.Windows.Forms.Label
        Me.lbl_AttPref_tran = New System.Windows.Forms.Label
        Me.lbl_ValType_Tran = New System.Windows.Forms.Label
        Me.pnl_bottom = New System.Windows.Forms.Panel
        Me.btn_Run = New System.Windows.Forms.Button
        Me.bt_Cancel = New System.Windows.Forms.Button
        Me.bt_help = New System.Windows.Forms.Button
        Me.SplitContainer1 = New System.Windows.Forms.SplitContainer
        Me.tb_mess = New System.Windows.Forms.TextBox
        Me.pnl_bottom_rt = New System.Windows.Forms.Panel
        Me.btn_VTtoolHelp = New System.Windows.Forms.Button
        Me.tb_pubUse_Tran = New System.Windows.Forms.RichTextBox
        Me.tb_attPref_Tran = New System.Windows.Forms.RichTextBox
        Me.tb_Model_Tran = New System.Windows.Forms.RichTextBox
        Me.tb_ValType_Tran = New System.Windows.Forms.RichTextBox
        Me.pnl_bottom.SuspendLayout()
        Me.SplitContainer1.Panel1.SuspendLayout()
        Me.SplitContainer1.Panel2.SuspendLayout()
        Me.SplitContainer1.SuspendLayout()
        Me.pnl_bottom_rt.SuspendLayout()
        Me.SuspendLayout()
        '
        'cb_PubUse_Tran
        '
        Me.cb_PubUse_Tran.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cb_PubUse_Tran.FormattingEnabled = True
        Me.cb_PubUse_Tran.Items.AddRange(New Object() {"Sightseeing", "Sport Fishing", "Non-Motorized Recreation", "Sport Hunting", "Helicopter Skiing and Hiking", "Wildlife Viewing and Observing", "Motorized Recreation", "Logging for Fuels Reduction", "Commercial Mining", "Gathering Forest Products", "Logging for Increased Water Collection", "Oil and Gas Drilling", "Logging for Wood Products", "Commercial Outfitting and Guiding", "Communication Sites and Utility Easements", "Wilderness", "Fish and Wildlife Habitat", "Other"})
        Me.cb_PubUse_Tran.Location = New System.Drawing.Point(26, 40)
        Me.cb_PubUse_Tran.Name = "cb_PubUse_Tran"
        Me.cb_PubUse_Tran.Size = New System.Drawing.Size(326, 21)
        Me.cb_PubUse_Tran.TabIndex = 2
        '
        'cb_AttPref_tran
        '
        Me.cb_AttPref_tran.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cb_AttPref_tran.FormattingEnabled = True
        Me.cb_AttPref_tran.Items.AddRange(New Object() {"Favor or Strongly Favor", "Oppose or Strongly Oppose"})
        Me.cb_AttPref_tran.Location = New System.Drawing.Point(26, 100)
        Me.cb_AttPref_tran.Name = "cb_AttPref_tran"
        Me.cb_AttPref_tran.Size = New System.Drawing.Size(326, 21)
        Me.cb_AttPref_tran.TabIndex = 3
        '
        'cb_ValType_Tran
        '
        Me.cb_ValType_Tran.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cb_ValType_Tran.FormattingEnabled = True
        Me.cb_ValType_Tran.Items.AddRange(New Object() {"Aesthetic", "Biodiversity", "Cultural", "Economic", "Future", "Historic", "Intrinsic", "Learning", "Life Sustaining", "Recreation", "Spiritual", "Therapeutic"})
        Me.cb_ValType_Tran.Location = New System.Drawing.Point(26, 157)
        Me.cb_ValType_Tran.Name = "cb_ValType_Tran"
        Me.cb_ValType_Tran.Size = New System.Drawing.Size(326, 21)
        Me.cb_ValType_Tran.TabIndex = 4
        '
        'lbl_PubUse_Tran
        '
        Me.lbl_PubUse_Tran.AutoSize = True
        Me.lbl_PubUse_Tran.Location = New System.Drawing.Point(23, 24)
        Me.lbl_PubUse_Tran.Name = "lbl_PubUse_Tran"
        Me.lbl_PubUse_Tran.Size = New System.Drawing.Size(106, 13)
        Me.lbl_PubUse_Tran.TabIndex = 5
        Me.lbl_PubUse_Tran.Text = "Public Use (Optional)"
        '
        'lbl_AttPref_tran
        '
        Me.lbl_AttPref_tran.AutoSize = True
        Me.lbl_AttPref_tran.Location = New System.Drawing.Point(23, 84)
        Me.lbl_AttPref_tran.Name = "lbl_AttPref_tran"
        Me.lbl_AttPref_tran.Size = New System.Drawing.Size(158, 13)
        Me.lbl_AttPref_tran.TabIndex = 6
        Me.lbl_AttPref_tran.Text = "Attitude or Preference (Optional)"
        '
        'lbl_ValType_Tran
        '
        Me.lbl_ValType_Tran.AutoSize = True
        Me.lbl_ValType_Tran.Location = New System.Drawing.Point(23, 141)
        Me.lbl_ValType_Tran.Name = "lbl_ValType_Tran"
        Me.lbl_ValType_Tran.Size = New System.Drawing.Size(61, 13)
        Me.lbl_ValType_Tran.TabIndex = 7
        Me.lbl_ValType_Tran.Text = "Value Type"
        '
        'pnl_bottom
        '
        Me.pnl_bottom.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.pnl_bottom.Controls.Add(Me.btn_Run)
        Me.pnl_bottom.Controls.Add(Me.bt_Cancel)
        Me.pnl_bottom.Controls.Add(Me.bt_help)
        Me.pnl_bottom.Location = New System.Drawing.Point(0, 348)
        Me.pnl_bottom.Name = "pnl_bottom"
        Me.pnl_bottom.Size = New System.Drawing.Size(373, 46)
        Me.pnl_bottom.TabIndex = 12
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
        Me.bt_help.Location = New System.Drawing.Point(280, 9)
        Me.bt_help.Name = "bt_help"
        Me.bt_help.Size = New System.Drawing.Size(75, 23)
        Me.bt_help.TabIndex = 0
        Me.bt_help.TabStop = False
        Me.bt_help.Text = "Show Help"
        Me.bt_help.UseVisualStyleBackColor = True
        '
        'SplitContainer1
        '
        Me.SplitContainer1.Location = New System.Drawing.Point(2, 3)
        Me.SplitContainer1.Name = "SplitContainer1"
        '
        'SplitContainer1.Panel1
        '
        Me.SplitContainer1.Panel1.Controls.Add(Me.tb_mess)
        Me.SplitContainer1.Panel1.Controls.Add(Me.pnl_bottom)
        Me.SplitContainer1.Panel1.Controls.Add(Me.lbl_AttPref_tran)
        Me.SplitContainer1.Panel1.Controls.Add(Me.lbl_PubUse_Tran)
        Me.SplitContainer1.Panel1.Controls.Add(Me.lbl_ValType_Tran)
        Me.SplitContainer1.Panel1.Controls.Add(Me.cb_AttPref_tran)
        Me.SplitContainer1.Panel1.Controls.Add(Me.cb_PubUse_Tran)
        Me.SplitContainer1.Panel1.Controls.Add(Me.cb_ValType_Tran)
        '
        'SplitContainer1.Panel2
        '
        Me.SplitContainer1.Panel2.Controls.Add(Me.pnl_bottom_rt)
        Me.SplitContainer1.Panel2Collapsed = True
        Me.SplitContainer1.Size = New System.Drawing.Size(367, 393)
        Me.SplitContainer1.SplitterDistance = 121
        Me.SplitContainer1.TabIndex = 0
        '
        'tb_mess
        '
        Me.tb_mess.Location = New System.Drawing.Point(26, 211)
        Me.tb_mess.Multiline = True
        Me.tb_mess.Name = "tb_mess"
        Me.tb_mess.ScrollBars = System.Windows.Forms.ScrollBars.Vertical
        Me.tb_mess.Size = New System.Drawing.Size(326, 121)
        Me.tb_mess.TabIndex = 13
        '
        'pnl_bottom_rt
        '
        Me.pnl_bottom_rt.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.pnl_bottom_rt.Controls.Add(Me.btn_VTtoolHelp)
        Me.pnl_bottom_rt.Location = New System.Drawing.Point(-1, 346)
        Me.pnl_bottom_rt.Name = "pnl_bottom_rt"
        Me.pnl_bottom_rt.Size = New System.Drawing.Size(325, 46)
        Me.pnl_bottom_rt.TabIndex = 0
        '
        'btn_VTtoolHelp
        '
        Me.btn_VTtoolHelp.Location = New System.Drawing.Point(25, 9)
        Me.btn_VTtoolHelp.Name = "btn_VTtoolHelp"
        Me.btn_VTtoolHelp.Size = New System.Drawing.Size(75, 23)
        Me.btn_VTtoolHelp.TabIndex = 10
        Me.btn_VTtoolHelp.Text = "Tool Help"
        '
        'tb_pubUse_Tran
        '
        Me.tb_pubUse_Tran.Location = New System.Drawing.Point(3, -1)
        Me.tb_pubUse_Tran.Name = "tb_pubUse_Tran"
        Me.tb_pubUse_Tran.Size = New System.Drawing.Size(323, 345)
        Me.tb_pubUse_Tran.TabIndex = 3
        Me.tb_pubUse_Tran.Text = resources.GetString("tb_pubUse_Tran.Text")
        '
        'tb_attPref_Tran
        '
        Me.tb_attPref_Tran.Location = New System.Drawing.Point(3, -1)
        Me.tb_attPref_Tran.Name = "tb_attPref_Tran"
        Me.tb_attPref_Tran.Size = New System.Drawing.Size(323, 345)
        Me.tb_attPref_Tran.TabIndex = 2
        Me.tb_attPref_Tran.Text = "Attitude or Preference (Optional) " & Global.Microsoft.VisualBasic.ChrW(10) & Global.Microsoft.VisualBasic.ChrW(10) & "Select the desired attitude or preference regarding t" & _
            "he selected public use."
        '
        'tb_Model_Tran
        '
        Me.tb_Model_Tran.Location = New System.Drawing.Point(3, -1)
        Me.tb_Model_Tran.Name = "tb_Model_Tran"
        Me.tb_Model_Tran.Size = New System.Drawing.Size(323, 345)
        Me.tb_Model_Tran.TabIndex = 1
        Me.tb_Model_Tran.Text = resources.GetString("tb_Model_Tran.Text")
        '
        'tb_ValType_Tran
        '
        Me.tb_ValType_Tran.Location = New System.Drawing.Point(3, -1)
        Me.tb_ValType_Tran.Name = "tb_ValType_Tran"
        Me.tb_ValType_Tran.Size = New System.Drawing.Size(323, 345)
        Me.tb_ValType_Tran.TabIndex = 0
        Me.tb_ValType_Tran.Text = resources.GetString("tb_ValType_Tran.Text")
        '
        'ValTransForm
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(367, 393)
        Me.Controls.Add(Me.SplitContainer1)
        Me.Name = "ValTransForm"
        Me.Text = "Value Transfer Model"
        Me.pnl_bottom.ResumeLayout(False)
        Me.SplitContainer1.Panel1.ResumeLayout(False)
        Me.SplitContainer1.Panel1.PerformLayout()
        Me.SplitContainer1.Panel2.ResumeLayout(False)
        Me.SplitContainer1.ResumeLayout(False)
        Me.pnl_bottom_rt.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents cb_PubUse_Tran As System.Windows.Forms.ComboBox
    Friend WithEvents cb_AttPref_tran As System.Windows.Forms.ComboBox
    Friend WithEvents cb_ValType_Tran As System.Windows.Forms.ComboBox
    Friend WithEvents lbl_PubUse_Tran As System.Windows.Forms.Label
    Friend WithEvents lbl_AttPref_tran As System.Windows.Forms.Label
    Friend WithEvents lbl_ValType_Tran As System.Windows.Forms.Label
    Friend WithEvents pnl_bottom As System.Windows.Forms.Panel
    Friend WithEvents btn_Run As System.Windows.Forms.Button
    Friend WithEvents bt_Cancel As System.Windows.Forms.Button
    Friend WithEvents bt_help As System.Windows.Forms.Button
    Friend WithEvents SplitContainer1 As System.Windows.Forms.SplitContainer
    Friend WithEvents tb_attPref_Tran As System.Windows.Forms.RichTextBox
    Friend WithEvents tb_Model_Tran As System.Windows.Forms.RichTextBox
    Friend WithEvents tb_ValType_Tran As System.Windows.Forms.RichTextBox
    Friend WithEvents tb_pubUse_Tran As System.Windows.Forms.RichTextBox
    Friend WithEvents pnl_bottom_rt As System.Windows.Forms.Panel
    Friend WithEvents btn_VTtoolHelp As System.Windows.Forms.Button
    Public WithEvents tb_mess As System.Windows.Forms.TextBox
End Class
