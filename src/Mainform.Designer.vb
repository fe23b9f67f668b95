<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
 Partial Class MainForm
    Inherits System.Windows.Forms.Form

    'Das Formular überschreibt den Löschvorgang, um die Komponentenliste zu bereinigen.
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

    'Wird vom Windows Form-Designer benötigt.
    Private components As System.ComponentModel.IContainer

    'Hinweis: Die folgende Prozedur ist für den Windows Form-Designer erforderlich.
    'Das Bearbeiten ist mit dem Windows Form-Designer möglich.  
    'Das Bearbeiten mit dem Code-Editor ist nicht möglich.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(MainForm))
        Me.cmdClose = New System.Windows.Forms.Button
        Me.lblProgramName = New System.Windows.Forms.Label
        Me.lblProcessName = New System.Windows.Forms.Label
        Me.lblItems = New System.Windows.Forms.Label
        Me.pbProgramLogo = New System.Windows.Forms.PictureBox
        Me.pbStatusLine = New System.Windows.Forms.ProgressBar
        Me.pbStatusAll = New System.Windows.Forms.ProgressBar
        Me.cmdUpdate = New System.Windows.Forms.Button
        Me.cmdProgramStart = New System.Windows.Forms.Button
        Me.lblItemsCounter = New System.Windows.Forms.Label
        Me.timerControler = New System.Windows.Forms.Timer(Me.components)
        Me.lblNeedUpdate = New System.Windows.Forms.Label
        Me.lblUploadAllowed = New System.Windows.Forms.Label
        Me.chkUploadAllowed = New System.Windows.Forms.CheckBox
        Me.lblStatusValue = New System.Windows.Forms.Label
        Me.lblTimeRemain = New System.Windows.Forms.Label
        Me.pbNotUpload = New System.Windows.Forms.PictureBox
        CType(Me.pbProgramLogo, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.pbNotUpload, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'cmdClose
        '
        Me.cmdClose.Font = New System.Drawing.Font("Arial", 10.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdClose.Location = New System.Drawing.Point(514, 270)
        Me.cmdClose.Margin = New System.Windows.Forms.Padding(0)
        Me.cmdClose.Name = "cmdClose"
        Me.cmdClose.Size = New System.Drawing.Size(120, 30)
        Me.cmdClose.TabIndex = 0
        Me.cmdClose.Text = "&Beenden"
        Me.cmdClose.UseVisualStyleBackColor = True
        '
        'lblProgramName
        '
        Me.lblProgramName.BackColor = System.Drawing.Color.Transparent
        Me.lblProgramName.Font = New System.Drawing.Font("Arial", 14.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblProgramName.ForeColor = System.Drawing.Color.Blue
        Me.lblProgramName.Location = New System.Drawing.Point(184, 22)
        Me.lblProgramName.Name = "lblProgramName"
        Me.lblProgramName.Size = New System.Drawing.Size(450, 32)
        Me.lblProgramName.TabIndex = 1
        Me.lblProgramName.Text = "Modular Server System"
        Me.lblProgramName.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'lblProcessName
        '
        Me.lblProcessName.BackColor = System.Drawing.Color.Transparent
        Me.lblProcessName.Font = New System.Drawing.Font("Arial", 10.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblProcessName.Location = New System.Drawing.Point(184, 70)
        Me.lblProcessName.Name = "lblProcessName"
        Me.lblProcessName.Size = New System.Drawing.Size(450, 19)
        Me.lblProcessName.TabIndex = 2
        Me.lblProcessName.Text = "Prozessname"
        Me.lblProcessName.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'lblItems
        '
        Me.lblItems.BackColor = System.Drawing.Color.Transparent
        Me.lblItems.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblItems.Location = New System.Drawing.Point(184, 94)
        Me.lblItems.Name = "lblItems"
        Me.lblItems.Size = New System.Drawing.Size(450, 17)
        Me.lblItems.TabIndex = 3
        Me.lblItems.Text = "C:\Programme\Meine Dokumente\Test.txt"
        Me.lblItems.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'pbProgramLogo
        '
        Me.pbProgramLogo.Location = New System.Drawing.Point(0, 0)
        Me.pbProgramLogo.Margin = New System.Windows.Forms.Padding(0)
        Me.pbProgramLogo.Name = "pbProgramLogo"
        Me.pbProgramLogo.Size = New System.Drawing.Size(164, 314)
        Me.pbProgramLogo.TabIndex = 5
        Me.pbProgramLogo.TabStop = False
        '
        'pbStatusLine
        '
        Me.pbStatusLine.Location = New System.Drawing.Point(184, 116)
        Me.pbStatusLine.Maximum = 1000
        Me.pbStatusLine.Name = "pbStatusLine"
        Me.pbStatusLine.Size = New System.Drawing.Size(450, 17)
        Me.pbStatusLine.Step = 1
        Me.pbStatusLine.TabIndex = 6
        '
        'pbStatusAll
        '
        Me.pbStatusAll.Location = New System.Drawing.Point(184, 138)
        Me.pbStatusAll.Maximum = 1000
        Me.pbStatusAll.Name = "pbStatusAll"
        Me.pbStatusAll.Size = New System.Drawing.Size(450, 17)
        Me.pbStatusAll.Step = 1
        Me.pbStatusAll.TabIndex = 7
        '
        'cmdUpdate
        '
        Me.cmdUpdate.Font = New System.Drawing.Font("Arial", 10.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdUpdate.Location = New System.Drawing.Point(184, 270)
        Me.cmdUpdate.Margin = New System.Windows.Forms.Padding(0)
        Me.cmdUpdate.Name = "cmdUpdate"
        Me.cmdUpdate.Size = New System.Drawing.Size(140, 30)
        Me.cmdUpdate.TabIndex = 8
        Me.cmdUpdate.Text = "&Update starten"
        Me.cmdUpdate.UseVisualStyleBackColor = True
        '
        'cmdProgramStart
        '
        Me.cmdProgramStart.Font = New System.Drawing.Font("Arial", 10.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdProgramStart.Location = New System.Drawing.Point(334, 270)
        Me.cmdProgramStart.Margin = New System.Windows.Forms.Padding(0)
        Me.cmdProgramStart.Name = "cmdProgramStart"
        Me.cmdProgramStart.Size = New System.Drawing.Size(140, 30)
        Me.cmdProgramStart.TabIndex = 9
        Me.cmdProgramStart.Text = "&Programm starten"
        Me.cmdProgramStart.UseVisualStyleBackColor = True
        '
        'lblItemsCounter
        '
        Me.lblItemsCounter.BackColor = System.Drawing.Color.Transparent
        Me.lblItemsCounter.Font = New System.Drawing.Font("Arial", 10.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblItemsCounter.ImageAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.lblItemsCounter.Location = New System.Drawing.Point(184, 160)
        Me.lblItemsCounter.Margin = New System.Windows.Forms.Padding(0)
        Me.lblItemsCounter.Name = "lblItemsCounter"
        Me.lblItemsCounter.Size = New System.Drawing.Size(185, 17)
        Me.lblItemsCounter.TabIndex = 10
        Me.lblItemsCounter.Text = "Items"
        Me.lblItemsCounter.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'timerControler
        '
        '
        'lblNeedUpdate
        '
        Me.lblNeedUpdate.BackColor = System.Drawing.Color.Transparent
        Me.lblNeedUpdate.Font = New System.Drawing.Font("Arial", 10.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblNeedUpdate.ImageAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.lblNeedUpdate.Location = New System.Drawing.Point(184, 182)
        Me.lblNeedUpdate.Margin = New System.Windows.Forms.Padding(0)
        Me.lblNeedUpdate.Name = "lblNeedUpdate"
        Me.lblNeedUpdate.Size = New System.Drawing.Size(185, 17)
        Me.lblNeedUpdate.TabIndex = 11
        Me.lblNeedUpdate.Text = "UpdateNeed"
        Me.lblNeedUpdate.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'lblUploadAllowed
        '
        Me.lblUploadAllowed.BackColor = System.Drawing.Color.Transparent
        Me.lblUploadAllowed.Font = New System.Drawing.Font("Arial", 10.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblUploadAllowed.ImageAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.lblUploadAllowed.Location = New System.Drawing.Point(202, 233)
        Me.lblUploadAllowed.Margin = New System.Windows.Forms.Padding(0)
        Me.lblUploadAllowed.Name = "lblUploadAllowed"
        Me.lblUploadAllowed.Size = New System.Drawing.Size(185, 17)
        Me.lblUploadAllowed.TabIndex = 12
        Me.lblUploadAllowed.Text = "Items"
        Me.lblUploadAllowed.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'chkUploadAllowed
        '
        Me.chkUploadAllowed.BackColor = System.Drawing.Color.Transparent
        Me.chkUploadAllowed.Location = New System.Drawing.Point(186, 235)
        Me.chkUploadAllowed.Name = "chkUploadAllowed"
        Me.chkUploadAllowed.Size = New System.Drawing.Size(13, 13)
        Me.chkUploadAllowed.TabIndex = 13
        Me.chkUploadAllowed.UseVisualStyleBackColor = False
        '
        'lblStatusValue
        '
        Me.lblStatusValue.BackColor = System.Drawing.Color.Transparent
        Me.lblStatusValue.Font = New System.Drawing.Font("Arial", 10.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblStatusValue.ImageAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.lblStatusValue.Location = New System.Drawing.Point(390, 160)
        Me.lblStatusValue.Margin = New System.Windows.Forms.Padding(0)
        Me.lblStatusValue.Name = "lblStatusValue"
        Me.lblStatusValue.Size = New System.Drawing.Size(50, 17)
        Me.lblStatusValue.TabIndex = 15
        Me.lblStatusValue.Text = "100%"
        Me.lblStatusValue.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'lblTimeRemain
        '
        Me.lblTimeRemain.BackColor = System.Drawing.Color.Transparent
        Me.lblTimeRemain.Font = New System.Drawing.Font("Arial", 10.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblTimeRemain.ImageAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.lblTimeRemain.Location = New System.Drawing.Point(449, 184)
        Me.lblTimeRemain.Margin = New System.Windows.Forms.Padding(0)
        Me.lblTimeRemain.Name = "lblTimeRemain"
        Me.lblTimeRemain.Size = New System.Drawing.Size(185, 17)
        Me.lblTimeRemain.TabIndex = 16
        Me.lblTimeRemain.Text = "TimeRemain"
        Me.lblTimeRemain.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'pbNotUpload
        '
        Me.pbNotUpload.BackColor = System.Drawing.Color.Transparent
        Me.pbNotUpload.Image = CType(resources.GetObject("pbNotUpload.Image"), System.Drawing.Image)
        Me.pbNotUpload.InitialImage = CType(resources.GetObject("pbNotUpload.InitialImage"), System.Drawing.Image)
        Me.pbNotUpload.Location = New System.Drawing.Point(614, 70)
        Me.pbNotUpload.Name = "pbNotUpload"
        Me.pbNotUpload.Size = New System.Drawing.Size(20, 20)
        Me.pbNotUpload.TabIndex = 17
        Me.pbNotUpload.TabStop = False
        '
        'MainForm
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 14.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(646, 314)
        Me.Controls.Add(Me.pbNotUpload)
        Me.Controls.Add(Me.lblTimeRemain)
        Me.Controls.Add(Me.lblStatusValue)
        Me.Controls.Add(Me.chkUploadAllowed)
        Me.Controls.Add(Me.lblUploadAllowed)
        Me.Controls.Add(Me.lblNeedUpdate)
        Me.Controls.Add(Me.lblItemsCounter)
        Me.Controls.Add(Me.cmdProgramStart)
        Me.Controls.Add(Me.cmdUpdate)
        Me.Controls.Add(Me.pbStatusAll)
        Me.Controls.Add(Me.pbStatusLine)
        Me.Controls.Add(Me.pbProgramLogo)
        Me.Controls.Add(Me.lblItems)
        Me.Controls.Add(Me.lblProcessName)
        Me.Controls.Add(Me.lblProgramName)
        Me.Controls.Add(Me.cmdClose)
        Me.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.Fixed3D
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "MainForm"
        Me.Text = "Programm Starter"
        CType(Me.pbProgramLogo, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.pbNotUpload, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents cmdClose As System.Windows.Forms.Button
    Friend WithEvents lblProgramName As System.Windows.Forms.Label
    Friend WithEvents lblProcessName As System.Windows.Forms.Label
    Friend WithEvents lblItems As System.Windows.Forms.Label
    Friend WithEvents pbProgramLogo As System.Windows.Forms.PictureBox
    Friend WithEvents pbStatusLine As System.Windows.Forms.ProgressBar
    Friend WithEvents pbStatusAll As System.Windows.Forms.ProgressBar
    Friend WithEvents cmdUpdate As System.Windows.Forms.Button
    Friend WithEvents cmdProgramStart As System.Windows.Forms.Button
    Friend WithEvents lblItemsCounter As System.Windows.Forms.Label
    Friend WithEvents timerControler As System.Windows.Forms.Timer
    Friend WithEvents lblNeedUpdate As System.Windows.Forms.Label
    Friend WithEvents lblUploadAllowed As System.Windows.Forms.Label
    Friend WithEvents chkUploadAllowed As System.Windows.Forms.CheckBox
    Friend WithEvents lblStatusValue As System.Windows.Forms.Label
    Friend WithEvents lblTimeRemain As System.Windows.Forms.Label
    Friend WithEvents pbNotUpload As System.Windows.Forms.PictureBox
End Class
