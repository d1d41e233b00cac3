<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmMain
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.ToolStrip1 = New System.Windows.Forms.ToolStrip
        Me.btnNewMessage = New System.Windows.Forms.ToolStripButton
        Me.btnReplies = New System.Windows.Forms.ToolStripButton
        Me.btnCredits = New System.Windows.Forms.ToolStripButton
        Me.btnUpdates = New System.Windows.Forms.ToolStripButton
        Me.btnAbout = New System.Windows.Forms.ToolStripButton
        Me.btnExit = New System.Windows.Forms.ToolStripButton
        Me.PictureBox1 = New System.Windows.Forms.PictureBox
        Me.ToolStrip1.SuspendLayout()
        Me.SuspendLayout()
        '
        'ToolStrip1
        '
        Me.ToolStrip1.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.btnNewMessage, Me.btnReplies, Me.btnCredits, Me.btnUpdates, Me.btnAbout, Me.btnExit})
        Me.ToolStrip1.Name = "ToolStrip1"
        '
        'btnNewMessage
        '
        Me.btnNewMessage.Image = My.Resources.Resources.Symbol_Chat_Replies
        Me.btnNewMessage.Name = "btnNewMessage"
        Me.btnNewMessage.Text = "New Message"
        '
        'btnReplies
        '
        Me.btnReplies.Image = My.Resources.Resources.Restart
        Me.btnReplies.Name = "btnReplies"
        Me.btnReplies.Text = "Replies"
        '
        'btnCredits
        '
        Me.btnCredits.Image = My.Resources.Resources.Find
        Me.btnCredits.Name = "btnCredits"
        Me.btnCredits.Text = "Check Credits"
        '
        'btnUpdates
        '
        Me.btnUpdates.Name = "btnUpdates"
        Me.btnUpdates.Text = "Check for Updates"
        '
        'btnAbout
        '
        Me.btnAbout.Name = "btnAbout"
        Me.btnAbout.Text = "About"
        '
        'btnExit
        '
        Me.btnExit.Alignment = System.Windows.Forms.ToolStripItemAlignment.Right
        Me.btnExit.Name = "btnExit"
        Me.btnExit.Text = "Exit"
        '
        'PictureBox1
        '
        Me.PictureBox1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.PictureBox1.Image = My.Resources.Resources.SMS_Terminal_FW_Header_2012
        Me.PictureBox1.Name = "PictureBox1"
        Me.PictureBox1.SizeMode = System.Windows.Forms.PictureBoxSizeMode.CenterImage
        '
        'frmMain
        '
        Me.BackColor = System.Drawing.Color.FromArgb(CType(CType(222, Byte), Integer), CType(CType(222, Byte), Integer), CType(CType(222, Byte), Integer))
        Me.ClientSize = New System.Drawing.Size(640, 400)
        Me.Controls.Add(Me.PictureBox1)
        Me.Controls.Add(Me.ToolStrip1)
        Me.Font = New System.Drawing.Font("Segoe UI", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Name = "frmMain"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Obberen SMS Terminal"
        Me.ToolStrip1.ResumeLayout(False)
        Me.ToolStrip1.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents ToolStrip1 As System.Windows.Forms.ToolStrip
    Friend WithEvents btnNewMessage As System.Windows.Forms.ToolStripButton
    Friend WithEvents btnReplies As System.Windows.Forms.ToolStripButton
    Friend WithEvents btnCredits As System.Windows.Forms.ToolStripButton
    Friend WithEvents btnUpdates As System.Windows.Forms.ToolStripButton
    Friend WithEvents btnAbout As System.Windows.Forms.ToolStripButton
    Friend WithEvents btnExit As System.Windows.Forms.ToolStripButton
    Friend WithEvents PictureBox1 As System.Windows.Forms.PictureBox
End Class
