<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmMain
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
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmMain))
        Me.tmrError = New System.Windows.Forms.Timer(Me.components)
        Me.tmrClock = New System.Windows.Forms.Timer(Me.components)
        Me.pnlView = New System.Windows.Forms.Panel()
        Me.pnlElements = New System.Windows.Forms.Panel()
        Me.pnlProcessor = New System.Windows.Forms.Panel()
        Me.pnlTrackerEvolution = New System.Windows.Forms.Panel()
        Me.lblDateTime = New System.Windows.Forms.Label()
        Me.HScrollBar = New System.Windows.Forms.HScrollBar()
        Me.pnlBearPawAndCompanyName = New System.Windows.Forms.Panel()
        Me.tmrUpdate = New System.Windows.Forms.Timer(Me.components)
        Me.tmrInUse = New System.Windows.Forms.Timer(Me.components)
        Me.lblAutoScroll = New System.Windows.Forms.Label()
        Me.cmbAutoScroll = New System.Windows.Forms.ComboBox()
        Me.tmrAutoScroll = New System.Windows.Forms.Timer(Me.components)
        Me.cmbField = New System.Windows.Forms.ComboBox()
        Me.lblSearchKey = New System.Windows.Forms.Label()
        Me.txtSearchKey = New System.Windows.Forms.TextBox()
        Me.lblError = New System.Windows.Forms.Label()
        Me.pnlJobDetails = New System.Windows.Forms.Panel()
        Me.pnlJobDetails2 = New System.Windows.Forms.Panel()
        Me.VScrollBar = New System.Windows.Forms.VScrollBar()
        Me.txtJobDetails = New System.Windows.Forms.TextBox()
        Me.btnView = New System.Windows.Forms.Button()
        Me.pnlView.SuspendLayout()
        Me.pnlJobDetails.SuspendLayout()
        Me.pnlJobDetails2.SuspendLayout()
        Me.SuspendLayout()
        '
        'tmrError
        '
        Me.tmrError.Enabled = True
        '
        'tmrClock
        '
        Me.tmrClock.Enabled = True
        Me.tmrClock.Interval = 500
        '
        'pnlView
        '
        Me.pnlView.BackColor = System.Drawing.Color.DarkGray
        Me.pnlView.Controls.Add(Me.pnlElements)
        Me.pnlView.Location = New System.Drawing.Point(27, 109)
        Me.pnlView.Name = "pnlView"
        Me.pnlView.Size = New System.Drawing.Size(200, 100)
        Me.pnlView.TabIndex = 19
        '
        'pnlElements
        '
        Me.pnlElements.BackColor = System.Drawing.Color.White
        Me.pnlElements.Location = New System.Drawing.Point(20, 16)
        Me.pnlElements.Name = "pnlElements"
        Me.pnlElements.Size = New System.Drawing.Size(163, 70)
        Me.pnlElements.TabIndex = 0
        '
        'pnlProcessor
        '
        Me.pnlProcessor.BackColor = System.Drawing.Color.Transparent
        Me.pnlProcessor.BackgroundImage = CType(resources.GetObject("pnlProcessor.BackgroundImage"), System.Drawing.Image)
        Me.pnlProcessor.BackgroundImageLayout = System.Windows.Forms.ImageLayout.None
        Me.pnlProcessor.Location = New System.Drawing.Point(60, 68)
        Me.pnlProcessor.Name = "pnlProcessor"
        Me.pnlProcessor.Size = New System.Drawing.Size(159, 25)
        Me.pnlProcessor.TabIndex = 17
        '
        'pnlTrackerEvolution
        '
        Me.pnlTrackerEvolution.BackColor = System.Drawing.Color.Transparent
        Me.pnlTrackerEvolution.BackgroundImage = CType(resources.GetObject("pnlTrackerEvolution.BackgroundImage"), System.Drawing.Image)
        Me.pnlTrackerEvolution.BackgroundImageLayout = System.Windows.Forms.ImageLayout.None
        Me.pnlTrackerEvolution.Location = New System.Drawing.Point(0, 0)
        Me.pnlTrackerEvolution.Name = "pnlTrackerEvolution"
        Me.pnlTrackerEvolution.Size = New System.Drawing.Size(222, 79)
        Me.pnlTrackerEvolution.TabIndex = 16
        '
        'lblDateTime
        '
        Me.lblDateTime.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.lblDateTime.BackColor = System.Drawing.Color.Transparent
        Me.lblDateTime.Font = New System.Drawing.Font("Microsoft Sans Serif", 10.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblDateTime.ForeColor = System.Drawing.Color.LawnGreen
        Me.lblDateTime.Location = New System.Drawing.Point(1, 324)
        Me.lblDateTime.Name = "lblDateTime"
        Me.lblDateTime.Size = New System.Drawing.Size(94, 35)
        Me.lblDateTime.TabIndex = 21
        Me.lblDateTime.Text = "lblDateTime"
        Me.lblDateTime.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'HScrollBar
        '
        Me.HScrollBar.Location = New System.Drawing.Point(38, 212)
        Me.HScrollBar.Name = "HScrollBar"
        Me.HScrollBar.Size = New System.Drawing.Size(80, 17)
        Me.HScrollBar.TabIndex = 20
        '
        'pnlBearPawAndCompanyName
        '
        Me.pnlBearPawAndCompanyName.BackColor = System.Drawing.Color.Transparent
        Me.pnlBearPawAndCompanyName.BackgroundImage = CType(resources.GetObject("pnlBearPawAndCompanyName.BackgroundImage"), System.Drawing.Image)
        Me.pnlBearPawAndCompanyName.BackgroundImageLayout = System.Windows.Forms.ImageLayout.None
        Me.pnlBearPawAndCompanyName.Location = New System.Drawing.Point(112, 307)
        Me.pnlBearPawAndCompanyName.Name = "pnlBearPawAndCompanyName"
        Me.pnlBearPawAndCompanyName.Size = New System.Drawing.Size(165, 45)
        Me.pnlBearPawAndCompanyName.TabIndex = 18
        '
        'tmrUpdate
        '
        Me.tmrUpdate.Enabled = True
        Me.tmrUpdate.Interval = 1
        '
        'tmrInUse
        '
        Me.tmrInUse.Enabled = True
        Me.tmrInUse.Interval = 1000
        '
        'lblAutoScroll
        '
        Me.lblAutoScroll.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.lblAutoScroll.AutoSize = True
        Me.lblAutoScroll.BackColor = System.Drawing.Color.Transparent
        Me.lblAutoScroll.ForeColor = System.Drawing.Color.Yellow
        Me.lblAutoScroll.Location = New System.Drawing.Point(483, 315)
        Me.lblAutoScroll.Name = "lblAutoScroll"
        Me.lblAutoScroll.Size = New System.Drawing.Size(55, 13)
        Me.lblAutoScroll.TabIndex = 23
        Me.lblAutoScroll.Text = "auto scroll"
        '
        'cmbAutoScroll
        '
        Me.cmbAutoScroll.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cmbAutoScroll.FormattingEnabled = True
        Me.cmbAutoScroll.Items.AddRange(New Object() {"", "  5 secs", " 10 secs", " 15 secs"})
        Me.cmbAutoScroll.Location = New System.Drawing.Point(479, 328)
        Me.cmbAutoScroll.Name = "cmbAutoScroll"
        Me.cmbAutoScroll.Size = New System.Drawing.Size(62, 21)
        Me.cmbAutoScroll.TabIndex = 22
        Me.cmbAutoScroll.TabStop = False
        '
        'tmrAutoScroll
        '
        Me.tmrAutoScroll.Interval = 1000
        '
        'cmbField
        '
        Me.cmbField.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cmbField.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbField.Font = New System.Drawing.Font("Microsoft Sans Serif", 10.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmbField.FormattingEnabled = True
        Me.cmbField.Location = New System.Drawing.Point(397, 55)
        Me.cmbField.Name = "cmbField"
        Me.cmbField.Size = New System.Drawing.Size(144, 24)
        Me.cmbField.TabIndex = 26
        Me.cmbField.TabStop = False
        '
        'lblSearchKey
        '
        Me.lblSearchKey.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.lblSearchKey.AutoSize = True
        Me.lblSearchKey.BackColor = System.Drawing.Color.Transparent
        Me.lblSearchKey.ForeColor = System.Drawing.Color.Yellow
        Me.lblSearchKey.Location = New System.Drawing.Point(436, 12)
        Me.lblSearchKey.Name = "lblSearchKey"
        Me.lblSearchKey.Size = New System.Drawing.Size(63, 13)
        Me.lblSearchKey.TabIndex = 25
        Me.lblSearchKey.Text = "applied filter"
        '
        'txtSearchKey
        '
        Me.txtSearchKey.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.txtSearchKey.Font = New System.Drawing.Font("Microsoft Sans Serif", 10.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtSearchKey.Location = New System.Drawing.Point(397, 26)
        Me.txtSearchKey.Name = "txtSearchKey"
        Me.txtSearchKey.Size = New System.Drawing.Size(144, 23)
        Me.txtSearchKey.TabIndex = 24
        Me.txtSearchKey.TabStop = False
        '
        'lblError
        '
        Me.lblError.BackColor = System.Drawing.Color.Red
        Me.lblError.Font = New System.Drawing.Font("Microsoft Sans Serif", 10.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblError.ForeColor = System.Drawing.Color.White
        Me.lblError.Location = New System.Drawing.Point(318, 109)
        Me.lblError.Name = "lblError"
        Me.lblError.Size = New System.Drawing.Size(95, 25)
        Me.lblError.TabIndex = 27
        Me.lblError.Text = "Error"
        Me.lblError.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.lblError.Visible = False
        '
        'pnlJobDetails
        '
        Me.pnlJobDetails.Anchor = System.Windows.Forms.AnchorStyles.None
        Me.pnlJobDetails.BackColor = System.Drawing.Color.Black
        Me.pnlJobDetails.BackgroundImageLayout = System.Windows.Forms.ImageLayout.None
        Me.pnlJobDetails.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.pnlJobDetails.Controls.Add(Me.pnlJobDetails2)
        Me.pnlJobDetails.Location = New System.Drawing.Point(272, 153)
        Me.pnlJobDetails.Name = "pnlJobDetails"
        Me.pnlJobDetails.Size = New System.Drawing.Size(217, 115)
        Me.pnlJobDetails.TabIndex = 29
        '
        'pnlJobDetails2
        '
        Me.pnlJobDetails2.BackColor = System.Drawing.Color.Gainsboro
        Me.pnlJobDetails2.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.pnlJobDetails2.Controls.Add(Me.VScrollBar)
        Me.pnlJobDetails2.Controls.Add(Me.txtJobDetails)
        Me.pnlJobDetails2.Location = New System.Drawing.Point(8, 6)
        Me.pnlJobDetails2.Name = "pnlJobDetails2"
        Me.pnlJobDetails2.Size = New System.Drawing.Size(200, 100)
        Me.pnlJobDetails2.TabIndex = 31
        '
        'VScrollBar
        '
        Me.VScrollBar.Location = New System.Drawing.Point(169, 14)
        Me.VScrollBar.Name = "VScrollBar"
        Me.VScrollBar.Size = New System.Drawing.Size(17, 80)
        Me.VScrollBar.TabIndex = 31
        '
        'txtJobDetails
        '
        Me.txtJobDetails.Anchor = System.Windows.Forms.AnchorStyles.None
        Me.txtJobDetails.BackColor = System.Drawing.Color.LightCyan
        Me.txtJobDetails.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.txtJobDetails.Font = New System.Drawing.Font("Microsoft Sans Serif", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtJobDetails.Location = New System.Drawing.Point(10, 12)
        Me.txtJobDetails.Multiline = True
        Me.txtJobDetails.Name = "txtJobDetails"
        Me.txtJobDetails.Size = New System.Drawing.Size(115, 28)
        Me.txtJobDetails.TabIndex = 30
        Me.txtJobDetails.TabStop = False
        Me.txtJobDetails.WordWrap = False
        '
        'btnView
        '
        Me.btnView.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnView.Location = New System.Drawing.Point(321, 326)
        Me.btnView.Name = "btnView"
        Me.btnView.Size = New System.Drawing.Size(149, 23)
        Me.btnView.TabIndex = 0
        Me.btnView.Text = "btnView"
        Me.btnView.UseVisualStyleBackColor = True
        Me.btnView.Visible = False
        '
        'frmMain
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackgroundImage = CType(resources.GetObject("$this.BackgroundImage"), System.Drawing.Image)
        Me.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Stretch
        Me.ClientSize = New System.Drawing.Size(553, 361)
        Me.Controls.Add(Me.btnView)
        Me.Controls.Add(Me.pnlJobDetails)
        Me.Controls.Add(Me.lblError)
        Me.Controls.Add(Me.cmbField)
        Me.Controls.Add(Me.lblSearchKey)
        Me.Controls.Add(Me.txtSearchKey)
        Me.Controls.Add(Me.lblAutoScroll)
        Me.Controls.Add(Me.cmbAutoScroll)
        Me.Controls.Add(Me.pnlView)
        Me.Controls.Add(Me.pnlProcessor)
        Me.Controls.Add(Me.pnlTrackerEvolution)
        Me.Controls.Add(Me.lblDateTime)
        Me.Controls.Add(Me.HScrollBar)
        Me.Controls.Add(Me.pnlBearPawAndCompanyName)
        Me.DoubleBuffered = True
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.KeyPreview = True
        Me.Name = "frmMain"
        Me.Text = "Tracker Line Status"
        Me.pnlView.ResumeLayout(False)
        Me.pnlJobDetails.ResumeLayout(False)
        Me.pnlJobDetails2.ResumeLayout(False)
        Me.pnlJobDetails2.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents tmrError As System.Windows.Forms.Timer
    Friend WithEvents tmrClock As System.Windows.Forms.Timer
    Friend WithEvents pnlView As System.Windows.Forms.Panel
    Friend WithEvents pnlElements As System.Windows.Forms.Panel
    Friend WithEvents pnlProcessor As System.Windows.Forms.Panel
    Friend WithEvents pnlTrackerEvolution As System.Windows.Forms.Panel
    Friend WithEvents lblDateTime As System.Windows.Forms.Label
    Friend WithEvents HScrollBar As System.Windows.Forms.HScrollBar
    Friend WithEvents pnlBearPawAndCompanyName As System.Windows.Forms.Panel
    Friend WithEvents tmrUpdate As System.Windows.Forms.Timer
    Friend WithEvents tmrInUse As System.Windows.Forms.Timer
    Friend WithEvents lblAutoScroll As System.Windows.Forms.Label
    Friend WithEvents cmbAutoScroll As System.Windows.Forms.ComboBox
    Friend WithEvents tmrAutoScroll As System.Windows.Forms.Timer
    Friend WithEvents cmbField As System.Windows.Forms.ComboBox
    Friend WithEvents lblSearchKey As System.Windows.Forms.Label
    Friend WithEvents txtSearchKey As System.Windows.Forms.TextBox
    Friend WithEvents lblError As System.Windows.Forms.Label
    Friend WithEvents pnlJobDetails As System.Windows.Forms.Panel
    Friend WithEvents pnlJobDetails2 As System.Windows.Forms.Panel
    Friend WithEvents VScrollBar As System.Windows.Forms.VScrollBar
    Friend WithEvents txtJobDetails As System.Windows.Forms.TextBox
    Friend WithEvents btnView As System.Windows.Forms.Button

End Class
