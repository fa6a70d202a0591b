Partial Class frmMain
    Inherits System.Windows.Forms.Form

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmMain))
        Me.grpSource = New System.Windows.Forms.GroupBox
        Me.btnSrcFile = New System.Windows.Forms.Button
        Me.txtSrcDatabase = New System.Windows.Forms.TextBox
        Me.Label8 = New System.Windows.Forms.Label
        Me.btnImageBrowse = New System.Windows.Forms.Button
        Me.txtSrcImages = New System.Windows.Forms.TextBox
        Me.Label6 = New System.Windows.Forms.Label
        Me.txtLog = New System.Windows.Forms.TextBox
        Me.txtSrcData = New System.Windows.Forms.TextBox
        Me.btnLog = New System.Windows.Forms.Button
        Me.Label2 = New System.Windows.Forms.Label
        Me.btnSrcBrowse = New System.Windows.Forms.Button
        Me.Label1 = New System.Windows.Forms.Label
        Me.grpDest = New System.Windows.Forms.GroupBox
        Me.txtStartDoc = New System.Windows.Forms.TextBox
        Me.Label7 = New System.Windows.Forms.Label
        Me.txtDestDatabase = New System.Windows.Forms.TextBox
        Me.cboDepartments = New System.Windows.Forms.ComboBox
        Me.txtDestSql = New System.Windows.Forms.TextBox
        Me.Label5 = New System.Windows.Forms.Label
        Me.Label4 = New System.Windows.Forms.Label
        Me.Label3 = New System.Windows.Forms.Label
        Me.linkSaveSettings = New System.Windows.Forms.LinkLabel
        Me.grpAreas = New System.Windows.Forms.GroupBox
        Me.chkDeath = New System.Windows.Forms.CheckBox
        Me.chkBirth = New System.Windows.Forms.CheckBox
        Me.chkDischarge = New System.Windows.Forms.CheckBox
        Me.chkImages = New System.Windows.Forms.CheckBox
        Me.chkTRSLegals = New System.Windows.Forms.CheckBox
        Me.chkBookTypes = New System.Windows.Forms.CheckBox
        Me.chkParcel = New System.Windows.Forms.CheckBox
        Me.chkRelated = New System.Windows.Forms.CheckBox
        Me.chkPartyAddress = New System.Windows.Forms.CheckBox
        Me.chkNames = New System.Windows.Forms.CheckBox
        Me.chkLegal = New System.Windows.Forms.CheckBox
        Me.chkDocs = New System.Windows.Forms.CheckBox
        Me.chkCust = New System.Windows.Forms.CheckBox
        Me.chkSubdiv = New System.Windows.Forms.CheckBox
        Me.chkInst = New System.Windows.Forms.CheckBox
        Me.lblStatus = New System.Windows.Forms.Label
        Me.btnConvert = New System.Windows.Forms.Button
        Me.dlgFolder = New System.Windows.Forms.FolderBrowserDialog
        Me.lblVersion = New System.Windows.Forms.Label
        Me.chkSearch = New System.Windows.Forms.CheckBox
        Me.gbImageOptions = New System.Windows.Forms.GroupBox
        Me.radMove = New System.Windows.Forms.RadioButton
        Me.radCopySkip = New System.Windows.Forms.RadioButton
        Me.radCopy = New System.Windows.Forms.RadioButton
        Me.dlgFile = New System.Windows.Forms.OpenFileDialog
        Me.GroupBox1 = New System.Windows.Forms.GroupBox
        Me.grpSource.SuspendLayout()
        Me.grpDest.SuspendLayout()
        Me.grpAreas.SuspendLayout()
        Me.gbImageOptions.SuspendLayout()
        Me.GroupBox1.SuspendLayout()
        Me.SuspendLayout()
        '
        'grpSource
        '
        Me.grpSource.Controls.Add(Me.btnSrcFile)
        Me.grpSource.Controls.Add(Me.txtSrcDatabase)
        Me.grpSource.Controls.Add(Me.Label8)
        Me.grpSource.Controls.Add(Me.btnImageBrowse)
        Me.grpSource.Controls.Add(Me.txtSrcImages)
        Me.grpSource.Controls.Add(Me.Label6)
        Me.grpSource.Controls.Add(Me.txtLog)
        Me.grpSource.Controls.Add(Me.txtSrcData)
        Me.grpSource.Controls.Add(Me.btnLog)
        Me.grpSource.Controls.Add(Me.Label2)
        Me.grpSource.Controls.Add(Me.btnSrcBrowse)
        Me.grpSource.Controls.Add(Me.Label1)
        Me.grpSource.Location = New System.Drawing.Point(12, 12)
        Me.grpSource.Name = "grpSource"
        Me.grpSource.Size = New System.Drawing.Size(519, 196)
        Me.grpSource.TabIndex = 0
        Me.grpSource.TabStop = False
        Me.grpSource.Text = "Source"
        '
        'btnSrcFile
        '
        Me.btnSrcFile.Location = New System.Drawing.Point(476, 73)
        Me.btnSrcFile.Name = "btnSrcFile"
        Me.btnSrcFile.Size = New System.Drawing.Size(32, 20)
        Me.btnSrcFile.TabIndex = 11
        Me.btnSrcFile.Text = "..."
        Me.btnSrcFile.UseVisualStyleBackColor = True
        '
        'txtSrcDatabase
        '
        Me.txtSrcDatabase.Location = New System.Drawing.Point(9, 73)
        Me.txtSrcDatabase.Name = "txtSrcDatabase"
        Me.txtSrcDatabase.Size = New System.Drawing.Size(461, 20)
        Me.txtSrcDatabase.TabIndex = 10
        '
        'Label8
        '
        Me.Label8.AutoSize = True
        Me.Label8.Location = New System.Drawing.Point(6, 57)
        Me.Label8.Name = "Label8"
        Me.Label8.Size = New System.Drawing.Size(56, 13)
        Me.Label8.TabIndex = 9
        Me.Label8.Text = "Database:"
        '
        'btnImageBrowse
        '
        Me.btnImageBrowse.Location = New System.Drawing.Point(476, 160)
        Me.btnImageBrowse.Name = "btnImageBrowse"
        Me.btnImageBrowse.Size = New System.Drawing.Size(32, 20)
        Me.btnImageBrowse.TabIndex = 8
        Me.btnImageBrowse.Text = "..."
        Me.btnImageBrowse.UseVisualStyleBackColor = True
        '
        'txtSrcImages
        '
        Me.txtSrcImages.Location = New System.Drawing.Point(9, 160)
        Me.txtSrcImages.Name = "txtSrcImages"
        Me.txtSrcImages.Size = New System.Drawing.Size(461, 20)
        Me.txtSrcImages.TabIndex = 7
        '
        'Label6
        '
        Me.Label6.AutoSize = True
        Me.Label6.Location = New System.Drawing.Point(6, 144)
        Me.Label6.Name = "Label6"
        Me.Label6.Size = New System.Drawing.Size(83, 13)
        Me.Label6.TabIndex = 6
        Me.Label6.Text = "Image Location:"
        '
        'txtLog
        '
        Me.txtLog.Location = New System.Drawing.Point(9, 120)
        Me.txtLog.Name = "txtLog"
        Me.txtLog.Size = New System.Drawing.Size(461, 20)
        Me.txtLog.TabIndex = 4
        '
        'txtSrcData
        '
        Me.txtSrcData.Location = New System.Drawing.Point(9, 32)
        Me.txtSrcData.Name = "txtSrcData"
        Me.txtSrcData.Size = New System.Drawing.Size(461, 20)
        Me.txtSrcData.TabIndex = 1
        '
        'btnLog
        '
        Me.btnLog.Location = New System.Drawing.Point(476, 120)
        Me.btnLog.Name = "btnLog"
        Me.btnLog.Size = New System.Drawing.Size(32, 20)
        Me.btnLog.TabIndex = 5
        Me.btnLog.Text = "..."
        Me.btnLog.UseVisualStyleBackColor = True
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Location = New System.Drawing.Point(6, 102)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(44, 13)
        Me.Label2.TabIndex = 3
        Me.Label2.Text = "Log File"
        '
        'btnSrcBrowse
        '
        Me.btnSrcBrowse.Location = New System.Drawing.Point(476, 32)
        Me.btnSrcBrowse.Name = "btnSrcBrowse"
        Me.btnSrcBrowse.Size = New System.Drawing.Size(32, 20)
        Me.btnSrcBrowse.TabIndex = 2
        Me.btnSrcBrowse.Text = "..."
        Me.btnSrcBrowse.UseVisualStyleBackColor = True
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(6, 16)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(74, 13)
        Me.Label1.TabIndex = 0
        Me.Label1.Text = "Data Location"
        '
        'grpDest
        '
        Me.grpDest.Controls.Add(Me.txtStartDoc)
        Me.grpDest.Controls.Add(Me.Label7)
        Me.grpDest.Controls.Add(Me.txtDestDatabase)
        Me.grpDest.Controls.Add(Me.cboDepartments)
        Me.grpDest.Controls.Add(Me.txtDestSql)
        Me.grpDest.Controls.Add(Me.Label5)
        Me.grpDest.Controls.Add(Me.Label4)
        Me.grpDest.Controls.Add(Me.Label3)
        Me.grpDest.Location = New System.Drawing.Point(12, 214)
        Me.grpDest.Name = "grpDest"
        Me.grpDest.Size = New System.Drawing.Size(510, 112)
        Me.grpDest.TabIndex = 1
        Me.grpDest.TabStop = False
        Me.grpDest.Text = "Destination"
        '
        'txtStartDoc
        '
        Me.txtStartDoc.Location = New System.Drawing.Point(314, 76)
        Me.txtStartDoc.Name = "txtStartDoc"
        Me.txtStartDoc.Size = New System.Drawing.Size(190, 20)
        Me.txtStartDoc.TabIndex = 7
        '
        'Label7
        '
        Me.Label7.AutoSize = True
        Me.Label7.Location = New System.Drawing.Point(311, 60)
        Me.Label7.Name = "Label7"
        Me.Label7.Size = New System.Drawing.Size(87, 13)
        Me.Label7.TabIndex = 6
        Me.Label7.Text = "Start with Doc #:"
        '
        'txtDestDatabase
        '
        Me.txtDestDatabase.Location = New System.Drawing.Point(9, 76)
        Me.txtDestDatabase.Name = "txtDestDatabase"
        Me.txtDestDatabase.Size = New System.Drawing.Size(257, 20)
        Me.txtDestDatabase.TabIndex = 3
        '
        'cboDepartments
        '
        Me.cboDepartments.FormattingEnabled = True
        Me.cboDepartments.Location = New System.Drawing.Point(314, 36)
        Me.cboDepartments.Name = "cboDepartments"
        Me.cboDepartments.Size = New System.Drawing.Size(190, 21)
        Me.cboDepartments.TabIndex = 5
        '
        'txtDestSql
        '
        Me.txtDestSql.Location = New System.Drawing.Point(9, 37)
        Me.txtDestSql.Name = "txtDestSql"
        Me.txtDestSql.Size = New System.Drawing.Size(257, 20)
        Me.txtDestSql.TabIndex = 1
        '
        'Label5
        '
        Me.Label5.AutoSize = True
        Me.Label5.Location = New System.Drawing.Point(311, 20)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(65, 13)
        Me.Label5.TabIndex = 4
        Me.Label5.Text = "Department:"
        '
        'Label4
        '
        Me.Label4.AutoSize = True
        Me.Label4.Location = New System.Drawing.Point(6, 60)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(53, 13)
        Me.Label4.TabIndex = 2
        Me.Label4.Text = "Database"
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.Location = New System.Drawing.Point(6, 20)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(38, 13)
        Me.Label3.TabIndex = 0
        Me.Label3.Text = "Server"
        '
        'linkSaveSettings
        '
        Me.linkSaveSettings.AutoSize = True
        Me.linkSaveSettings.Location = New System.Drawing.Point(207, 334)
        Me.linkSaveSettings.Name = "linkSaveSettings"
        Me.linkSaveSettings.Size = New System.Drawing.Size(107, 13)
        Me.linkSaveSettings.TabIndex = 2
        Me.linkSaveSettings.TabStop = True
        Me.linkSaveSettings.Text = "Save Server Settings"
        '
        'grpAreas
        '
        Me.grpAreas.Controls.Add(Me.GroupBox1)
        Me.grpAreas.Controls.Add(Me.chkTRSLegals)
        Me.grpAreas.Controls.Add(Me.chkBookTypes)
        Me.grpAreas.Controls.Add(Me.chkParcel)
        Me.grpAreas.Controls.Add(Me.chkRelated)
        Me.grpAreas.Controls.Add(Me.chkPartyAddress)
        Me.grpAreas.Controls.Add(Me.chkNames)
        Me.grpAreas.Controls.Add(Me.chkLegal)
        Me.grpAreas.Controls.Add(Me.chkDocs)
        Me.grpAreas.Controls.Add(Me.chkCust)
        Me.grpAreas.Controls.Add(Me.chkSubdiv)
        Me.grpAreas.Controls.Add(Me.chkInst)
        Me.grpAreas.Location = New System.Drawing.Point(12, 355)
        Me.grpAreas.Name = "grpAreas"
        Me.grpAreas.Size = New System.Drawing.Size(508, 121)
        Me.grpAreas.TabIndex = 3
        Me.grpAreas.TabStop = False
        Me.grpAreas.Text = "Conversion Sections"
        '
        'chkDeath
        '
        Me.chkDeath.AutoSize = True
        Me.chkDeath.Location = New System.Drawing.Point(13, 63)
        Me.chkDeath.Name = "chkDeath"
        Me.chkDeath.Size = New System.Drawing.Size(55, 17)
        Me.chkDeath.TabIndex = 14
        Me.chkDeath.Text = "Death"
        Me.chkDeath.UseVisualStyleBackColor = True
        '
        'chkBirth
        '
        Me.chkBirth.AutoSize = True
        Me.chkBirth.Location = New System.Drawing.Point(13, 40)
        Me.chkBirth.Name = "chkBirth"
        Me.chkBirth.Size = New System.Drawing.Size(47, 17)
        Me.chkBirth.TabIndex = 13
        Me.chkBirth.Text = "Birth"
        Me.chkBirth.UseVisualStyleBackColor = True
        '
        'chkDischarge
        '
        Me.chkDischarge.AutoSize = True
        Me.chkDischarge.Location = New System.Drawing.Point(13, 17)
        Me.chkDischarge.Name = "chkDischarge"
        Me.chkDischarge.Size = New System.Drawing.Size(74, 17)
        Me.chkDischarge.TabIndex = 12
        Me.chkDischarge.Text = "Discharge"
        Me.chkDischarge.UseVisualStyleBackColor = True
        '
        'chkImages
        '
        Me.chkImages.AutoSize = True
        Me.chkImages.Location = New System.Drawing.Point(257, 19)
        Me.chkImages.Name = "chkImages"
        Me.chkImages.Size = New System.Drawing.Size(60, 17)
        Me.chkImages.TabIndex = 11
        Me.chkImages.Text = "Images"
        Me.chkImages.UseVisualStyleBackColor = True
        '
        'chkTRSLegals
        '
        Me.chkTRSLegals.AutoSize = True
        Me.chkTRSLegals.Location = New System.Drawing.Point(275, 52)
        Me.chkTRSLegals.Name = "chkTRSLegals"
        Me.chkTRSLegals.Size = New System.Drawing.Size(82, 17)
        Me.chkTRSLegals.TabIndex = 10
        Me.chkTRSLegals.Text = "TRS Legals"
        Me.chkTRSLegals.UseVisualStyleBackColor = True
        '
        'chkBookTypes
        '
        Me.chkBookTypes.AutoSize = True
        Me.chkBookTypes.Location = New System.Drawing.Point(9, 29)
        Me.chkBookTypes.Name = "chkBookTypes"
        Me.chkBookTypes.Size = New System.Drawing.Size(83, 17)
        Me.chkBookTypes.TabIndex = 9
        Me.chkBookTypes.Text = "Book Types"
        Me.chkBookTypes.UseVisualStyleBackColor = True
        '
        'chkParcel
        '
        Me.chkParcel.AutoSize = True
        Me.chkParcel.Location = New System.Drawing.Point(275, 98)
        Me.chkParcel.Name = "chkParcel"
        Me.chkParcel.Size = New System.Drawing.Size(61, 17)
        Me.chkParcel.TabIndex = 8
        Me.chkParcel.Text = "Parcels"
        Me.chkParcel.UseVisualStyleBackColor = True
        Me.chkParcel.Visible = False
        '
        'chkRelated
        '
        Me.chkRelated.AutoSize = True
        Me.chkRelated.Location = New System.Drawing.Point(275, 75)
        Me.chkRelated.Name = "chkRelated"
        Me.chkRelated.Size = New System.Drawing.Size(91, 17)
        Me.chkRelated.TabIndex = 7
        Me.chkRelated.Text = "Related Docs"
        Me.chkRelated.UseVisualStyleBackColor = True
        '
        'chkPartyAddress
        '
        Me.chkPartyAddress.AutoSize = True
        Me.chkPartyAddress.Location = New System.Drawing.Point(163, 75)
        Me.chkPartyAddress.Name = "chkPartyAddress"
        Me.chkPartyAddress.Size = New System.Drawing.Size(69, 17)
        Me.chkPartyAddress.TabIndex = 6
        Me.chkPartyAddress.Text = "Grantees"
        Me.chkPartyAddress.UseVisualStyleBackColor = True
        '
        'chkNames
        '
        Me.chkNames.AutoSize = True
        Me.chkNames.Location = New System.Drawing.Point(163, 52)
        Me.chkNames.Name = "chkNames"
        Me.chkNames.Size = New System.Drawing.Size(66, 17)
        Me.chkNames.TabIndex = 5
        Me.chkNames.Text = "Grantors"
        Me.chkNames.UseVisualStyleBackColor = True
        '
        'chkLegal
        '
        Me.chkLegal.AutoSize = True
        Me.chkLegal.Location = New System.Drawing.Point(275, 29)
        Me.chkLegal.Name = "chkLegal"
        Me.chkLegal.Size = New System.Drawing.Size(77, 17)
        Me.chkLegal.TabIndex = 4
        Me.chkLegal.Text = "City Legals"
        Me.chkLegal.UseVisualStyleBackColor = True
        '
        'chkDocs
        '
        Me.chkDocs.AutoSize = True
        Me.chkDocs.Location = New System.Drawing.Point(163, 29)
        Me.chkDocs.Name = "chkDocs"
        Me.chkDocs.Size = New System.Drawing.Size(80, 17)
        Me.chkDocs.TabIndex = 3
        Me.chkDocs.Text = "Documents"
        Me.chkDocs.UseVisualStyleBackColor = True
        '
        'chkCust
        '
        Me.chkCust.AutoSize = True
        Me.chkCust.Location = New System.Drawing.Point(9, 98)
        Me.chkCust.Name = "chkCust"
        Me.chkCust.Size = New System.Drawing.Size(143, 17)
        Me.chkCust.TabIndex = 2
        Me.chkCust.Text = "Customers/Party Lookup"
        Me.chkCust.UseVisualStyleBackColor = True
        '
        'chkSubdiv
        '
        Me.chkSubdiv.AutoSize = True
        Me.chkSubdiv.Location = New System.Drawing.Point(9, 75)
        Me.chkSubdiv.Name = "chkSubdiv"
        Me.chkSubdiv.Size = New System.Drawing.Size(107, 17)
        Me.chkSubdiv.TabIndex = 1
        Me.chkSubdiv.Text = "City/Subdivisions"
        Me.chkSubdiv.UseVisualStyleBackColor = True
        '
        'chkInst
        '
        Me.chkInst.AutoSize = True
        Me.chkInst.Location = New System.Drawing.Point(9, 52)
        Me.chkInst.Name = "chkInst"
        Me.chkInst.Size = New System.Drawing.Size(80, 17)
        Me.chkInst.TabIndex = 0
        Me.chkInst.Text = "Instruments"
        Me.chkInst.UseVisualStyleBackColor = True
        '
        'lblStatus
        '
        Me.lblStatus.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.lblStatus.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.lblStatus.Location = New System.Drawing.Point(12, 615)
        Me.lblStatus.Name = "lblStatus"
        Me.lblStatus.Size = New System.Drawing.Size(508, 27)
        Me.lblStatus.TabIndex = 4
        Me.lblStatus.Text = "Status..."
        '
        'btnConvert
        '
        Me.btnConvert.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnConvert.Location = New System.Drawing.Point(410, 574)
        Me.btnConvert.Name = "btnConvert"
        Me.btnConvert.Size = New System.Drawing.Size(112, 23)
        Me.btnConvert.TabIndex = 5
        Me.btnConvert.Text = "Convert"
        Me.btnConvert.UseVisualStyleBackColor = True
        '
        'lblVersion
        '
        Me.lblVersion.AutoSize = True
        Me.lblVersion.Location = New System.Drawing.Point(9, 591)
        Me.lblVersion.Name = "lblVersion"
        Me.lblVersion.Size = New System.Drawing.Size(42, 13)
        Me.lblVersion.TabIndex = 6
        Me.lblVersion.Text = "Version"
        '
        'chkSearch
        '
        Me.chkSearch.AutoSize = True
        Me.chkSearch.Location = New System.Drawing.Point(147, 63)
        Me.chkSearch.Name = "chkSearch"
        Me.chkSearch.Size = New System.Drawing.Size(189, 17)
        Me.chkSearch.TabIndex = 7
        Me.chkSearch.Text = "Search all folders in image location"
        Me.chkSearch.UseVisualStyleBackColor = True
        '
        'gbImageOptions
        '
        Me.gbImageOptions.Controls.Add(Me.radMove)
        Me.gbImageOptions.Controls.Add(Me.chkSearch)
        Me.gbImageOptions.Controls.Add(Me.radCopySkip)
        Me.gbImageOptions.Controls.Add(Me.chkImages)
        Me.gbImageOptions.Controls.Add(Me.radCopy)
        Me.gbImageOptions.Location = New System.Drawing.Point(12, 490)
        Me.gbImageOptions.Name = "gbImageOptions"
        Me.gbImageOptions.Size = New System.Drawing.Size(342, 98)
        Me.gbImageOptions.TabIndex = 8
        Me.gbImageOptions.TabStop = False
        Me.gbImageOptions.Text = "Image Options"
        '
        'radMove
        '
        Me.radMove.AutoSize = True
        Me.radMove.Location = New System.Drawing.Point(20, 63)
        Me.radMove.Name = "radMove"
        Me.radMove.Size = New System.Drawing.Size(88, 17)
        Me.radMove.TabIndex = 10
        Me.radMove.TabStop = True
        Me.radMove.Text = "Move images"
        Me.radMove.UseVisualStyleBackColor = True
        '
        'radCopySkip
        '
        Me.radCopySkip.AutoSize = True
        Me.radCopySkip.Location = New System.Drawing.Point(20, 41)
        Me.radCopySkip.Name = "radCopySkip"
        Me.radCopySkip.Size = New System.Drawing.Size(148, 17)
        Me.radCopySkip.TabIndex = 9
        Me.radCopySkip.TabStop = True
        Me.radCopySkip.Text = "Copy, skip existing images"
        Me.radCopySkip.UseVisualStyleBackColor = True
        '
        'radCopy
        '
        Me.radCopy.AutoSize = True
        Me.radCopy.Location = New System.Drawing.Point(20, 19)
        Me.radCopy.Name = "radCopy"
        Me.radCopy.Size = New System.Drawing.Size(172, 17)
        Me.radCopy.TabIndex = 0
        Me.radCopy.TabStop = True
        Me.radCopy.Text = "Copy, overwrite existing images"
        Me.radCopy.UseVisualStyleBackColor = True
        '
        'dlgFile
        '
        Me.dlgFile.FileName = "OpenFileDialog1"
        '
        'GroupBox1
        '
        Me.GroupBox1.Controls.Add(Me.chkDeath)
        Me.GroupBox1.Controls.Add(Me.chkDischarge)
        Me.GroupBox1.Controls.Add(Me.chkBirth)
        Me.GroupBox1.Location = New System.Drawing.Point(385, 12)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(103, 94)
        Me.GroupBox1.TabIndex = 11
        Me.GroupBox1.TabStop = False
        Me.GroupBox1.Text = "Vital Records"
        '
        'frmMain
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(543, 655)
        Me.Controls.Add(Me.gbImageOptions)
        Me.Controls.Add(Me.lblVersion)
        Me.Controls.Add(Me.btnConvert)
        Me.Controls.Add(Me.lblStatus)
        Me.Controls.Add(Me.grpAreas)
        Me.Controls.Add(Me.linkSaveSettings)
        Me.Controls.Add(Me.grpDest)
        Me.Controls.Add(Me.grpSource)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.Name = "frmMain"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Garlavio County MT Data and Image Conversion"
        Me.grpSource.ResumeLayout(False)
        Me.grpSource.PerformLayout()
        Me.grpDest.ResumeLayout(False)
        Me.grpDest.PerformLayout()
        Me.grpAreas.ResumeLayout(False)
        Me.grpAreas.PerformLayout()
        Me.gbImageOptions.ResumeLayout(False)
        Me.gbImageOptions.PerformLayout()
        Me.GroupBox1.ResumeLayout(False)
        Me.GroupBox1.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents grpSource As System.Windows.Forms.GroupBox
    Friend WithEvents txtLog As System.Windows.Forms.TextBox
    Friend WithEvents txtSrcData As System.Windows.Forms.TextBox

End Class
