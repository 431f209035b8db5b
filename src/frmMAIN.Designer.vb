<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmMAIN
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmMAIN))
        Me.bwFILES = New System.ComponentModel.BackgroundWorker()
        Me.bwDIRS = New System.ComponentModel.BackgroundWorker()
        Me.StatusStrip1 = New System.Windows.Forms.StatusStrip()
        Me.ssSTATUS = New System.Windows.Forms.ToolStripStatusLabel()
        Me.ssPROGRESS = New System.Windows.Forms.ToolStripStatusLabel()
        Me.pbProgress = New System.Windows.Forms.ToolStripProgressBar()
        Me.lstFILES = New System.Windows.Forms.ListView()
        Me.ColumnHeader1 = CType(New System.Windows.Forms.ColumnHeader(), System.Windows.Forms.ColumnHeader)
        Me.ColumnHeader2 = CType(New System.Windows.Forms.ColumnHeader(), System.Windows.Forms.ColumnHeader)
        Me.ColumnHeader3 = CType(New System.Windows.Forms.ColumnHeader(), System.Windows.Forms.ColumnHeader)
        Me.bwPROCFILES = New System.ComponentModel.BackgroundWorker()
        Me.Panel1 = New System.Windows.Forms.Panel()
        Me.btnSTART = New System.Windows.Forms.Button()
        Me.btnBF = New System.Windows.Forms.Button()
        Me.txtPATH = New System.Windows.Forms.TextBox()
        Me.lblSF = New System.Windows.Forms.Label()
        Me.Panel2 = New System.Windows.Forms.Panel()
        Me.lnkABOUT = New System.Windows.Forms.LinkLabel()
        Me.btnDELETE = New System.Windows.Forms.Button()
        Me.btnMOVE = New System.Windows.Forms.Button()
        Me.lnkiText = New System.Windows.Forms.LinkLabel()
        Me.StatusStrip1.SuspendLayout()
        Me.Panel1.SuspendLayout()
        Me.Panel2.SuspendLayout()
        Me.SuspendLayout()
        '
        'bwFILES
        '
        '
        'bwDIRS
        '
        '
        'StatusStrip1
        '
        Me.StatusStrip1.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.ssSTATUS, Me.ssPROGRESS, Me.pbProgress})
        Me.StatusStrip1.Location = New System.Drawing.Point(0, 440)
        Me.StatusStrip1.Name = "StatusStrip1"
        Me.StatusStrip1.Size = New System.Drawing.Size(834, 22)
        Me.StatusStrip1.TabIndex = 3
        Me.StatusStrip1.Text = "StatusStrip1"
        '
        'ssSTATUS
        '
        Me.ssSTATUS.Name = "ssSTATUS"
        Me.ssSTATUS.Size = New System.Drawing.Size(717, 17)
        Me.ssSTATUS.Spring = True
        Me.ssSTATUS.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'ssPROGRESS
        '
        Me.ssPROGRESS.Name = "ssPROGRESS"
        Me.ssPROGRESS.Size = New System.Drawing.Size(0, 17)
        '
        'pbProgress
        '
        Me.pbProgress.Name = "pbProgress"
        Me.pbProgress.Size = New System.Drawing.Size(100, 16)
        Me.pbProgress.Style = System.Windows.Forms.ProgressBarStyle.Continuous
        '
        'lstFILES
        '
        Me.lstFILES.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.lstFILES.Columns.AddRange(New System.Windows.Forms.ColumnHeader() {Me.ColumnHeader1, Me.ColumnHeader2, Me.ColumnHeader3})
        Me.lstFILES.Dock = System.Windows.Forms.DockStyle.Fill
        Me.lstFILES.FullRowSelect = True
        Me.lstFILES.Location = New System.Drawing.Point(0, 59)
        Me.lstFILES.Name = "lstFILES"
        Me.lstFILES.Size = New System.Drawing.Size(834, 321)
        Me.lstFILES.TabIndex = 16
        Me.lstFILES.UseCompatibleStateImageBehavior = False
        Me.lstFILES.View = System.Windows.Forms.View.Details
        '
        'ColumnHeader1
        '
        Me.ColumnHeader1.Text = "File status"
        '
        'ColumnHeader2
        '
        Me.ColumnHeader2.Text = "Filename"
        Me.ColumnHeader2.Width = 58
        '
        'ColumnHeader3
        '
        Me.ColumnHeader3.Text = "Size"
        '
        'bwPROCFILES
        '
        '
        'Panel1
        '
        Me.Panel1.Controls.Add(Me.btnSTART)
        Me.Panel1.Controls.Add(Me.btnBF)
        Me.Panel1.Controls.Add(Me.txtPATH)
        Me.Panel1.Controls.Add(Me.lblSF)
        Me.Panel1.Dock = System.Windows.Forms.DockStyle.Top
        Me.Panel1.Location = New System.Drawing.Point(0, 0)
        Me.Panel1.Name = "Panel1"
        Me.Panel1.Size = New System.Drawing.Size(834, 59)
        Me.Panel1.TabIndex = 20
        '
        'btnSTART
        '
        Me.btnSTART.Enabled = False
        Me.btnSTART.FlatAppearance.BorderColor = System.Drawing.SystemColors.MenuHighlight
        Me.btnSTART.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.btnSTART.Location = New System.Drawing.Point(504, 12)
        Me.btnSTART.Name = "btnSTART"
        Me.btnSTART.Size = New System.Drawing.Size(109, 37)
        Me.btnSTART.TabIndex = 18
        Me.btnSTART.Text = "&Start"
        Me.btnSTART.UseVisualStyleBackColor = True
        '
        'btnBF
        '
        Me.btnBF.FlatAppearance.BorderColor = System.Drawing.SystemColors.MenuHighlight
        Me.btnBF.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.btnBF.Image = CType(resources.GetObject("btnBF.Image"), System.Drawing.Image)
        Me.btnBF.Location = New System.Drawing.Point(461, 12)
        Me.btnBF.Name = "btnBF"
        Me.btnBF.Size = New System.Drawing.Size(37, 37)
        Me.btnBF.TabIndex = 17
        Me.btnBF.UseVisualStyleBackColor = True
        '
        'txtPATH
        '
        Me.txtPATH.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.txtPATH.Location = New System.Drawing.Point(87, 22)
        Me.txtPATH.MaxLength = 30
        Me.txtPATH.Name = "txtPATH"
        Me.txtPATH.ReadOnly = True
        Me.txtPATH.Size = New System.Drawing.Size(368, 20)
        Me.txtPATH.TabIndex = 15
        Me.txtPATH.TabStop = False
        '
        'lblSF
        '
        Me.lblSF.AutoSize = True
        Me.lblSF.Location = New System.Drawing.Point(9, 24)
        Me.lblSF.Name = "lblSF"
        Me.lblSF.Size = New System.Drawing.Size(69, 13)
        Me.lblSF.TabIndex = 0
        Me.lblSF.Text = "Select folder:"
        '
        'Panel2
        '
        Me.Panel2.Controls.Add(Me.lnkiText)
        Me.Panel2.Controls.Add(Me.lnkABOUT)
        Me.Panel2.Controls.Add(Me.btnDELETE)
        Me.Panel2.Controls.Add(Me.btnMOVE)
        Me.Panel2.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.Panel2.Location = New System.Drawing.Point(0, 380)
        Me.Panel2.Name = "Panel2"
        Me.Panel2.Size = New System.Drawing.Size(834, 60)
        Me.Panel2.TabIndex = 21
        '
        'lnkABOUT
        '
        Me.lnkABOUT.AutoSize = True
        Me.lnkABOUT.Location = New System.Drawing.Point(364, 15)
        Me.lnkABOUT.Name = "lnkABOUT"
        Me.lnkABOUT.Size = New System.Drawing.Size(247, 13)
        Me.lnkABOUT.TabIndex = 24
        Me.lnkABOUT.TabStop = True
        Me.lnkABOUT.Text = "http://sourceforge.net/projects/corruptedpdfinder/"
        '
        'btnDELETE
        '
        Me.btnDELETE.Enabled = False
        Me.btnDELETE.FlatAppearance.BorderColor = System.Drawing.SystemColors.MenuHighlight
        Me.btnDELETE.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.btnDELETE.Location = New System.Drawing.Point(176, 12)
        Me.btnDELETE.Name = "btnDELETE"
        Me.btnDELETE.Size = New System.Drawing.Size(182, 37)
        Me.btnDELETE.TabIndex = 23
        Me.btnDELETE.Text = "&Delete corrupted files to recyle bin"
        Me.btnDELETE.UseVisualStyleBackColor = True
        '
        'btnMOVE
        '
        Me.btnMOVE.Enabled = False
        Me.btnMOVE.FlatAppearance.BorderColor = System.Drawing.SystemColors.MenuHighlight
        Me.btnMOVE.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.btnMOVE.Location = New System.Drawing.Point(12, 12)
        Me.btnMOVE.Name = "btnMOVE"
        Me.btnMOVE.Size = New System.Drawing.Size(158, 37)
        Me.btnMOVE.TabIndex = 22
        Me.btnMOVE.Text = "&Move corrupted files to..."
        Me.btnMOVE.UseVisualStyleBackColor = True
        '
        'lnkiText
        '
        Me.lnkiText.AutoSize = True
        Me.lnkiText.Location = New System.Drawing.Point(364, 36)
        Me.lnkiText.Name = "lnkiText"
        Me.lnkiText.Size = New System.Drawing.Size(209, 13)
        Me.lnkiText.TabIndex = 25
        Me.lnkiText.TabStop = True
        Me.lnkiText.Text = "http://sourceforge.net/projects/itextsharp/"
        '
        'frmMAIN
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.Color.White
        Me.ClientSize = New System.Drawing.Size(834, 462)
        Me.Controls.Add(Me.lstFILES)
        Me.Controls.Add(Me.Panel1)
        Me.Controls.Add(Me.Panel2)
        Me.Controls.Add(Me.StatusStrip1)
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.Name = "frmMAIN"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Recursive finder of corrupted PDF files"
        Me.StatusStrip1.ResumeLayout(False)
        Me.StatusStrip1.PerformLayout()
        Me.Panel1.ResumeLayout(False)
        Me.Panel1.PerformLayout()
        Me.Panel2.ResumeLayout(False)
        Me.Panel2.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents bwFILES As System.ComponentModel.BackgroundWorker
    Friend WithEvents bwDIRS As System.ComponentModel.BackgroundWorker
    Friend WithEvents StatusStrip1 As System.Windows.Forms.StatusStrip
    Friend WithEvents ssSTATUS As System.Windows.Forms.ToolStripStatusLabel
    Friend WithEvents ssPROGRESS As System.Windows.Forms.ToolStripStatusLabel
    Friend WithEvents pbProgress As System.Windows.Forms.ToolStripProgressBar
    Friend WithEvents lstFILES As System.Windows.Forms.ListView
    Friend WithEvents ColumnHeader1 As System.Windows.Forms.ColumnHeader
    Friend WithEvents ColumnHeader2 As System.Windows.Forms.ColumnHeader
    Friend WithEvents ColumnHeader3 As System.Windows.Forms.ColumnHeader
    Friend WithEvents bwPROCFILES As System.ComponentModel.BackgroundWorker
    Friend WithEvents Panel1 As System.Windows.Forms.Panel
    Friend WithEvents btnSTART As System.Windows.Forms.Button
    Friend WithEvents btnBF As System.Windows.Forms.Button
    Friend WithEvents txtPATH As System.Windows.Forms.TextBox
    Friend WithEvents lblSF As System.Windows.Forms.Label
    Friend WithEvents Panel2 As System.Windows.Forms.Panel
    Friend WithEvents btnDELETE As System.Windows.Forms.Button
    Friend WithEvents btnMOVE As System.Windows.Forms.Button
    Friend WithEvents lnkABOUT As System.Windows.Forms.LinkLabel
    Friend WithEvents lnkiText As System.Windows.Forms.LinkLabel

End Class
