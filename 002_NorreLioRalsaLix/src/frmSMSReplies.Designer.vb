<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmSMSReplies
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmSMSReplies))
        Me.ToolStrip1 = New System.Windows.Forms.ToolStrip
        Me.ToolStripLabel1 = New System.Windows.Forms.ToolStripLabel
        Me.cboFindReplies = New System.Windows.Forms.ToolStripComboBox
        Me.ToolStripSeparator1 = New System.Windows.Forms.ToolStripSeparator
        Me.btnExportToExcel = New System.Windows.Forms.ToolStripButton
        Me.ToolStripSeparator2 = New System.Windows.Forms.ToolStripSeparator
        Me.btnSendReply = New System.Windows.Forms.ToolStripButton
        Me.btnGetNow = New System.Windows.Forms.ToolStripButton
        Me.flxReplies = New C1.Win.C1FlexGrid.C1FlexGrid
        Me.sfdExcel = New System.Windows.Forms.SaveFileDialog
        Me.ToolStrip1.SuspendLayout()
        CType(Me.flxReplies, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'ToolStrip1
        '
        Me.ToolStrip1.BackColor = System.Drawing.Color.FromArgb(CType(CType(222, Byte), Integer), CType(CType(222, Byte), Integer), CType(CType(222, Byte), Integer))
        Me.ToolStrip1.Font = New System.Drawing.Font("Segoe UI", 9.0!)
        Me.ToolStrip1.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.ToolStripLabel1, Me.cboFindReplies, Me.ToolStripSeparator1, Me.btnExportToExcel, Me.ToolStripSeparator2, Me.btnSendReply, Me.btnGetNow})
        Me.ToolStrip1.Location = New System.Drawing.Point(0, 0)
        Me.ToolStrip1.Name = "ToolStrip1"
        Me.ToolStrip1.Size = New System.Drawing.Size(757, 25)
        Me.ToolStrip1.TabIndex = 1
        Me.ToolStrip1.Tag = ""
        Me.ToolStrip1.Text = "ToolStrip1"
        '
        'ToolStripLabel1
        '
        Me.ToolStripLabel1.Name = "ToolStripLabel1"
        Me.ToolStripLabel1.Size = New System.Drawing.Size(76, 22)
        Me.ToolStripLabel1.Text = "Filter Replies:"
        '
        'cboFindReplies
        '
        Me.cboFindReplies.Items.AddRange(New Object() {"New Replies", "All Replies"})
        Me.cboFindReplies.Name = "cboFindReplies"
        Me.cboFindReplies.Size = New System.Drawing.Size(121, 25)
        '
        'ToolStripSeparator1
        '
        Me.ToolStripSeparator1.Name = "ToolStripSeparator1"
        Me.ToolStripSeparator1.Size = New System.Drawing.Size(6, 25)
        '
        'btnExportToExcel
        '
        Me.btnExportToExcel.Image = My.Resources.Resources.Save
        Me.btnExportToExcel.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.btnExportToExcel.Name = "btnExportToExcel"
        Me.btnExportToExcel.Size = New System.Drawing.Size(103, 22)
        Me.btnExportToExcel.Tag = "Export Replies to Excel"
        Me.btnExportToExcel.Text = "Export to Excel"
        Me.btnExportToExcel.ToolTipText = "Export Replies to Excel"
        '
        'ToolStripSeparator2
        '
        Me.ToolStripSeparator2.Name = "ToolStripSeparator2"
        Me.ToolStripSeparator2.Size = New System.Drawing.Size(6, 25)
        '
        'btnSendReply
        '
        Me.btnSendReply.Image = My.Resources.Resources.Symbol_Chat_Replies
        Me.btnSendReply.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.btnSendReply.Name = "btnSendReply"
        Me.btnSendReply.Size = New System.Drawing.Size(85, 22)
        Me.btnSendReply.Tag = "Send Reply to SMS Message Sender"
        Me.btnSendReply.Text = "Send Reply"
        Me.btnSendReply.ToolTipText = "Send Reply to SMS Message Sender"
        '
        'btnGetNow
        '
        Me.btnGetNow.Alignment = System.Windows.Forms.ToolStripItemAlignment.Right
        Me.btnGetNow.Image = My.Resources.Resources.Restart
        Me.btnGetNow.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.btnGetNow.Name = "btnGetNow"
        Me.btnGetNow.Size = New System.Drawing.Size(73, 22)
        Me.btnGetNow.Text = "Get Now"
        '
        'flxReplies
        '
        Me.flxReplies.AllowDragging = C1.Win.C1FlexGrid.AllowDraggingEnum.None
        Me.flxReplies.AutoClipboard = True
        Me.flxReplies.BorderStyle = C1.Win.C1FlexGrid.Util.BaseControls.BorderStyleEnum.XpThemes
        Me.flxReplies.ColumnInfo = resources.GetString("flxReplies.ColumnInfo")
        Me.flxReplies.Dock = System.Windows.Forms.DockStyle.Fill
        Me.flxReplies.ExtendLastCol = True
        Me.flxReplies.HighLight = C1.Win.C1FlexGrid.HighLightEnum.Never
        Me.flxReplies.KeyActionEnter = C1.Win.C1FlexGrid.KeyActionEnum.MoveAcrossOut
        Me.flxReplies.Location = New System.Drawing.Point(0, 25)
        Me.flxReplies.Name = "flxReplies"
        Me.flxReplies.Rows.Count = 1
        Me.flxReplies.Rows.DefaultSize = 21
        Me.flxReplies.Size = New System.Drawing.Size(757, 329)
        Me.flxReplies.StyleInfo = resources.GetString("flxReplies.StyleInfo")
        Me.flxReplies.TabIndex = 2
        Me.flxReplies.VisualStyle = C1.Win.C1FlexGrid.VisualStyle.Office2007Silver
        '
        'sfdExcel
        '
        Me.sfdExcel.DefaultExt = "xls"
        Me.sfdExcel.FileName = "Export.xls"
        Me.sfdExcel.Filter = "Excel 95-2003|*.xls|Excel 2007|*.xlsx"
        Me.sfdExcel.RestoreDirectory = True
        Me.sfdExcel.Title = "Save Excel File As..."
        '
        'frmSMSReplies
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.Color.FromArgb(CType(CType(222, Byte), Integer), CType(CType(222, Byte), Integer), CType(CType(222, Byte), Integer))
        Me.ClientSize = New System.Drawing.Size(757, 354)
        Me.Controls.Add(Me.flxReplies)
        Me.Controls.Add(Me.ToolStrip1)
        Me.Font = New System.Drawing.Font("Segoe UI", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.Name = "frmSMSReplies"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Replies"
        Me.ToolStrip1.ResumeLayout(False)
        Me.ToolStrip1.PerformLayout()
        CType(Me.flxReplies, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents ToolStrip1 As System.Windows.Forms.ToolStrip
    Friend WithEvents btnExportToExcel As System.Windows.Forms.ToolStripButton
    Friend WithEvents ToolStripSeparator1 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents btnSendReply As System.Windows.Forms.ToolStripButton
    Friend WithEvents btnGetNow As System.Windows.Forms.ToolStripButton
    Friend WithEvents ToolStripLabel1 As System.Windows.Forms.ToolStripLabel
    Friend WithEvents cboFindReplies As System.Windows.Forms.ToolStripComboBox
    Friend WithEvents ToolStripSeparator2 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents flxReplies As C1.Win.C1FlexGrid.C1FlexGrid
    Friend WithEvents sfdExcel As System.Windows.Forms.SaveFileDialog
End Class
