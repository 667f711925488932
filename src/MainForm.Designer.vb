<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class MainForm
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

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(MainForm))
        Me.buttonOK = New System.Windows.Forms.Button()
        Me.groupBox4 = New System.Windows.Forms.GroupBox()
        Me.buttonSend = New System.Windows.Forms.Button()
        Me.textBoxMessage = New System.Windows.Forms.TextBox()
        Me.buttonGetLast5 = New System.Windows.Forms.Button()
        Me.buttonGetAnn = New System.Windows.Forms.Button()
        Me.buttonGetSpots = New System.Windows.Forms.Button()
        Me.buttonClose = New System.Windows.Forms.Button()
        Me.groupBox3 = New System.Windows.Forms.GroupBox()
        Me.buttonRefresh = New System.Windows.Forms.Button()
        Me.buttonGetLast10 = New System.Windows.Forms.Button()
        Me.buttonConnect = New System.Windows.Forms.Button()
        Me.buttonDisconnect = New System.Windows.Forms.Button()
        Me.listBoxDXS = New System.Windows.Forms.ListBox()
        Me.label1 = New System.Windows.Forms.Label()
        Me.buttonGetText = New System.Windows.Forms.Button()
        Me.groupBox1 = New System.Windows.Forms.GroupBox()
        Me.groupBox2 = New System.Windows.Forms.GroupBox()
        Me.textBoxCluster = New System.Windows.Forms.TextBox()
        Me.richTextBoxInfo = New System.Windows.Forms.RichTextBox()
        Me.groupBox1.SuspendLayout()
        Me.groupBox2.SuspendLayout()
        Me.SuspendLayout()
        '
        'buttonOK
        '
        Me.buttonOK.Location = New System.Drawing.Point(429, 442)
        Me.buttonOK.Name = "buttonOK"
        Me.buttonOK.Size = New System.Drawing.Size(106, 23)
        Me.buttonOK.TabIndex = 26
        Me.buttonOK.Text = "Close"
        Me.buttonOK.UseVisualStyleBackColor = True
        '
        'groupBox4
        '
        Me.groupBox4.Location = New System.Drawing.Point(7, 423)
        Me.groupBox4.Name = "groupBox4"
        Me.groupBox4.Size = New System.Drawing.Size(527, 8)
        Me.groupBox4.TabIndex = 25
        Me.groupBox4.TabStop = False
        '
        'buttonSend
        '
        Me.buttonSend.Location = New System.Drawing.Point(429, 394)
        Me.buttonSend.Name = "buttonSend"
        Me.buttonSend.Size = New System.Drawing.Size(106, 23)
        Me.buttonSend.TabIndex = 24
        Me.buttonSend.Text = "Send Message"
        Me.buttonSend.UseVisualStyleBackColor = True
        '
        'textBoxMessage
        '
        Me.textBoxMessage.Location = New System.Drawing.Point(7, 395)
        Me.textBoxMessage.Name = "textBoxMessage"
        Me.textBoxMessage.Size = New System.Drawing.Size(411, 20)
        Me.textBoxMessage.TabIndex = 23
        '
        'buttonGetLast5
        '
        Me.buttonGetLast5.Location = New System.Drawing.Point(429, 209)
        Me.buttonGetLast5.Name = "buttonGetLast5"
        Me.buttonGetLast5.Size = New System.Drawing.Size(106, 23)
        Me.buttonGetLast5.TabIndex = 20
        Me.buttonGetLast5.Text = "Get Last 5 DX"
        Me.buttonGetLast5.UseVisualStyleBackColor = True
        '
        'buttonGetAnn
        '
        Me.buttonGetAnn.Location = New System.Drawing.Point(429, 180)
        Me.buttonGetAnn.Name = "buttonGetAnn"
        Me.buttonGetAnn.Size = New System.Drawing.Size(106, 23)
        Me.buttonGetAnn.TabIndex = 19
        Me.buttonGetAnn.Text = "Get Announces"
        Me.buttonGetAnn.UseVisualStyleBackColor = True
        '
        'buttonGetSpots
        '
        Me.buttonGetSpots.Location = New System.Drawing.Point(429, 151)
        Me.buttonGetSpots.Name = "buttonGetSpots"
        Me.buttonGetSpots.Size = New System.Drawing.Size(106, 23)
        Me.buttonGetSpots.TabIndex = 18
        Me.buttonGetSpots.Text = "Get All Spots"
        Me.buttonGetSpots.UseVisualStyleBackColor = True
        '
        'buttonClose
        '
        Me.buttonClose.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.buttonClose.Location = New System.Drawing.Point(138, 66)
        Me.buttonClose.Name = "buttonClose"
        Me.buttonClose.Size = New System.Drawing.Size(106, 23)
        Me.buttonClose.TabIndex = 2
        Me.buttonClose.Text = "Close"
        Me.buttonClose.UseVisualStyleBackColor = True
        '
        'groupBox3
        '
        Me.groupBox3.Location = New System.Drawing.Point(7, 377)
        Me.groupBox3.Name = "groupBox3"
        Me.groupBox3.Size = New System.Drawing.Size(527, 8)
        Me.groupBox3.TabIndex = 22
        Me.groupBox3.TabStop = False
        '
        'buttonRefresh
        '
        Me.buttonRefresh.Location = New System.Drawing.Point(138, 20)
        Me.buttonRefresh.Name = "buttonRefresh"
        Me.buttonRefresh.Size = New System.Drawing.Size(106, 23)
        Me.buttonRefresh.TabIndex = 1
        Me.buttonRefresh.Text = "Refresh"
        Me.buttonRefresh.UseVisualStyleBackColor = True
        '
        'buttonGetLast10
        '
        Me.buttonGetLast10.Location = New System.Drawing.Point(429, 238)
        Me.buttonGetLast10.Name = "buttonGetLast10"
        Me.buttonGetLast10.Size = New System.Drawing.Size(106, 23)
        Me.buttonGetLast10.TabIndex = 21
        Me.buttonGetLast10.Text = "Get Last 10 DX"
        Me.buttonGetLast10.UseVisualStyleBackColor = True
        '
        'buttonConnect
        '
        Me.buttonConnect.Location = New System.Drawing.Point(13, 66)
        Me.buttonConnect.Name = "buttonConnect"
        Me.buttonConnect.Size = New System.Drawing.Size(106, 23)
        Me.buttonConnect.TabIndex = 4
        Me.buttonConnect.Text = "Connect"
        Me.buttonConnect.UseVisualStyleBackColor = True
        '
        'buttonDisconnect
        '
        Me.buttonDisconnect.Location = New System.Drawing.Point(139, 66)
        Me.buttonDisconnect.Name = "buttonDisconnect"
        Me.buttonDisconnect.Size = New System.Drawing.Size(106, 23)
        Me.buttonDisconnect.TabIndex = 5
        Me.buttonDisconnect.Text = "Disconnect"
        Me.buttonDisconnect.UseVisualStyleBackColor = True
        '
        'listBoxDXS
        '
        Me.listBoxDXS.FormattingEnabled = True
        Me.listBoxDXS.Location = New System.Drawing.Point(12, 20)
        Me.listBoxDXS.Name = "listBoxDXS"
        Me.listBoxDXS.Size = New System.Drawing.Size(113, 69)
        Me.listBoxDXS.TabIndex = 0
        '
        'label1
        '
        Me.label1.AutoSize = True
        Me.label1.Location = New System.Drawing.Point(10, 28)
        Me.label1.Name = "label1"
        Me.label1.Size = New System.Drawing.Size(39, 13)
        Me.label1.TabIndex = 1
        Me.label1.Text = "Cluster"
        '
        'buttonGetText
        '
        Me.buttonGetText.Location = New System.Drawing.Point(429, 122)
        Me.buttonGetText.Name = "buttonGetText"
        Me.buttonGetText.Size = New System.Drawing.Size(106, 23)
        Me.buttonGetText.TabIndex = 17
        Me.buttonGetText.Text = "Get All Text"
        Me.buttonGetText.UseVisualStyleBackColor = True
        '
        'groupBox1
        '
        Me.groupBox1.Controls.Add(Me.buttonClose)
        Me.groupBox1.Controls.Add(Me.buttonRefresh)
        Me.groupBox1.Controls.Add(Me.listBoxDXS)
        Me.groupBox1.Location = New System.Drawing.Point(7, 9)
        Me.groupBox1.Name = "groupBox1"
        Me.groupBox1.Size = New System.Drawing.Size(258, 103)
        Me.groupBox1.TabIndex = 14
        Me.groupBox1.TabStop = False
        Me.groupBox1.Text = "DXSpotters"
        '
        'groupBox2
        '
        Me.groupBox2.Controls.Add(Me.buttonDisconnect)
        Me.groupBox2.Controls.Add(Me.buttonConnect)
        Me.groupBox2.Controls.Add(Me.label1)
        Me.groupBox2.Controls.Add(Me.textBoxCluster)
        Me.groupBox2.Location = New System.Drawing.Point(277, 9)
        Me.groupBox2.Name = "groupBox2"
        Me.groupBox2.Size = New System.Drawing.Size(258, 103)
        Me.groupBox2.TabIndex = 15
        Me.groupBox2.TabStop = False
        Me.groupBox2.Text = "Connect To Cluster"
        '
        'textBoxCluster
        '
        Me.textBoxCluster.CharacterCasing = System.Windows.Forms.CharacterCasing.Upper
        Me.textBoxCluster.Location = New System.Drawing.Point(139, 21)
        Me.textBoxCluster.Name = "textBoxCluster"
        Me.textBoxCluster.Size = New System.Drawing.Size(106, 20)
        Me.textBoxCluster.TabIndex = 3
        '
        'richTextBoxInfo
        '
        Me.richTextBoxInfo.Font = New System.Drawing.Font("Courier New", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(204, Byte))
        Me.richTextBoxInfo.Location = New System.Drawing.Point(7, 122)
        Me.richTextBoxInfo.Name = "richTextBoxInfo"
        Me.richTextBoxInfo.Size = New System.Drawing.Size(411, 250)
        Me.richTextBoxInfo.TabIndex = 16
        Me.richTextBoxInfo.Text = ""
        '
        'MainForm
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.CancelButton = Me.buttonClose
        Me.ClientSize = New System.Drawing.Size(543, 475)
        Me.Controls.Add(Me.buttonOK)
        Me.Controls.Add(Me.groupBox4)
        Me.Controls.Add(Me.buttonSend)
        Me.Controls.Add(Me.textBoxMessage)
        Me.Controls.Add(Me.buttonGetLast5)
        Me.Controls.Add(Me.buttonGetAnn)
        Me.Controls.Add(Me.buttonGetSpots)
        Me.Controls.Add(Me.groupBox3)
        Me.Controls.Add(Me.buttonGetLast10)
        Me.Controls.Add(Me.buttonGetText)
        Me.Controls.Add(Me.groupBox1)
        Me.Controls.Add(Me.groupBox2)
        Me.Controls.Add(Me.richTextBoxInfo)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "MainForm"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "DXSpotter Client"
        Me.groupBox1.ResumeLayout(False)
        Me.groupBox2.ResumeLayout(False)
        Me.groupBox2.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Private WithEvents buttonOK As System.Windows.Forms.Button
    Private WithEvents groupBox4 As System.Windows.Forms.GroupBox
    Private WithEvents buttonSend As System.Windows.Forms.Button
    Private WithEvents textBoxMessage As System.Windows.Forms.TextBox
    Private WithEvents buttonGetLast5 As System.Windows.Forms.Button
    Private WithEvents buttonGetAnn As System.Windows.Forms.Button
    Private WithEvents buttonGetSpots As System.Windows.Forms.Button
    Private WithEvents buttonClose As System.Windows.Forms.Button
    Private WithEvents groupBox3 As System.Windows.Forms.GroupBox
    Private WithEvents buttonRefresh As System.Windows.Forms.Button
    Private WithEvents buttonGetLast10 As System.Windows.Forms.Button
    Private WithEvents buttonConnect As System.Windows.Forms.Button
    Private WithEvents buttonDisconnect As System.Windows.Forms.Button
    Private WithEvents listBoxDXS As System.Windows.Forms.ListBox
    Private WithEvents label1 As System.Windows.Forms.Label
    Private WithEvents buttonGetText As System.Windows.Forms.Button
    Private WithEvents groupBox1 As System.Windows.Forms.GroupBox
    Private WithEvents groupBox2 As System.Windows.Forms.GroupBox
    Private WithEvents textBoxCluster As System.Windows.Forms.TextBox
    Private WithEvents richTextBoxInfo As System.Windows.Forms.RichTextBox

End Class
