<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class FileUpload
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(FileUpload))
        Me.btnLoadXML = New System.Windows.Forms.Button()
        Me.btnUploadXML = New System.Windows.Forms.Button()
        Me.lbFileList = New System.Windows.Forms.ListBox()
        Me.txtSourcePath = New System.Windows.Forms.TextBox()
        Me.btnCreate = New System.Windows.Forms.Button()
        Me.btnCancel = New System.Windows.Forms.Button()
        Me.BackgroundWorker1 = New System.ComponentModel.BackgroundWorker()
        Me.btnClearResp = New System.Windows.Forms.Button()
        Me.lblXMLFile = New System.Windows.Forms.Label()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.txtTemplatePath = New System.Windows.Forms.TextBox()
        Me.btnUploadConfig = New System.Windows.Forms.Button()
        Me.btnLoadTemplate = New System.Windows.Forms.Button()
        Me.lblParaPath = New System.Windows.Forms.Label()
        Me.lblTempPath = New System.Windows.Forms.Label()
        Me.txtLog = New System.Windows.Forms.RichTextBox()
        Me.Panel1 = New System.Windows.Forms.Panel()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.txtMasterxmlpath = New System.Windows.Forms.TextBox()
        Me.btnUploadmasterxml = New System.Windows.Forms.Button()
        Me.btnloadmasterxml = New System.Windows.Forms.Button()
        Me.Panel2 = New System.Windows.Forms.Panel()
        Me.Panel3 = New System.Windows.Forms.Panel()
        Me.GroupBox2 = New System.Windows.Forms.GroupBox()
        Me.lblMaster = New System.Windows.Forms.ListBox()
        Me.GroupBox1 = New System.Windows.Forms.GroupBox()
        Me.TextBox1 = New System.Windows.Forms.TextBox()
        Me.txtParameter = New System.Windows.Forms.TextBox()
        Me.Panel4 = New System.Windows.Forms.Panel()
        Me.Panel1.SuspendLayout()
        Me.Panel2.SuspendLayout()
        Me.Panel3.SuspendLayout()
        Me.GroupBox2.SuspendLayout()
        Me.GroupBox1.SuspendLayout()
        Me.SuspendLayout()
        '
        'btnLoadXML
        '
        Me.btnLoadXML.Location = New System.Drawing.Point(343, 60)
        Me.btnLoadXML.Name = "btnLoadXML"
        Me.btnLoadXML.Size = New System.Drawing.Size(126, 23)
        Me.btnLoadXML.TabIndex = 0
        Me.btnLoadXML.Text = "Load Parameter File"
        Me.btnLoadXML.UseVisualStyleBackColor = True
        '
        'btnUploadXML
        '
        Me.btnUploadXML.Location = New System.Drawing.Point(472, 60)
        Me.btnUploadXML.Name = "btnUploadXML"
        Me.btnUploadXML.Size = New System.Drawing.Size(75, 23)
        Me.btnUploadXML.TabIndex = 2
        Me.btnUploadXML.Text = "Upload"
        Me.btnUploadXML.UseVisualStyleBackColor = True
        '
        'lbFileList
        '
        Me.lbFileList.FormattingEnabled = True
        Me.lbFileList.Location = New System.Drawing.Point(6, 16)
        Me.lbFileList.Name = "lbFileList"
        Me.lbFileList.ScrollAlwaysVisible = True
        Me.lbFileList.SelectionMode = System.Windows.Forms.SelectionMode.MultiSimple
        Me.lbFileList.Size = New System.Drawing.Size(242, 186)
        Me.lbFileList.TabIndex = 3
        '
        'txtSourcePath
        '
        Me.txtSourcePath.Location = New System.Drawing.Point(117, 60)
        Me.txtSourcePath.Name = "txtSourcePath"
        Me.txtSourcePath.Size = New System.Drawing.Size(223, 20)
        Me.txtSourcePath.TabIndex = 6
        '
        'btnCreate
        '
        Me.btnCreate.Location = New System.Drawing.Point(20, 13)
        Me.btnCreate.Name = "btnCreate"
        Me.btnCreate.Size = New System.Drawing.Size(112, 50)
        Me.btnCreate.TabIndex = 7
        Me.btnCreate.Text = "Create ASBAForms"
        Me.btnCreate.UseVisualStyleBackColor = True
        '
        'btnCancel
        '
        Me.btnCancel.Location = New System.Drawing.Point(135, 13)
        Me.btnCancel.Name = "btnCancel"
        Me.btnCancel.Size = New System.Drawing.Size(112, 50)
        Me.btnCancel.TabIndex = 9
        Me.btnCancel.Text = "Stop Processing"
        Me.btnCancel.UseVisualStyleBackColor = True
        '
        'BackgroundWorker1
        '
        '
        'btnClearResp
        '
        Me.btnClearResp.Location = New System.Drawing.Point(585, 176)
        Me.btnClearResp.Name = "btnClearResp"
        Me.btnClearResp.Size = New System.Drawing.Size(132, 23)
        Me.btnClearResp.TabIndex = 10
        Me.btnClearResp.Text = "Clear Response Text"
        Me.btnClearResp.UseVisualStyleBackColor = True
        '
        'lblXMLFile
        '
        Me.lblXMLFile.AutoSize = True
        Me.lblXMLFile.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblXMLFile.Location = New System.Drawing.Point(18, 64)
        Me.lblXMLFile.Name = "lblXMLFile"
        Me.lblXMLFile.Size = New System.Drawing.Size(96, 13)
        Me.lblXMLFile.TabIndex = 11
        Me.lblXMLFile.Text = "Parameter File :"
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label1.Location = New System.Drawing.Point(18, 94)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(95, 13)
        Me.Label1.TabIndex = 15
        Me.Label1.Text = "Template  File :"
        '
        'txtTemplatePath
        '
        Me.txtTemplatePath.Location = New System.Drawing.Point(116, 90)
        Me.txtTemplatePath.Name = "txtTemplatePath"
        Me.txtTemplatePath.Size = New System.Drawing.Size(223, 20)
        Me.txtTemplatePath.TabIndex = 14
        '
        'btnUploadConfig
        '
        Me.btnUploadConfig.Location = New System.Drawing.Point(471, 90)
        Me.btnUploadConfig.Name = "btnUploadConfig"
        Me.btnUploadConfig.Size = New System.Drawing.Size(75, 23)
        Me.btnUploadConfig.TabIndex = 13
        Me.btnUploadConfig.Text = "Upload"
        Me.btnUploadConfig.UseVisualStyleBackColor = True
        '
        'btnLoadTemplate
        '
        Me.btnLoadTemplate.Location = New System.Drawing.Point(342, 90)
        Me.btnLoadTemplate.Name = "btnLoadTemplate"
        Me.btnLoadTemplate.Size = New System.Drawing.Size(126, 23)
        Me.btnLoadTemplate.TabIndex = 12
        Me.btnLoadTemplate.Text = "Load Templates"
        Me.btnLoadTemplate.UseVisualStyleBackColor = True
        '
        'lblParaPath
        '
        Me.lblParaPath.AutoSize = True
        Me.lblParaPath.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblParaPath.Location = New System.Drawing.Point(584, 38)
        Me.lblParaPath.Name = "lblParaPath"
        Me.lblParaPath.Size = New System.Drawing.Size(102, 13)
        Me.lblParaPath.TabIndex = 16
        Me.lblParaPath.Text = "Parameter Path :"
        '
        'lblTempPath
        '
        Me.lblTempPath.AutoSize = True
        Me.lblTempPath.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblTempPath.Location = New System.Drawing.Point(586, 121)
        Me.lblTempPath.Name = "lblTempPath"
        Me.lblTempPath.Size = New System.Drawing.Size(93, 13)
        Me.lblTempPath.TabIndex = 17
        Me.lblTempPath.Text = "Template Path:"
        '
        'txtLog
        '
        Me.txtLog.Location = New System.Drawing.Point(7, 354)
        Me.txtLog.Name = "txtLog"
        Me.txtLog.Size = New System.Drawing.Size(819, 234)
        Me.txtLog.TabIndex = 18
        Me.txtLog.Text = ""
        '
        'Panel1
        '
        Me.Panel1.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.Panel1.Controls.Add(Me.Label2)
        Me.Panel1.Controls.Add(Me.txtMasterxmlpath)
        Me.Panel1.Controls.Add(Me.btnUploadmasterxml)
        Me.Panel1.Controls.Add(Me.btnloadmasterxml)
        Me.Panel1.Location = New System.Drawing.Point(3, 17)
        Me.Panel1.Name = "Panel1"
        Me.Panel1.Size = New System.Drawing.Size(556, 102)
        Me.Panel1.TabIndex = 19
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label2.Location = New System.Drawing.Point(12, 15)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(89, 13)
        Me.Label2.TabIndex = 15
        Me.Label2.Text = "Master    File :"
        '
        'txtMasterxmlpath
        '
        Me.txtMasterxmlpath.Location = New System.Drawing.Point(112, 12)
        Me.txtMasterxmlpath.Name = "txtMasterxmlpath"
        Me.txtMasterxmlpath.Size = New System.Drawing.Size(223, 20)
        Me.txtMasterxmlpath.TabIndex = 14
        '
        'btnUploadmasterxml
        '
        Me.btnUploadmasterxml.Location = New System.Drawing.Point(467, 11)
        Me.btnUploadmasterxml.Name = "btnUploadmasterxml"
        Me.btnUploadmasterxml.Size = New System.Drawing.Size(75, 23)
        Me.btnUploadmasterxml.TabIndex = 13
        Me.btnUploadmasterxml.Text = "Upload"
        Me.btnUploadmasterxml.UseVisualStyleBackColor = True
        '
        'btnloadmasterxml
        '
        Me.btnloadmasterxml.Location = New System.Drawing.Point(336, 11)
        Me.btnloadmasterxml.Name = "btnloadmasterxml"
        Me.btnloadmasterxml.Size = New System.Drawing.Size(126, 23)
        Me.btnloadmasterxml.TabIndex = 12
        Me.btnloadmasterxml.Text = "Load Parameter File"
        Me.btnloadmasterxml.UseVisualStyleBackColor = True
        '
        'Panel2
        '
        Me.Panel2.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.Panel2.Controls.Add(Me.btnCreate)
        Me.Panel2.Controls.Add(Me.btnCancel)
        Me.Panel2.Location = New System.Drawing.Point(565, 17)
        Me.Panel2.Name = "Panel2"
        Me.Panel2.Size = New System.Drawing.Size(269, 102)
        Me.Panel2.TabIndex = 20
        '
        'Panel3
        '
        Me.Panel3.BackColor = System.Drawing.Color.AliceBlue
        Me.Panel3.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.Panel3.Controls.Add(Me.GroupBox2)
        Me.Panel3.Controls.Add(Me.GroupBox1)
        Me.Panel3.Controls.Add(Me.TextBox1)
        Me.Panel3.Controls.Add(Me.txtParameter)
        Me.Panel3.Controls.Add(Me.lblTempPath)
        Me.Panel3.Controls.Add(Me.lblParaPath)
        Me.Panel3.Controls.Add(Me.btnClearResp)
        Me.Panel3.Location = New System.Drawing.Point(3, 125)
        Me.Panel3.Name = "Panel3"
        Me.Panel3.Size = New System.Drawing.Size(831, 217)
        Me.Panel3.TabIndex = 21
        '
        'GroupBox2
        '
        Me.GroupBox2.Controls.Add(Me.lblMaster)
        Me.GroupBox2.Location = New System.Drawing.Point(15, 3)
        Me.GroupBox2.Name = "GroupBox2"
        Me.GroupBox2.Size = New System.Drawing.Size(254, 209)
        Me.GroupBox2.TabIndex = 21
        Me.GroupBox2.TabStop = False
        Me.GroupBox2.Text = "Master File List"
        '
        'lblMaster
        '
        Me.lblMaster.FormattingEnabled = True
        Me.lblMaster.Location = New System.Drawing.Point(6, 17)
        Me.lblMaster.Name = "lblMaster"
        Me.lblMaster.ScrollAlwaysVisible = True
        Me.lblMaster.SelectionMode = System.Windows.Forms.SelectionMode.MultiSimple
        Me.lblMaster.Size = New System.Drawing.Size(242, 186)
        Me.lblMaster.TabIndex = 3
        '
        'GroupBox1
        '
        Me.GroupBox1.Controls.Add(Me.lbFileList)
        Me.GroupBox1.Location = New System.Drawing.Point(319, 10)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(254, 209)
        Me.GroupBox1.TabIndex = 20
        Me.GroupBox1.TabStop = False
        Me.GroupBox1.Text = "Parameter File List"
        '
        'TextBox1
        '
        Me.TextBox1.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.TextBox1.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.TextBox1.Location = New System.Drawing.Point(582, 137)
        Me.TextBox1.Multiline = True
        Me.TextBox1.Name = "TextBox1"
        Me.TextBox1.Size = New System.Drawing.Size(227, 20)
        Me.TextBox1.TabIndex = 19
        '
        'txtParameter
        '
        Me.txtParameter.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.txtParameter.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtParameter.Location = New System.Drawing.Point(582, 54)
        Me.txtParameter.Multiline = True
        Me.txtParameter.Name = "txtParameter"
        Me.txtParameter.Size = New System.Drawing.Size(227, 20)
        Me.txtParameter.TabIndex = 18
        '
        'Panel4
        '
        Me.Panel4.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.Panel4.Location = New System.Drawing.Point(3, 350)
        Me.Panel4.Name = "Panel4"
        Me.Panel4.Size = New System.Drawing.Size(831, 242)
        Me.Panel4.TabIndex = 22
        '
        'FileUpload
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.Color.AliceBlue
        Me.ClientSize = New System.Drawing.Size(838, 604)
        Me.Controls.Add(Me.Panel2)
        Me.Controls.Add(Me.txtLog)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.txtTemplatePath)
        Me.Controls.Add(Me.btnUploadConfig)
        Me.Controls.Add(Me.btnLoadTemplate)
        Me.Controls.Add(Me.lblXMLFile)
        Me.Controls.Add(Me.txtSourcePath)
        Me.Controls.Add(Me.btnUploadXML)
        Me.Controls.Add(Me.btnLoadXML)
        Me.Controls.Add(Me.Panel1)
        Me.Controls.Add(Me.Panel3)
        Me.Controls.Add(Me.Panel4)
        Me.ForeColor = System.Drawing.Color.Black
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.Name = "FileUpload"
        Me.Text = "E-Forms Creator"
        Me.Panel1.ResumeLayout(False)
        Me.Panel1.PerformLayout()
        Me.Panel2.ResumeLayout(False)
        Me.Panel3.ResumeLayout(False)
        Me.Panel3.PerformLayout()
        Me.GroupBox2.ResumeLayout(False)
        Me.GroupBox1.ResumeLayout(False)
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents btnLoadXML As System.Windows.Forms.Button
    Friend WithEvents btnUploadXML As System.Windows.Forms.Button
    Friend WithEvents lbFileList As System.Windows.Forms.ListBox
    Friend WithEvents txtSourcePath As System.Windows.Forms.TextBox
    Friend WithEvents btnCreate As System.Windows.Forms.Button
    Friend WithEvents btnCancel As System.Windows.Forms.Button
    Friend WithEvents BackgroundWorker1 As System.ComponentModel.BackgroundWorker
    Friend WithEvents btnClearResp As System.Windows.Forms.Button
    Friend WithEvents lblXMLFile As System.Windows.Forms.Label
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents txtTemplatePath As System.Windows.Forms.TextBox
    Friend WithEvents btnUploadConfig As System.Windows.Forms.Button
    Friend WithEvents btnLoadTemplate As System.Windows.Forms.Button
    Friend WithEvents lblParaPath As System.Windows.Forms.Label
    Friend WithEvents lblTempPath As System.Windows.Forms.Label
    Friend WithEvents txtLog As System.Windows.Forms.RichTextBox
    Friend WithEvents Panel1 As System.Windows.Forms.Panel
    Friend WithEvents Panel2 As System.Windows.Forms.Panel
    Friend WithEvents Panel3 As System.Windows.Forms.Panel
    Friend WithEvents Panel4 As System.Windows.Forms.Panel
    Friend WithEvents TextBox1 As System.Windows.Forms.TextBox
    Friend WithEvents txtParameter As System.Windows.Forms.TextBox
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents txtMasterxmlpath As System.Windows.Forms.TextBox
    Friend WithEvents btnUploadmasterxml As System.Windows.Forms.Button
    Friend WithEvents btnloadmasterxml As System.Windows.Forms.Button
    Friend WithEvents GroupBox2 As System.Windows.Forms.GroupBox
    Friend WithEvents lblMaster As System.Windows.Forms.ListBox
    Friend WithEvents GroupBox1 As GroupBox
End Class
