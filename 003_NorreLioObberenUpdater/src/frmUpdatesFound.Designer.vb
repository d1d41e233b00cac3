<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmUpdatesFound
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmUpdatesFound))
        Me.TableLayoutPanel1 = New System.Windows.Forms.TableLayoutPanel()
        Me.Cancel_Button = New System.Windows.Forms.Button()
        Me.OK_Button = New System.Windows.Forms.Button()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.Label5 = New System.Windows.Forms.Label()
        Me.TabControl1 = New System.Windows.Forms.TabControl()
        Me.TabPage1 = New System.Windows.Forms.TabPage()
        Me.lblDatePublished = New System.Windows.Forms.Label()
        Me.lblDBUpWarning = New System.Windows.Forms.Label()
        Me.Label11 = New System.Windows.Forms.Label()
        Me.TableLayoutPanel2 = New System.Windows.Forms.TableLayoutPanel()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.lblDBUpReg = New System.Windows.Forms.Label()
        Me.lblSoftUpReg = New System.Windows.Forms.Label()
        Me.Label7 = New System.Windows.Forms.Label()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.Label10 = New System.Windows.Forms.Label()
        Me.lblYourSoftware = New System.Windows.Forms.Label()
        Me.lblYourDatabase = New System.Windows.Forms.Label()
        Me.lblCurrentSoftware = New System.Windows.Forms.Label()
        Me.lblCurrentDatabase = New System.Windows.Forms.Label()
        Me.GroupBox1 = New System.Windows.Forms.GroupBox()
        Me.optCustomDownload = New System.Windows.Forms.RadioButton()
        Me.optDownload = New System.Windows.Forms.RadioButton()
        Me.optAutomatic = New System.Windows.Forms.RadioButton()
        Me.TabPage2 = New System.Windows.Forms.TabPage()
        Me.txtNotes = New System.Windows.Forms.TextBox()
        Me.Panel1 = New System.Windows.Forms.Panel()
        Me.Label6 = New System.Windows.Forms.Label()
        Me.TabPage4 = New System.Windows.Forms.TabPage()
        Me.Panel5 = New System.Windows.Forms.Panel()
        Me.rtfAllHistory = New System.Windows.Forms.RichTextBox()
        Me.Panel4 = New System.Windows.Forms.Panel()
        Me.Label9 = New System.Windows.Forms.Label()
        Me.lnkSaveToFile = New System.Windows.Forms.LinkLabel()
        Me.rtfSave = New System.Windows.Forms.SaveFileDialog()
        Me.PictureBox1 = New System.Windows.Forms.PictureBox()
        Me.TableLayoutPanel1.SuspendLayout()
        Me.TabControl1.SuspendLayout()
        Me.TabPage1.SuspendLayout()
        Me.TableLayoutPanel2.SuspendLayout()
        Me.GroupBox1.SuspendLayout()
        Me.TabPage2.SuspendLayout()
        Me.Panel1.SuspendLayout()
        Me.TabPage4.SuspendLayout()
        Me.Panel5.SuspendLayout()
        Me.Panel4.SuspendLayout()
        CType(Me.PictureBox1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'TableLayoutPanel1
        '
        Me.TableLayoutPanel1.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.TableLayoutPanel1.ColumnCount = 2
        Me.TableLayoutPanel1.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 50.0!))
        Me.TableLayoutPanel1.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 50.0!))
        Me.TableLayoutPanel1.Controls.Add(Me.Cancel_Button, 0, 0)
        Me.TableLayoutPanel1.Controls.Add(Me.OK_Button, 0, 0)
        Me.TableLayoutPanel1.Location = New System.Drawing.Point(403, 481)
        Me.TableLayoutPanel1.Name = "TableLayoutPanel1"
        Me.TableLayoutPanel1.RowCount = 1
        Me.TableLayoutPanel1.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 50.0!))
        Me.TableLayoutPanel1.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 50.0!))
        Me.TableLayoutPanel1.Size = New System.Drawing.Size(146, 29)
        Me.TableLayoutPanel1.TabIndex = 0
        '
        'Cancel_Button
        '
        Me.Cancel_Button.Anchor = System.Windows.Forms.AnchorStyles.None
        Me.Cancel_Button.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.Cancel_Button.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.Cancel_Button.Location = New System.Drawing.Point(76, 3)
        Me.Cancel_Button.Name = "Cancel_Button"
        Me.Cancel_Button.Size = New System.Drawing.Size(67, 23)
        Me.Cancel_Button.TabIndex = 1
        Me.Cancel_Button.Text = "Cancel"
        Me.Cancel_Button.UseVisualStyleBackColor = False
        '
        'OK_Button
        '
        Me.OK_Button.Anchor = System.Windows.Forms.AnchorStyles.None
        Me.OK_Button.DialogResult = System.Windows.Forms.DialogResult.OK
        Me.OK_Button.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.OK_Button.Location = New System.Drawing.Point(3, 3)
        Me.OK_Button.Name = "OK_Button"
        Me.OK_Button.Size = New System.Drawing.Size(67, 23)
        Me.OK_Button.TabIndex = 0
        Me.OK_Button.Text = "Update"
        Me.OK_Button.UseVisualStyleBackColor = False
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(13, 89)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(335, 13)
        Me.Label1.TabIndex = 27
        Me.Label1.Text = "An update was found for your version of Obberen Accounting:"
        '
        'Label5
        '
        Me.Label5.AutoSize = True
        Me.Label5.Font = New System.Drawing.Font("Century Gothic", 14.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label5.ForeColor = System.Drawing.Color.Red
        Me.Label5.Location = New System.Drawing.Point(460, 81)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(88, 23)
        Me.Label5.TabIndex = 28
        Me.Label5.Text = "Updates"
        '
        'TabControl1
        '
        Me.TabControl1.Controls.Add(Me.TabPage1)
        Me.TabControl1.Controls.Add(Me.TabPage2)
        Me.TabControl1.Controls.Add(Me.TabPage4)
        Me.TabControl1.ItemSize = New System.Drawing.Size(62, 23)
        Me.TabControl1.Location = New System.Drawing.Point(12, 117)
        Me.TabControl1.Name = "TabControl1"
        Me.TabControl1.SelectedIndex = 0
        Me.TabControl1.Size = New System.Drawing.Size(536, 355)
        Me.TabControl1.TabIndex = 29
        '
        'TabPage1
        '
        Me.TabPage1.Controls.Add(Me.lblDatePublished)
        Me.TabPage1.Controls.Add(Me.lblDBUpWarning)
        Me.TabPage1.Controls.Add(Me.Label11)
        Me.TabPage1.Controls.Add(Me.TableLayoutPanel2)
        Me.TabPage1.Controls.Add(Me.GroupBox1)
        Me.TabPage1.Location = New System.Drawing.Point(4, 27)
        Me.TabPage1.Name = "TabPage1"
        Me.TabPage1.Padding = New System.Windows.Forms.Padding(3)
        Me.TabPage1.Size = New System.Drawing.Size(528, 324)
        Me.TabPage1.TabIndex = 0
        Me.TabPage1.Text = "Update Information"
        Me.TabPage1.UseVisualStyleBackColor = True
        '
        'lblDatePublished
        '
        Me.lblDatePublished.AutoSize = True
        Me.lblDatePublished.Location = New System.Drawing.Point(110, 103)
        Me.lblDatePublished.Name = "lblDatePublished"
        Me.lblDatePublished.Size = New System.Drawing.Size(95, 13)
        Me.lblDatePublished.TabIndex = 35
        Me.lblDatePublished.Text = "lblDatePublished"
        '
        'lblDBUpWarning
        '
        Me.lblDBUpWarning.AutoSize = True
        Me.lblDBUpWarning.ForeColor = System.Drawing.Color.Red
        Me.lblDBUpWarning.Location = New System.Drawing.Point(15, 247)
        Me.lblDBUpWarning.Name = "lblDBUpWarning"
        Me.lblDBUpWarning.Size = New System.Drawing.Size(95, 13)
        Me.lblDBUpWarning.TabIndex = 34
        Me.lblDBUpWarning.Text = "lblDBUpWarning"
        Me.lblDBUpWarning.Visible = False
        '
        'Label11
        '
        Me.Label11.AutoSize = True
        Me.Label11.Location = New System.Drawing.Point(22, 103)
        Me.Label11.Name = "Label11"
        Me.Label11.Size = New System.Drawing.Size(88, 13)
        Me.Label11.TabIndex = 33
        Me.Label11.Text = "Date Published:"
        '
        'TableLayoutPanel2
        '
        Me.TableLayoutPanel2.CellBorderStyle = System.Windows.Forms.TableLayoutPanelCellBorderStyle.[Single]
        Me.TableLayoutPanel2.ColumnCount = 4
        Me.TableLayoutPanel2.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 25.0!))
        Me.TableLayoutPanel2.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 25.0!))
        Me.TableLayoutPanel2.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 25.0!))
        Me.TableLayoutPanel2.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 25.0!))
        Me.TableLayoutPanel2.Controls.Add(Me.Label4, 0, 1)
        Me.TableLayoutPanel2.Controls.Add(Me.lblDBUpReg, 3, 2)
        Me.TableLayoutPanel2.Controls.Add(Me.lblSoftUpReg, 3, 1)
        Me.TableLayoutPanel2.Controls.Add(Me.Label7, 0, 2)
        Me.TableLayoutPanel2.Controls.Add(Me.Label2, 1, 0)
        Me.TableLayoutPanel2.Controls.Add(Me.Label3, 2, 0)
        Me.TableLayoutPanel2.Controls.Add(Me.Label10, 3, 0)
        Me.TableLayoutPanel2.Controls.Add(Me.lblYourSoftware, 1, 1)
        Me.TableLayoutPanel2.Controls.Add(Me.lblYourDatabase, 1, 2)
        Me.TableLayoutPanel2.Controls.Add(Me.lblCurrentSoftware, 2, 1)
        Me.TableLayoutPanel2.Controls.Add(Me.lblCurrentDatabase, 2, 2)
        Me.TableLayoutPanel2.Location = New System.Drawing.Point(18, 19)
        Me.TableLayoutPanel2.Name = "TableLayoutPanel2"
        Me.TableLayoutPanel2.RowCount = 3
        Me.TableLayoutPanel2.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 33.33333!))
        Me.TableLayoutPanel2.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 33.33333!))
        Me.TableLayoutPanel2.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 33.33333!))
        Me.TableLayoutPanel2.Size = New System.Drawing.Size(493, 67)
        Me.TableLayoutPanel2.TabIndex = 32
        '
        'Label4
        '
        Me.Label4.AutoSize = True
        Me.Label4.Dock = System.Windows.Forms.DockStyle.Fill
        Me.Label4.Location = New System.Drawing.Point(4, 23)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(116, 21)
        Me.Label4.TabIndex = 18
        Me.Label4.Text = "Software"
        Me.Label4.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'lblDBUpReg
        '
        Me.lblDBUpReg.AutoSize = True
        Me.lblDBUpReg.Dock = System.Windows.Forms.DockStyle.Fill
        Me.lblDBUpReg.Location = New System.Drawing.Point(373, 45)
        Me.lblDBUpReg.Name = "lblDBUpReg"
        Me.lblDBUpReg.Size = New System.Drawing.Size(116, 21)
        Me.lblDBUpReg.TabIndex = 17
        Me.lblDBUpReg.Text = "lblDBUpReg"
        Me.lblDBUpReg.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'lblSoftUpReg
        '
        Me.lblSoftUpReg.AutoSize = True
        Me.lblSoftUpReg.Dock = System.Windows.Forms.DockStyle.Fill
        Me.lblSoftUpReg.Location = New System.Drawing.Point(373, 23)
        Me.lblSoftUpReg.Name = "lblSoftUpReg"
        Me.lblSoftUpReg.Size = New System.Drawing.Size(116, 21)
        Me.lblSoftUpReg.TabIndex = 16
        Me.lblSoftUpReg.Text = "lblSoftUpReg"
        Me.lblSoftUpReg.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'Label7
        '
        Me.Label7.AutoSize = True
        Me.Label7.Dock = System.Windows.Forms.DockStyle.Fill
        Me.Label7.Location = New System.Drawing.Point(4, 45)
        Me.Label7.Name = "Label7"
        Me.Label7.Size = New System.Drawing.Size(116, 21)
        Me.Label7.TabIndex = 19
        Me.Label7.Text = "Data"
        Me.Label7.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Dock = System.Windows.Forms.DockStyle.Fill
        Me.Label2.Location = New System.Drawing.Point(127, 1)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(116, 21)
        Me.Label2.TabIndex = 20
        Me.Label2.Text = "Your Version"
        Me.Label2.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.Dock = System.Windows.Forms.DockStyle.Fill
        Me.Label3.Location = New System.Drawing.Point(250, 1)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(116, 21)
        Me.Label3.TabIndex = 21
        Me.Label3.Text = "Current Version"
        Me.Label3.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'Label10
        '
        Me.Label10.AutoSize = True
        Me.Label10.Dock = System.Windows.Forms.DockStyle.Fill
        Me.Label10.Location = New System.Drawing.Point(373, 1)
        Me.Label10.Name = "Label10"
        Me.Label10.Size = New System.Drawing.Size(116, 21)
        Me.Label10.TabIndex = 22
        Me.Label10.Text = "Update Required"
        Me.Label10.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'lblYourSoftware
        '
        Me.lblYourSoftware.AutoSize = True
        Me.lblYourSoftware.BackColor = System.Drawing.Color.LightGoldenrodYellow
        Me.lblYourSoftware.Dock = System.Windows.Forms.DockStyle.Fill
        Me.lblYourSoftware.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblYourSoftware.Location = New System.Drawing.Point(127, 23)
        Me.lblYourSoftware.Name = "lblYourSoftware"
        Me.lblYourSoftware.Size = New System.Drawing.Size(116, 21)
        Me.lblYourSoftware.TabIndex = 23
        Me.lblYourSoftware.Text = "lblYourSoftware"
        Me.lblYourSoftware.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'lblYourDatabase
        '
        Me.lblYourDatabase.AutoSize = True
        Me.lblYourDatabase.BackColor = System.Drawing.Color.LightGoldenrodYellow
        Me.lblYourDatabase.Dock = System.Windows.Forms.DockStyle.Fill
        Me.lblYourDatabase.Location = New System.Drawing.Point(127, 45)
        Me.lblYourDatabase.Name = "lblYourDatabase"
        Me.lblYourDatabase.Size = New System.Drawing.Size(116, 21)
        Me.lblYourDatabase.TabIndex = 24
        Me.lblYourDatabase.Text = "lblYourDatabase"
        Me.lblYourDatabase.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'lblCurrentSoftware
        '
        Me.lblCurrentSoftware.AutoSize = True
        Me.lblCurrentSoftware.BackColor = System.Drawing.Color.Honeydew
        Me.lblCurrentSoftware.Dock = System.Windows.Forms.DockStyle.Fill
        Me.lblCurrentSoftware.Location = New System.Drawing.Point(250, 23)
        Me.lblCurrentSoftware.Name = "lblCurrentSoftware"
        Me.lblCurrentSoftware.Size = New System.Drawing.Size(116, 21)
        Me.lblCurrentSoftware.TabIndex = 25
        Me.lblCurrentSoftware.Text = "lblCurrentSoftware"
        Me.lblCurrentSoftware.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'lblCurrentDatabase
        '
        Me.lblCurrentDatabase.AutoSize = True
        Me.lblCurrentDatabase.BackColor = System.Drawing.Color.Honeydew
        Me.lblCurrentDatabase.Dock = System.Windows.Forms.DockStyle.Fill
        Me.lblCurrentDatabase.Location = New System.Drawing.Point(250, 45)
        Me.lblCurrentDatabase.Name = "lblCurrentDatabase"
        Me.lblCurrentDatabase.Size = New System.Drawing.Size(116, 21)
        Me.lblCurrentDatabase.TabIndex = 26
        Me.lblCurrentDatabase.Text = "lblCurrentDatabase"
        Me.lblCurrentDatabase.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'GroupBox1
        '
        Me.GroupBox1.Controls.Add(Me.optCustomDownload)
        Me.GroupBox1.Controls.Add(Me.optDownload)
        Me.GroupBox1.Controls.Add(Me.optAutomatic)
        Me.GroupBox1.Location = New System.Drawing.Point(18, 131)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(493, 93)
        Me.GroupBox1.TabIndex = 31
        Me.GroupBox1.TabStop = False
        Me.GroupBox1.Text = "Delivery Options"
        '
        'optCustomDownload
        '
        Me.optCustomDownload.AutoSize = True
        Me.optCustomDownload.Location = New System.Drawing.Point(16, 65)
        Me.optCustomDownload.Name = "optCustomDownload"
        Me.optCustomDownload.Size = New System.Drawing.Size(411, 17)
        Me.optCustomDownload.TabIndex = 33
        Me.optCustomDownload.TabStop = True
        Me.optCustomDownload.Text = "Download the update, do not install it, and let me choose where to save it."
        Me.optCustomDownload.UseVisualStyleBackColor = True
        '
        'optDownload
        '
        Me.optDownload.AutoSize = True
        Me.optDownload.Location = New System.Drawing.Point(16, 42)
        Me.optDownload.Name = "optDownload"
        Me.optDownload.Size = New System.Drawing.Size(321, 17)
        Me.optDownload.TabIndex = 13
        Me.optDownload.TabStop = True
        Me.optDownload.Text = "Download the update to my desktop but do not install it."
        Me.optDownload.UseVisualStyleBackColor = True
        '
        'optAutomatic
        '
        Me.optAutomatic.AutoSize = True
        Me.optAutomatic.Location = New System.Drawing.Point(16, 19)
        Me.optAutomatic.Name = "optAutomatic"
        Me.optAutomatic.Size = New System.Drawing.Size(270, 17)
        Me.optAutomatic.TabIndex = 12
        Me.optAutomatic.TabStop = True
        Me.optAutomatic.Text = "Download the update and install automatically."
        Me.optAutomatic.UseVisualStyleBackColor = True
        '
        'TabPage2
        '
        Me.TabPage2.Controls.Add(Me.txtNotes)
        Me.TabPage2.Controls.Add(Me.Panel1)
        Me.TabPage2.Location = New System.Drawing.Point(4, 27)
        Me.TabPage2.Name = "TabPage2"
        Me.TabPage2.Padding = New System.Windows.Forms.Padding(3)
        Me.TabPage2.Size = New System.Drawing.Size(528, 324)
        Me.TabPage2.TabIndex = 1
        Me.TabPage2.Text = "Release Notes"
        Me.TabPage2.UseVisualStyleBackColor = True
        '
        'txtNotes
        '
        Me.txtNotes.AcceptsReturn = True
        Me.txtNotes.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.txtNotes.Dock = System.Windows.Forms.DockStyle.Fill
        Me.txtNotes.Location = New System.Drawing.Point(3, 23)
        Me.txtNotes.Multiline = True
        Me.txtNotes.Name = "txtNotes"
        Me.txtNotes.ReadOnly = True
        Me.txtNotes.ScrollBars = System.Windows.Forms.ScrollBars.Vertical
        Me.txtNotes.Size = New System.Drawing.Size(522, 298)
        Me.txtNotes.TabIndex = 34
        '
        'Panel1
        '
        Me.Panel1.AutoSize = True
        Me.Panel1.BackColor = System.Drawing.Color.FromArgb(CType(CType(222, Byte), Integer), CType(CType(222, Byte), Integer), CType(CType(222, Byte), Integer))
        Me.Panel1.Controls.Add(Me.Label6)
        Me.Panel1.Dock = System.Windows.Forms.DockStyle.Top
        Me.Panel1.Location = New System.Drawing.Point(3, 3)
        Me.Panel1.Name = "Panel1"
        Me.Panel1.Size = New System.Drawing.Size(522, 20)
        Me.Panel1.TabIndex = 33
        '
        'Label6
        '
        Me.Label6.AutoSize = True
        Me.Label6.Location = New System.Drawing.Point(3, 7)
        Me.Label6.Name = "Label6"
        Me.Label6.Size = New System.Drawing.Size(225, 13)
        Me.Label6.TabIndex = 34
        Me.Label6.Text = "Notes pertaining to this particular update:"
        '
        'TabPage4
        '
        Me.TabPage4.Controls.Add(Me.Panel5)
        Me.TabPage4.Controls.Add(Me.Panel4)
        Me.TabPage4.Location = New System.Drawing.Point(4, 27)
        Me.TabPage4.Name = "TabPage4"
        Me.TabPage4.Size = New System.Drawing.Size(528, 324)
        Me.TabPage4.TabIndex = 3
        Me.TabPage4.Text = "Version History"
        Me.TabPage4.UseVisualStyleBackColor = True
        '
        'Panel5
        '
        Me.Panel5.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.Panel5.Controls.Add(Me.rtfAllHistory)
        Me.Panel5.Dock = System.Windows.Forms.DockStyle.Fill
        Me.Panel5.Location = New System.Drawing.Point(0, 33)
        Me.Panel5.Name = "Panel5"
        Me.Panel5.Size = New System.Drawing.Size(528, 291)
        Me.Panel5.TabIndex = 36
        '
        'rtfAllHistory
        '
        Me.rtfAllHistory.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.rtfAllHistory.Dock = System.Windows.Forms.DockStyle.Fill
        Me.rtfAllHistory.Location = New System.Drawing.Point(0, 0)
        Me.rtfAllHistory.Name = "rtfAllHistory"
        Me.rtfAllHistory.ReadOnly = True
        Me.rtfAllHistory.Size = New System.Drawing.Size(526, 289)
        Me.rtfAllHistory.TabIndex = 37
        Me.rtfAllHistory.Text = ""
        '
        'Panel4
        '
        Me.Panel4.BackColor = System.Drawing.Color.WhiteSmoke
        Me.Panel4.Controls.Add(Me.Label9)
        Me.Panel4.Controls.Add(Me.lnkSaveToFile)
        Me.Panel4.Dock = System.Windows.Forms.DockStyle.Top
        Me.Panel4.Location = New System.Drawing.Point(0, 0)
        Me.Panel4.Name = "Panel4"
        Me.Panel4.Size = New System.Drawing.Size(528, 33)
        Me.Panel4.TabIndex = 35
        '
        'Label9
        '
        Me.Label9.AutoSize = True
        Me.Label9.Location = New System.Drawing.Point(3, 10)
        Me.Label9.Name = "Label9"
        Me.Label9.Size = New System.Drawing.Size(197, 13)
        Me.Label9.TabIndex = 39
        Me.Label9.Text = "All product version history (changes):"
        '
        'lnkSaveToFile
        '
        Me.lnkSaveToFile.ActiveLinkColor = System.Drawing.Color.Blue
        Me.lnkSaveToFile.AutoSize = True
        Me.lnkSaveToFile.Location = New System.Drawing.Point(212, 10)
        Me.lnkSaveToFile.Name = "lnkSaveToFile"
        Me.lnkSaveToFile.Size = New System.Drawing.Size(65, 13)
        Me.lnkSaveToFile.TabIndex = 38
        Me.lnkSaveToFile.TabStop = True
        Me.lnkSaveToFile.Text = "Save to File"
        Me.lnkSaveToFile.VisitedLinkColor = System.Drawing.Color.Blue
        '
        'rtfSave
        '
        Me.rtfSave.DefaultExt = "rtf"
        Me.rtfSave.Filter = "Rich Text Files|*.rtf"
        Me.rtfSave.RestoreDirectory = True
        Me.rtfSave.Title = "Save File As..."
        '
        'PictureBox1
        '
        Me.PictureBox1.Image = Global.NorreLio.ObberenUpdater.My.Resources.Resources.Flex_Header_logo_End_2012
        Me.PictureBox1.Location = New System.Drawing.Point(12, 12)
        Me.PictureBox1.Name = "PictureBox1"
        Me.PictureBox1.Size = New System.Drawing.Size(536, 64)
        Me.PictureBox1.SizeMode = System.Windows.Forms.PictureBoxSizeMode.AutoSize
        Me.PictureBox1.TabIndex = 39
        Me.PictureBox1.TabStop = False
        '
        'frmUpdatesFound
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.Color.FromArgb(CType(CType(222, Byte), Integer), CType(CType(222, Byte), Integer), CType(CType(222, Byte), Integer))
        Me.ClientSize = New System.Drawing.Size(558, 517)
        Me.Controls.Add(Me.TabControl1)
        Me.Controls.Add(Me.Label5)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.TableLayoutPanel1)
        Me.Controls.Add(Me.PictureBox1)
        Me.Font = New System.Drawing.Font("Segoe UI", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.Name = "frmUpdatesFound"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Obberen Accounting Updater"
        Me.TopMost = True
        Me.TableLayoutPanel1.ResumeLayout(False)
        Me.TabControl1.ResumeLayout(False)
        Me.TabPage1.ResumeLayout(False)
        Me.TabPage1.PerformLayout()
        Me.TableLayoutPanel2.ResumeLayout(False)
        Me.TableLayoutPanel2.PerformLayout()
        Me.GroupBox1.ResumeLayout(False)
        Me.GroupBox1.PerformLayout()
        Me.TabPage2.ResumeLayout(False)
        Me.TabPage2.PerformLayout()
        Me.Panel1.ResumeLayout(False)
        Me.Panel1.PerformLayout()
        Me.TabPage4.ResumeLayout(False)
        Me.Panel5.ResumeLayout(False)
        Me.Panel4.ResumeLayout(False)
        Me.Panel4.PerformLayout()
        CType(Me.PictureBox1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents TableLayoutPanel1 As System.Windows.Forms.TableLayoutPanel
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents Label5 As System.Windows.Forms.Label
    Friend WithEvents TabControl1 As System.Windows.Forms.TabControl
    Friend WithEvents TabPage1 As System.Windows.Forms.TabPage
    Friend WithEvents TabPage2 As System.Windows.Forms.TabPage
    Friend WithEvents TabPage4 As System.Windows.Forms.TabPage
    Friend WithEvents PictureBox1 As System.Windows.Forms.PictureBox
    Friend WithEvents rtfSave As System.Windows.Forms.SaveFileDialog
    Friend WithEvents Cancel_Button As System.Windows.Forms.Button
    Friend WithEvents OK_Button As System.Windows.Forms.Button
    Friend WithEvents lblDatePublished As System.Windows.Forms.Label
    Friend WithEvents lblDBUpWarning As System.Windows.Forms.Label
    Friend WithEvents Label11 As System.Windows.Forms.Label
    Friend WithEvents TableLayoutPanel2 As System.Windows.Forms.TableLayoutPanel
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents lblDBUpReg As System.Windows.Forms.Label
    Friend WithEvents lblSoftUpReg As System.Windows.Forms.Label
    Friend WithEvents Label7 As System.Windows.Forms.Label
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents Label10 As System.Windows.Forms.Label
    Friend WithEvents lblYourSoftware As System.Windows.Forms.Label
    Friend WithEvents lblYourDatabase As System.Windows.Forms.Label
    Friend WithEvents lblCurrentSoftware As System.Windows.Forms.Label
    Friend WithEvents lblCurrentDatabase As System.Windows.Forms.Label
    Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
    Friend WithEvents optDownload As System.Windows.Forms.RadioButton
    Friend WithEvents optAutomatic As System.Windows.Forms.RadioButton
    Friend WithEvents optCustomDownload As System.Windows.Forms.RadioButton
    Friend WithEvents txtNotes As System.Windows.Forms.TextBox
    Friend WithEvents Panel1 As System.Windows.Forms.Panel
    Friend WithEvents Label6 As System.Windows.Forms.Label
    Friend WithEvents Panel5 As System.Windows.Forms.Panel
    Friend WithEvents rtfAllHistory As System.Windows.Forms.RichTextBox
    Friend WithEvents Panel4 As System.Windows.Forms.Panel
    Friend WithEvents Label9 As System.Windows.Forms.Label
    Friend WithEvents lnkSaveToFile As System.Windows.Forms.LinkLabel

End Class
