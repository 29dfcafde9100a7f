<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()>
Partial Class frmDialogue
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()>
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
    <System.Diagnostics.DebuggerStepThrough()>
    Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmDialogue))
        Me.btnDialogue_okay_button = New System.Windows.Forms.Button()
        Me.btnDialogue_cancel_button = New System.Windows.Forms.Button()
        Me.txtDialogue_response = New System.Windows.Forms.TextBox()
        Me.cboDialogue_response = New System.Windows.Forms.ComboBox()
        Me.txtResponse = New System.Windows.Forms.TextBox()
        Me.PictureBox1 = New System.Windows.Forms.PictureBox()
        Me.lblPrompt = New System.Windows.Forms.Label()
        Me.OpenFileDialogue1 = New System.Windows.Forms.OpenFileDialog()
        Me.GroupBox1 = New System.Windows.Forms.GroupBox()
        CType(Me.PictureBox1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.GroupBox1.SuspendLayout()
        Me.SuspendLayout()
        '
        'btnDialogue_okay_button
        '
        Me.btnDialogue_okay_button.Cursor = System.Windows.Forms.Cursors.Arrow
        Me.btnDialogue_okay_button.Font = New System.Drawing.Font("Verdana", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnDialogue_okay_button.Location = New System.Drawing.Point(7, 181)
        Me.btnDialogue_okay_button.Margin = New System.Windows.Forms.Padding(4)
        Me.btnDialogue_okay_button.Name = "btnDialogue_okay_button"
        Me.btnDialogue_okay_button.Size = New System.Drawing.Size(88, 26)
        Me.btnDialogue_okay_button.TabIndex = 0
        Me.btnDialogue_okay_button.Text = "&Okay"
        '
        'btnDialogue_cancel_button
        '
        Me.btnDialogue_cancel_button.Cursor = System.Windows.Forms.Cursors.Arrow
        Me.btnDialogue_cancel_button.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.btnDialogue_cancel_button.Font = New System.Drawing.Font("Verdana", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnDialogue_cancel_button.Location = New System.Drawing.Point(103, 181)
        Me.btnDialogue_cancel_button.Margin = New System.Windows.Forms.Padding(4)
        Me.btnDialogue_cancel_button.Name = "btnDialogue_cancel_button"
        Me.btnDialogue_cancel_button.Size = New System.Drawing.Size(88, 26)
        Me.btnDialogue_cancel_button.TabIndex = 1
        Me.btnDialogue_cancel_button.Text = "&Cancel"
        '
        'txtDialogue_response
        '
        Me.txtDialogue_response.AcceptsTab = True
        Me.txtDialogue_response.AllowDrop = True
        Me.txtDialogue_response.BackColor = System.Drawing.SystemColors.Window
        Me.txtDialogue_response.Location = New System.Drawing.Point(7, 124)
        Me.txtDialogue_response.Name = "txtDialogue_response"
        Me.txtDialogue_response.Size = New System.Drawing.Size(428, 22)
        Me.txtDialogue_response.TabIndex = 1
        Me.txtDialogue_response.Text = "txtDialogue_response"
        '
        'cboDialogue_response
        '
        Me.cboDialogue_response.BackColor = System.Drawing.SystemColors.Window
        Me.cboDialogue_response.FlatStyle = System.Windows.Forms.FlatStyle.Popup
        Me.cboDialogue_response.FormattingEnabled = True
        Me.cboDialogue_response.Location = New System.Drawing.Point(7, 152)
        Me.cboDialogue_response.Name = "cboDialogue_response"
        Me.cboDialogue_response.Size = New System.Drawing.Size(428, 22)
        Me.cboDialogue_response.TabIndex = 2
        '
        'txtResponse
        '
        Me.txtResponse.AcceptsTab = True
        Me.txtResponse.AllowDrop = True
        Me.txtResponse.Location = New System.Drawing.Point(12, 81)
        Me.txtResponse.Multiline = True
        Me.txtResponse.Name = "txtResponse"
        Me.txtResponse.Size = New System.Drawing.Size(318, 63)
        Me.txtResponse.TabIndex = 1
        '
        'PictureBox1
        '
        Me.PictureBox1.BackColor = System.Drawing.SystemColors.Control
        Me.PictureBox1.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Zoom
        Me.PictureBox1.Image = CType(resources.GetObject("PictureBox1.Image"), System.Drawing.Image)
        Me.PictureBox1.Location = New System.Drawing.Point(7, 18)
        Me.PictureBox1.Name = "PictureBox1"
        Me.PictureBox1.Size = New System.Drawing.Size(100, 100)
        Me.PictureBox1.TabIndex = 13
        Me.PictureBox1.TabStop = False
        '
        'lblPrompt
        '
        Me.lblPrompt.AutoEllipsis = True
        Me.lblPrompt.BackColor = System.Drawing.SystemColors.Control
        Me.lblPrompt.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.lblPrompt.Location = New System.Drawing.Point(113, 18)
        Me.lblPrompt.Name = "lblPrompt"
        Me.lblPrompt.Size = New System.Drawing.Size(322, 100)
        Me.lblPrompt.TabIndex = 14
        Me.lblPrompt.Text = "lblPrompt"
        '
        'OpenFileDialogue1
        '
        Me.OpenFileDialogue1.FileName = "OpenFileDialogue1"
        '
        'GroupBox1
        '
        Me.GroupBox1.BackColor = System.Drawing.SystemColors.Control
        Me.GroupBox1.Controls.Add(Me.btnDialogue_okay_button)
        Me.GroupBox1.Controls.Add(Me.PictureBox1)
        Me.GroupBox1.Controls.Add(Me.btnDialogue_cancel_button)
        Me.GroupBox1.Controls.Add(Me.lblPrompt)
        Me.GroupBox1.Controls.Add(Me.txtDialogue_response)
        Me.GroupBox1.Controls.Add(Me.cboDialogue_response)
        Me.GroupBox1.Location = New System.Drawing.Point(3, 3)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(444, 212)
        Me.GroupBox1.TabIndex = 15
        Me.GroupBox1.TabStop = False
        '
        'frmDialogue
        '
        Me.AcceptButton = Me.btnDialogue_okay_button
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.None
        Me.BackColor = System.Drawing.Color.DarkRed
        Me.CancelButton = Me.btnDialogue_cancel_button
        Me.ClientSize = New System.Drawing.Size(450, 218)
        Me.ControlBox = False
        Me.Controls.Add(Me.GroupBox1)
        Me.Font = New System.Drawing.Font("Verdana", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.None
        Me.KeyPreview = True
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmDialogue"
        Me.ShowIcon = False
        Me.ShowInTaskbar = False
        Me.SizeGripStyle = System.Windows.Forms.SizeGripStyle.Hide
        Me.StartPosition = System.Windows.Forms.FormStartPosition.Manual
        Me.Text = "frmDialogue"
        CType(Me.PictureBox1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.GroupBox1.ResumeLayout(False)
        Me.GroupBox1.PerformLayout()
        Me.ResumeLayout(False)

    End Sub

    Friend WithEvents btnDialogue_okay_button As System.Windows.Forms.Button
    Friend WithEvents btnDialogue_cancel_button As System.Windows.Forms.Button
    Friend WithEvents txtDialogue_response As System.Windows.Forms.TextBox
    Friend WithEvents cboDialogue_response As System.Windows.Forms.ComboBox
    Friend WithEvents txtResponse As System.Windows.Forms.TextBox
    Friend WithEvents PictureBox1 As PictureBox
    Friend WithEvents lblPrompt As Label
    Friend WithEvents OpenFileDialogue1 As OpenFileDialog
    Friend WithEvents GroupBox1 As GroupBox
End Class
