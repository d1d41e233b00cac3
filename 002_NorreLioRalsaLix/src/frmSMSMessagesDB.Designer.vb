<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmSMSMessagesDB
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmSMSMessagesDB))
        Me.cboDatabase = New System.Windows.Forms.ComboBox
        Me.Label5 = New System.Windows.Forms.Label
        Me.cmdSelectDB = New System.Windows.Forms.Button
        Me.gbxFilters = New System.Windows.Forms.GroupBox
        Me.txtFilter4 = New System.Windows.Forms.TextBox
        Me.txtFilter3 = New System.Windows.Forms.TextBox
        Me.txtFilter2 = New System.Windows.Forms.TextBox
        Me.txtFilter1 = New System.Windows.Forms.TextBox
        Me.cboOperator4 = New System.Windows.Forms.ComboBox
        Me.cboOperator3 = New System.Windows.Forms.ComboBox
        Me.cboOperator2 = New System.Windows.Forms.ComboBox
        Me.cboOperator1 = New System.Windows.Forms.ComboBox
        Me.cboFilter4 = New System.Windows.Forms.ComboBox
        Me.cboFilter3 = New System.Windows.Forms.ComboBox
        Me.cboFilter2 = New System.Windows.Forms.ComboBox
        Me.cboFilter1 = New System.Windows.Forms.ComboBox
        Me.chkFilter4 = New System.Windows.Forms.CheckBox
        Me.chkFilter3 = New System.Windows.Forms.CheckBox
        Me.chkFilter2 = New System.Windows.Forms.CheckBox
        Me.chkFilter1 = New System.Windows.Forms.CheckBox
        Me.gbxData = New System.Windows.Forms.GroupBox
        Me.cmdGetData = New System.Windows.Forms.Button
        Me.cboSortBy = New System.Windows.Forms.ComboBox
        Me.Label4 = New System.Windows.Forms.Label
        Me.cboFieldCompany = New System.Windows.Forms.ComboBox
        Me.Label3 = New System.Windows.Forms.Label
        Me.cboFieldCellphone = New System.Windows.Forms.ComboBox
        Me.Label2 = New System.Windows.Forms.Label
        Me.cboFieldName = New System.Windows.Forms.ComboBox
        Me.Label1 = New System.Windows.Forms.Label
        Me.flxContacts = New C1.Win.C1FlexGrid.C1FlexGrid
        Me.chkSelectAll = New System.Windows.Forms.CheckBox
        Me.Cancel_Button = New System.Windows.Forms.Button
        Me.OK_Button = New System.Windows.Forms.Button
        Me.gbxFilters.SuspendLayout()
        Me.gbxData.SuspendLayout()
        CType(Me.flxContacts, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'cboDatabase
        '
        Me.cboDatabase.FormattingEnabled = True
        Me.cboDatabase.Location = New System.Drawing.Point(76, 14)
        Me.cboDatabase.Name = "cboDatabase"
        Me.cboDatabase.Size = New System.Drawing.Size(179, 21)
        Me.cboDatabase.TabIndex = 0
        '
        'Label5
        '
        Me.Label5.AutoSize = True
        Me.Label5.Location = New System.Drawing.Point(12, 17)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(58, 13)
        Me.Label5.TabIndex = 8
        Me.Label5.Text = "Database:"
        '
        'cmdSelectDB
        '
        Me.cmdSelectDB.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cmdSelectDB.Location = New System.Drawing.Point(261, 12)
        Me.cmdSelectDB.Name = "cmdSelectDB"
        Me.cmdSelectDB.Size = New System.Drawing.Size(75, 23)
        Me.cmdSelectDB.TabIndex = 1
        Me.cmdSelectDB.Text = "Select"
        Me.cmdSelectDB.UseVisualStyleBackColor = True
        '
        'gbxFilters
        '
        Me.gbxFilters.Controls.Add(Me.txtFilter4)
        Me.gbxFilters.Controls.Add(Me.txtFilter3)
        Me.gbxFilters.Controls.Add(Me.txtFilter2)
        Me.gbxFilters.Controls.Add(Me.txtFilter1)
        Me.gbxFilters.Controls.Add(Me.cboOperator4)
        Me.gbxFilters.Controls.Add(Me.cboOperator3)
        Me.gbxFilters.Controls.Add(Me.cboOperator2)
        Me.gbxFilters.Controls.Add(Me.cboOperator1)
        Me.gbxFilters.Controls.Add(Me.cboFilter4)
        Me.gbxFilters.Controls.Add(Me.cboFilter3)
        Me.gbxFilters.Controls.Add(Me.cboFilter2)
        Me.gbxFilters.Controls.Add(Me.cboFilter1)
        Me.gbxFilters.Controls.Add(Me.chkFilter4)
        Me.gbxFilters.Controls.Add(Me.chkFilter3)
        Me.gbxFilters.Controls.Add(Me.chkFilter2)
        Me.gbxFilters.Controls.Add(Me.chkFilter1)
        Me.gbxFilters.Enabled = False
        Me.gbxFilters.Location = New System.Drawing.Point(12, 49)
        Me.gbxFilters.Name = "gbxFilters"
        Me.gbxFilters.Size = New System.Drawing.Size(700, 130)
        Me.gbxFilters.TabIndex = 2
        Me.gbxFilters.TabStop = False
        Me.gbxFilters.Text = "Filters"
        '
        'txtFilter4
        '
        Me.txtFilter4.Enabled = False
        Me.txtFilter4.Location = New System.Drawing.Point(461, 98)
        Me.txtFilter4.MaxLength = 50
        Me.txtFilter4.Name = "txtFilter4"
        Me.txtFilter4.Size = New System.Drawing.Size(223, 22)
        Me.txtFilter4.TabIndex = 11
        '
        'txtFilter3
        '
        Me.txtFilter3.Enabled = False
        Me.txtFilter3.Location = New System.Drawing.Point(461, 71)
        Me.txtFilter3.MaxLength = 50
        Me.txtFilter3.Name = "txtFilter3"
        Me.txtFilter3.Size = New System.Drawing.Size(223, 22)
        Me.txtFilter3.TabIndex = 8
        '
        'txtFilter2
        '
        Me.txtFilter2.Enabled = False
        Me.txtFilter2.Location = New System.Drawing.Point(461, 44)
        Me.txtFilter2.MaxLength = 50
        Me.txtFilter2.Name = "txtFilter2"
        Me.txtFilter2.Size = New System.Drawing.Size(223, 22)
        Me.txtFilter2.TabIndex = 5
        '
        'txtFilter1
        '
        Me.txtFilter1.Enabled = False
        Me.txtFilter1.Location = New System.Drawing.Point(461, 17)
        Me.txtFilter1.MaxLength = 50
        Me.txtFilter1.Name = "txtFilter1"
        Me.txtFilter1.Size = New System.Drawing.Size(223, 22)
        Me.txtFilter1.TabIndex = 2
        '
        'cboOperator4
        '
        Me.cboOperator4.Enabled = False
        Me.cboOperator4.FormattingEnabled = True
        Me.cboOperator4.Items.AddRange(New Object() {"Equal To (=)", "Not Equal To (<>)", "Less Than (<)", "Greater Than (>)"})
        Me.cboOperator4.Location = New System.Drawing.Point(276, 98)
        Me.cboOperator4.Name = "cboOperator4"
        Me.cboOperator4.Size = New System.Drawing.Size(179, 21)
        Me.cboOperator4.TabIndex = 10
        '
        'cboOperator3
        '
        Me.cboOperator3.Enabled = False
        Me.cboOperator3.FormattingEnabled = True
        Me.cboOperator3.Items.AddRange(New Object() {"Equal To (=)", "Not Equal To (<>)", "Less Than (<)", "Greater Than (>)"})
        Me.cboOperator3.Location = New System.Drawing.Point(276, 71)
        Me.cboOperator3.Name = "cboOperator3"
        Me.cboOperator3.Size = New System.Drawing.Size(179, 21)
        Me.cboOperator3.TabIndex = 7
        '
        'cboOperator2
        '
        Me.cboOperator2.Enabled = False
        Me.cboOperator2.FormattingEnabled = True
        Me.cboOperator2.Items.AddRange(New Object() {"Equal To (=)", "Not Equal To (<>)", "Less Than (<)", "Greater Than (>)"})
        Me.cboOperator2.Location = New System.Drawing.Point(276, 44)
        Me.cboOperator2.Name = "cboOperator2"
        Me.cboOperator2.Size = New System.Drawing.Size(179, 21)
        Me.cboOperator2.TabIndex = 4
        '
        'cboOperator1
        '
        Me.cboOperator1.Enabled = False
        Me.cboOperator1.FormattingEnabled = True
        Me.cboOperator1.Items.AddRange(New Object() {"Equal To (=)", "Not Equal To (<>)", "Less Than (<)", "Greater Than (>)"})
        Me.cboOperator1.Location = New System.Drawing.Point(276, 17)
        Me.cboOperator1.Name = "cboOperator1"
        Me.cboOperator1.Size = New System.Drawing.Size(179, 21)
        Me.cboOperator1.TabIndex = 1
        '
        'cboFilter4
        '
        Me.cboFilter4.Enabled = False
        Me.cboFilter4.FormattingEnabled = True
        Me.cboFilter4.Location = New System.Drawing.Point(91, 98)
        Me.cboFilter4.Name = "cboFilter4"
        Me.cboFilter4.Size = New System.Drawing.Size(179, 21)
        Me.cboFilter4.TabIndex = 9
        '
        'cboFilter3
        '
        Me.cboFilter3.Enabled = False
        Me.cboFilter3.FormattingEnabled = True
        Me.cboFilter3.Location = New System.Drawing.Point(91, 71)
        Me.cboFilter3.Name = "cboFilter3"
        Me.cboFilter3.Size = New System.Drawing.Size(179, 21)
        Me.cboFilter3.TabIndex = 6
        '
        'cboFilter2
        '
        Me.cboFilter2.Enabled = False
        Me.cboFilter2.FormattingEnabled = True
        Me.cboFilter2.Location = New System.Drawing.Point(91, 44)
        Me.cboFilter2.Name = "cboFilter2"
        Me.cboFilter2.Size = New System.Drawing.Size(179, 21)
        Me.cboFilter2.TabIndex = 3
        '
        'cboFilter1
        '
        Me.cboFilter1.Enabled = False
        Me.cboFilter1.FormattingEnabled = True
        Me.cboFilter1.Location = New System.Drawing.Point(91, 17)
        Me.cboFilter1.Name = "cboFilter1"
        Me.cboFilter1.Size = New System.Drawing.Size(179, 21)
        Me.cboFilter1.TabIndex = 0
        '
        'chkFilter4
        '
        Me.chkFilter4.AutoSize = True
        Me.chkFilter4.Location = New System.Drawing.Point(18, 100)
        Me.chkFilter4.Name = "chkFilter4"
        Me.chkFilter4.Size = New System.Drawing.Size(64, 17)
        Me.chkFilter4.TabIndex = 15
        Me.chkFilter4.Text = "Filter 4:"
        Me.chkFilter4.UseVisualStyleBackColor = True
        '
        'chkFilter3
        '
        Me.chkFilter3.AutoSize = True
        Me.chkFilter3.Location = New System.Drawing.Point(21, 73)
        Me.chkFilter3.Name = "chkFilter3"
        Me.chkFilter3.Size = New System.Drawing.Size(64, 17)
        Me.chkFilter3.TabIndex = 14
        Me.chkFilter3.Text = "Filter 3:"
        Me.chkFilter3.UseVisualStyleBackColor = True
        '
        'chkFilter2
        '
        Me.chkFilter2.AutoSize = True
        Me.chkFilter2.Location = New System.Drawing.Point(21, 46)
        Me.chkFilter2.Name = "chkFilter2"
        Me.chkFilter2.Size = New System.Drawing.Size(64, 17)
        Me.chkFilter2.TabIndex = 13
        Me.chkFilter2.Text = "Filter 2:"
        Me.chkFilter2.UseVisualStyleBackColor = True
        '
        'chkFilter1
        '
        Me.chkFilter1.AutoSize = True
        Me.chkFilter1.Location = New System.Drawing.Point(21, 19)
        Me.chkFilter1.Name = "chkFilter1"
        Me.chkFilter1.Size = New System.Drawing.Size(64, 17)
        Me.chkFilter1.TabIndex = 12
        Me.chkFilter1.Text = "Filter 1:"
        Me.chkFilter1.UseVisualStyleBackColor = True
        '
        'gbxData
        '
        Me.gbxData.Controls.Add(Me.cmdGetData)
        Me.gbxData.Controls.Add(Me.cboSortBy)
        Me.gbxData.Controls.Add(Me.Label4)
        Me.gbxData.Controls.Add(Me.cboFieldCompany)
        Me.gbxData.Controls.Add(Me.Label3)
        Me.gbxData.Controls.Add(Me.cboFieldCellphone)
        Me.gbxData.Controls.Add(Me.Label2)
        Me.gbxData.Controls.Add(Me.cboFieldName)
        Me.gbxData.Controls.Add(Me.Label1)
        Me.gbxData.Enabled = False
        Me.gbxData.Location = New System.Drawing.Point(12, 185)
        Me.gbxData.Name = "gbxData"
        Me.gbxData.Size = New System.Drawing.Size(700, 84)
        Me.gbxData.TabIndex = 3
        Me.gbxData.TabStop = False
        Me.gbxData.Text = "Data"
        '
        'cmdGetData
        '
        Me.cmdGetData.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cmdGetData.Location = New System.Drawing.Point(566, 47)
        Me.cmdGetData.Name = "cmdGetData"
        Me.cmdGetData.Size = New System.Drawing.Size(75, 23)
        Me.cmdGetData.TabIndex = 4
        Me.cmdGetData.Text = "Get Data"
        Me.cmdGetData.UseVisualStyleBackColor = True
        '
        'cboSortBy
        '
        Me.cboSortBy.FormattingEnabled = True
        Me.cboSortBy.Location = New System.Drawing.Point(339, 49)
        Me.cboSortBy.Name = "cboSortBy"
        Me.cboSortBy.Size = New System.Drawing.Size(179, 21)
        Me.cboSortBy.TabIndex = 3
        '
        'Label4
        '
        Me.Label4.AutoSize = True
        Me.Label4.Location = New System.Drawing.Point(275, 52)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(46, 13)
        Me.Label4.TabIndex = 8
        Me.Label4.Text = "Sort by:"
        '
        'cboFieldCompany
        '
        Me.cboFieldCompany.FormattingEnabled = True
        Me.cboFieldCompany.Location = New System.Drawing.Point(339, 19)
        Me.cboFieldCompany.Name = "cboFieldCompany"
        Me.cboFieldCompany.Size = New System.Drawing.Size(179, 21)
        Me.cboFieldCompany.TabIndex = 1
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.Location = New System.Drawing.Point(275, 22)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(58, 13)
        Me.Label3.TabIndex = 6
        Me.Label3.Text = "Company:"
        '
        'cboFieldCellphone
        '
        Me.cboFieldCellphone.FormattingEnabled = True
        Me.cboFieldCellphone.Location = New System.Drawing.Point(84, 46)
        Me.cboFieldCellphone.Name = "cboFieldCellphone"
        Me.cboFieldCellphone.Size = New System.Drawing.Size(179, 21)
        Me.cboFieldCellphone.TabIndex = 2
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Location = New System.Drawing.Point(15, 49)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(63, 13)
        Me.Label2.TabIndex = 7
        Me.Label2.Text = "Cellphone:"
        '
        'cboFieldName
        '
        Me.cboFieldName.FormattingEnabled = True
        Me.cboFieldName.Location = New System.Drawing.Point(84, 19)
        Me.cboFieldName.Name = "cboFieldName"
        Me.cboFieldName.Size = New System.Drawing.Size(179, 21)
        Me.cboFieldName.TabIndex = 0
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(15, 22)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(39, 13)
        Me.Label1.TabIndex = 5
        Me.Label1.Text = "Name:"
        '
        'flxContacts
        '
        Me.flxContacts.AllowDragging = C1.Win.C1FlexGrid.AllowDraggingEnum.None
        Me.flxContacts.AutoClipboard = True
        Me.flxContacts.BorderStyle = C1.Win.C1FlexGrid.Util.BaseControls.BorderStyleEnum.XpThemes
        Me.flxContacts.ColumnInfo = resources.GetString("flxContacts.ColumnInfo")
        Me.flxContacts.ExtendLastCol = True
        Me.flxContacts.HighLight = C1.Win.C1FlexGrid.HighLightEnum.Never
        Me.flxContacts.KeyActionEnter = C1.Win.C1FlexGrid.KeyActionEnum.MoveAcrossOut
        Me.flxContacts.Location = New System.Drawing.Point(12, 275)
        Me.flxContacts.Name = "flxContacts"
        Me.flxContacts.Rows.Count = 1
        Me.flxContacts.Rows.DefaultSize = 21
        Me.flxContacts.Size = New System.Drawing.Size(700, 215)
        Me.flxContacts.StyleInfo = resources.GetString("flxContacts.StyleInfo")
        Me.flxContacts.TabIndex = 4
        Me.flxContacts.VisualStyle = C1.Win.C1FlexGrid.VisualStyle.Office2007Silver
        '
        'chkSelectAll
        '
        Me.chkSelectAll.AutoSize = True
        Me.chkSelectAll.Location = New System.Drawing.Point(17, 510)
        Me.chkSelectAll.Name = "chkSelectAll"
        Me.chkSelectAll.Size = New System.Drawing.Size(72, 17)
        Me.chkSelectAll.TabIndex = 5
        Me.chkSelectAll.Text = "Select All"
        Me.chkSelectAll.UseVisualStyleBackColor = True
        '
        'Cancel_Button
        '
        Me.Cancel_Button.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Cancel_Button.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.Cancel_Button.Location = New System.Drawing.Point(638, 506)
        Me.Cancel_Button.Name = "Cancel_Button"
        Me.Cancel_Button.Size = New System.Drawing.Size(75, 23)
        Me.Cancel_Button.TabIndex = 7
        Me.Cancel_Button.Text = "Cancel"
        Me.Cancel_Button.UseVisualStyleBackColor = True
        '
        'OK_Button
        '
        Me.OK_Button.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.OK_Button.DialogResult = System.Windows.Forms.DialogResult.OK
        Me.OK_Button.Enabled = False
        Me.OK_Button.Location = New System.Drawing.Point(557, 506)
        Me.OK_Button.Name = "OK_Button"
        Me.OK_Button.Size = New System.Drawing.Size(75, 23)
        Me.OK_Button.TabIndex = 6
        Me.OK_Button.Text = "Ok"
        Me.OK_Button.UseVisualStyleBackColor = True
        '
        'frmSMSMessagesDB
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.Color.FromArgb(CType(CType(222, Byte), Integer), CType(CType(222, Byte), Integer), CType(CType(222, Byte), Integer))
        Me.ClientSize = New System.Drawing.Size(725, 541)
        Me.Controls.Add(Me.Cancel_Button)
        Me.Controls.Add(Me.OK_Button)
        Me.Controls.Add(Me.chkSelectAll)
        Me.Controls.Add(Me.flxContacts)
        Me.Controls.Add(Me.gbxData)
        Me.Controls.Add(Me.gbxFilters)
        Me.Controls.Add(Me.cmdSelectDB)
        Me.Controls.Add(Me.cboDatabase)
        Me.Controls.Add(Me.Label5)
        Me.Font = New System.Drawing.Font("Segoe UI", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmSMSMessagesDB"
        Me.ShowIcon = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Select Database Contacts..."
        Me.gbxFilters.ResumeLayout(False)
        Me.gbxFilters.PerformLayout()
        Me.gbxData.ResumeLayout(False)
        Me.gbxData.PerformLayout()
        CType(Me.flxContacts, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents cboDatabase As System.Windows.Forms.ComboBox
    Friend WithEvents Label5 As System.Windows.Forms.Label
    Friend WithEvents cmdSelectDB As System.Windows.Forms.Button
    Friend WithEvents gbxFilters As System.Windows.Forms.GroupBox
    Friend WithEvents chkFilter4 As System.Windows.Forms.CheckBox
    Friend WithEvents chkFilter3 As System.Windows.Forms.CheckBox
    Friend WithEvents chkFilter2 As System.Windows.Forms.CheckBox
    Friend WithEvents chkFilter1 As System.Windows.Forms.CheckBox
    Friend WithEvents cboOperator2 As System.Windows.Forms.ComboBox
    Friend WithEvents cboOperator1 As System.Windows.Forms.ComboBox
    Friend WithEvents cboFilter4 As System.Windows.Forms.ComboBox
    Friend WithEvents cboFilter3 As System.Windows.Forms.ComboBox
    Friend WithEvents cboFilter2 As System.Windows.Forms.ComboBox
    Friend WithEvents cboFilter1 As System.Windows.Forms.ComboBox
    Friend WithEvents cboOperator4 As System.Windows.Forms.ComboBox
    Friend WithEvents cboOperator3 As System.Windows.Forms.ComboBox
    Friend WithEvents txtFilter4 As System.Windows.Forms.TextBox
    Friend WithEvents txtFilter3 As System.Windows.Forms.TextBox
    Friend WithEvents txtFilter2 As System.Windows.Forms.TextBox
    Friend WithEvents txtFilter1 As System.Windows.Forms.TextBox
    Friend WithEvents gbxData As System.Windows.Forms.GroupBox
    Friend WithEvents cboSortBy As System.Windows.Forms.ComboBox
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents cboFieldCompany As System.Windows.Forms.ComboBox
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents cboFieldCellphone As System.Windows.Forms.ComboBox
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents cboFieldName As System.Windows.Forms.ComboBox
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents cmdGetData As System.Windows.Forms.Button
    Friend WithEvents flxContacts As C1.Win.C1FlexGrid.C1FlexGrid
    Friend WithEvents chkSelectAll As System.Windows.Forms.CheckBox
    Friend WithEvents Cancel_Button As System.Windows.Forms.Button
    Friend WithEvents OK_Button As System.Windows.Forms.Button
End Class
