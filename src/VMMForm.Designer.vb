<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class VMMForm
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(VMMForm))
        Me.SC_VMM = New System.Windows.Forms.SplitContainer
        Me.tb_mess_vmm = New System.Windows.Forms.TextBox
        Me.lbl_ValType_VMM = New System.Windows.Forms.Label
        Me.cb_ValType_VMM = New System.Windows.Forms.ComboBox
        Me.pnl_bottom = New System.Windows.Forms.Panel
        Me.btn_RunVMM = New System.Windows.Forms.Button
        Me.btn_VMMCancel = New System.Windows.Forms.Button
        Me.btn_VMMHelp = New System.Windows.Forms.Button
        Me.pnl_bottom_rt = New System.Windows.Forms.Panel
        Me.btn_VMMtoolHelp = New System.Windows.Forms.Button
        Me.tb_ValType_VMM = New System.Windows.Forms.RichTextBox
        Me.tb_model_VMM = New System.Windows.Forms.RichTextBox
        Me.SC_VMM.Panel1.SuspendLayout()
        Me.SC_VMM.Panel2.SuspendLayout()
        Me.SC_VMM.SuspendLayout()
        Me.pnl_bottom.SuspendLayout()
        Me.pnl_bottom_rt.SuspendLayout()
        Me.SuspendLayout()
        '
        'SC_VMM
        '
        Me.SC_VMM.Location = New System.Drawing.Point(2, 3)
        Me.SC_VMM.Name = "SC_VMM"
        '
        'SC_VMM.Panel1
        '
        Me.SC_VMM.Panel1.Controls.Add(Me.tb_mess_vmm)
        Me.SC_VMM.Panel1.Controls.Add(Me.lbl_ValType_VMM)
        Me.SC_VMM.Panel1.Controls.Add(Me.cb_ValType_VMM)
        Me.SC_VMM.Panel1.Controls.Add(Me.pnl_bottom)
        '
        'SC_VMM.Panel2
        '
        Me.SC_VMM.Panel2.Controls.Add(Me.pnl_bottom_rt)
        Me.SC_VMM.Panel2Collapsed = True
        Me.SC_VMM.Size = New System.Drawing.Size(367, 393)
        Me.SC_VMM.SplitterDistance = 121
        Me.SC_VMM.TabIndex = 0
        '
        'tb_mess_vmm
        '
        Me.tb_mess_vmm.Location = New System.Drawing.Point(26, 106)
        Me.tb_mess_vmm.Multiline = True
        Me.tb_mess_vmm.Name = "tb_mess_vmm"
        Me.tb_mess_vmm.ScrollBars = System.Windows.Forms.ScrollBars.Vertical
        Me.tb_mess_vmm.Size = New System.Drawing.Size(326, 214)
        Me.tb_mess_vmm.TabIndex = 12
        '
        'lbl_ValType_VMM
        '
        Me.lbl_ValType_VMM.AllowDrop = True
        Me.lbl_ValType_VMM.AutoSize = True
        Me.lbl_ValType_VMM.Location = New System.Drawing.Point(23, 24)
        Me.lbl_ValType_VMM.Name = "lbl_ValType_VMM"
        Me.lbl_ValType_VMM.Size = New System.Drawing.Size(61, 13)
        Me.lbl_ValType_VMM.TabIndex = 8
        Me.lbl_ValType_VMM.Text = "Value Type"
        '
        'cb_ValType_VMM
        '
        Me.cb_ValType_VMM.FormattingEnabled = True
        Me.cb_ValType_VMM.Items.AddRange(New Object() {"Aesthetic", "Biodiversity", "Cultural", "Economic", "Future", "Historic", "Intrinsic", "Learning", "Life Sustaining", "Recreation", "Spiritual", "Therapeutic"})
        Me.cb_ValType_VMM.Location = New System.Drawing.Point(26, 40)
        Me.cb_ValType_VMM.Name = "cb_ValType_VMM"
        Me.cb_ValType_VMM.Size = New System.Drawing.Size(326, 21)
        Me.cb_ValType_VMM.TabIndex = 5
        '
        'pnl_bottom
        '
        Me.pnl_bottom.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.pnl_bottom.Controls.Add(Me.btn_RunVMM)
        Me.pnl_bottom.Controls.Add(Me.btn_VMMCancel)
        Me.pnl_bottom.Controls.Add(Me.btn_VMMHelp)
        Me.pnl_bottom.Location = New System.Drawing.Point(-1, 346)
        Me.pnl_bottom.Name = "pnl_bottom"
        Me.pnl_bottom.Size = New System.Drawing.Size(367, 46)
        Me.pnl_bottom.TabIndex = 11
        '
        'btn_RunVMM
        '
        Me.btn_RunVMM.Location = New System.Drawing.Point(60, 8)
        Me.btn_RunVMM.Name = "btn_RunVMM"
        Me.btn_RunVMM.Size = New System.Drawing.Size(75, 23)
        Me.btn_RunVMM.TabIndex = 9
        Me.btn_RunVMM.Text = "Run Model"
        Me.btn_RunVMM.UseVisualStyleBackColor = True
        '
        'btn_VMMCancel
        '
        Me.btn_VMMCancel.Location = New System.Drawing.Point(174, 8)
        Me.btn_VMMCancel.Name = "btn_VMMCancel"
        Me.btn_VMMCancel.Size = New System.Drawing.Size(75, 23)
        Me.btn_VMMCancel.TabIndex = 10
        Me.btn_VMMCancel.Text = "Cancel"
        Me.btn_VMMCancel.UseVisualStyleBackColor = True
        '
        'btn_VMMHelp
        '
        Me.btn_VMMHelp.Location = New System.Drawing.Point(280, 8)
        Me.btn_VMMHelp.Name = "btn_VMMHelp"
        Me.btn_VMMHelp.Size = New System.Drawing.Size(75, 23)
        Me.btn_VMMHelp.TabIndex = 11
        Me.btn_VMMHelp.Text = "Show Help"
        Me.btn_VMMHelp.UseVisualStyleBackColor = True
        '
        'pnl_bottom_rt
        '
        Me.pnl_bottom_rt.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.pnl_bottom_rt.Controls.Add(Me.btn_VMMtoolHelp)
        Me.pnl_bottom_rt.Location = New System.Drawing.Point(-1, 346)
        Me.pnl_bottom_rt.Name = "pnl_bottom_rt"
        Me.pnl_bottom_rt.Size = New System.Drawing.Size(325, 46)
        Me.pnl_bottom_rt.TabIndex = 0
        '
        'btn_VMMtoolHelp
        '
        Me.btn_VMMtoolHelp.Location = New System.Drawing.Point(25, 9)
        Me.btn_VMMtoolHelp.Name = "btn_VMMtoolHelp"
        Me.btn_VMMtoolHelp.Size = New System.Drawing.Size(75, 23)
        Me.btn_VMMtoolHelp.TabIndex = 10
        Me.btn_VMMtoolHelp.Text = "Tool Help"
        '
        'tb_ValType_VMM
        '
        Me.tb_ValType_VMM.Location = New System.Drawing.Point(3, -1)
        Me.tb_ValType_VMM.Name = "tb_ValType_VMM"
        Me.tb_ValType_VMM.Size = New System.Drawing.Size(323, 345)
        Me.tb_ValType_VMM.TabIndex = 12
        Me.tb_ValType_VMM.Text = resources.GetString("tb_ValType_VMM.Text")
        '
        'tb_model_VMM
        '
        Me.tb_model_VMM.Location = New System.Drawing.Point(3, -1)
        Me.tb_model_VMM.Name = "tb_model_VMM"
        Me.tb_model_VMM.Size = New System.Drawing.Size(323, 345)
        Me.tb_model_VMM.TabIndex = 13
        Me.tb_model_VMM.Text = resources.GetString("tb_model_VMM.Text")
        '
        'VMMForm
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(367, 393)
        Me.Controls.Add(Me.SC_VMM)
        Me.Name = "VMMForm"
        Me.SizeGripStyle = System.Windows.Forms.SizeGripStyle.Show
        Me.Text = "Value Mapping Model"
        Me.SC_VMM.Panel1.ResumeLayout(False)
        Me.SC_VMM.Panel1.PerformLayout()
        Me.SC_VMM.Panel2.ResumeLayout(False)
        Me.SC_VMM.ResumeLayout(False)
        Me.pnl_bottom.ResumeLayout(False)
        Me.pnl_bottom_rt.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents SC_VMM As System.Windows.Forms.SplitContainer
    Friend WithEvents cb_ValType_VMM As System.Windows.Forms.ComboBox
    Friend WithEvents btn_VMMHelp As System.Windows.Forms.Button
    Friend WithEvents btn_VMMCancel As System.Windows.Forms.Button
    Friend WithEvents btn_RunVMM As System.Windows.Forms.Button
    Friend WithEvents lbl_ValType_VMM As System.Windows.Forms.Label
    Friend WithEvents tb_model_VMM As System.Windows.Forms.RichTextBox
    Friend WithEvents tb_ValType_VMM As System.Windows.Forms.RichTextBox
    Friend WithEvents pnl_bottom As System.Windows.Forms.Panel
    Friend WithEvents pnl_bottom_rt As System.Windows.Forms.Panel
    Friend WithEvents btn_VMMtoolHelp As System.Windows.Forms.Button
    Friend WithEvents tb_mess_vmm As System.Windows.Forms.TextBox
End Class
