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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmMain))
        Me.btn_start_update = New System.Windows.Forms.Button()
        Me.txt_install_msg = New System.Windows.Forms.Label()
        Me.txt_files_copied = New System.Windows.Forms.Label()
        Me.ListBox1 = New System.Windows.Forms.ListBox()
        Me.SuspendLayout()
        '
        'btn_start_update
        '
        Me.btn_start_update.BackColor = System.Drawing.Color.Transparent
        Me.btn_start_update.Location = New System.Drawing.Point(12, 264)
        Me.btn_start_update.Name = "btn_start_update"
        Me.btn_start_update.Size = New System.Drawing.Size(268, 39)
        Me.btn_start_update.TabIndex = 0
        Me.btn_start_update.Text = "INSTALL "
        Me.btn_start_update.UseVisualStyleBackColor = False
        '
        'txt_install_msg
        '
        Me.txt_install_msg.BackColor = System.Drawing.Color.Transparent
        Me.txt_install_msg.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txt_install_msg.Location = New System.Drawing.Point(12, 9)
        Me.txt_install_msg.Name = "txt_install_msg"
        Me.txt_install_msg.Size = New System.Drawing.Size(268, 22)
        Me.txt_install_msg.TabIndex = 2
        Me.txt_install_msg.Text = "txt_install_msg"
        Me.txt_install_msg.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'txt_files_copied
        '
        Me.txt_files_copied.BackColor = System.Drawing.Color.Transparent
        Me.txt_files_copied.Location = New System.Drawing.Point(9, 31)
        Me.txt_files_copied.Name = "txt_files_copied"
        Me.txt_files_copied.Size = New System.Drawing.Size(268, 24)
        Me.txt_files_copied.TabIndex = 3
        Me.txt_files_copied.Text = "txt_files_copied"
        Me.txt_files_copied.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'ListBox1
        '
        Me.ListBox1.FormattingEnabled = True
        Me.ListBox1.Location = New System.Drawing.Point(12, 58)
        Me.ListBox1.Name = "ListBox1"
        Me.ListBox1.ScrollAlwaysVisible = True
        Me.ListBox1.Size = New System.Drawing.Size(268, 199)
        Me.ListBox1.TabIndex = 4
        '
        'frmMain
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackgroundImage = CType(resources.GetObject("$this.BackgroundImage"), System.Drawing.Image)
        Me.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Stretch
        Me.ClientSize = New System.Drawing.Size(292, 315)
        Me.Controls.Add(Me.ListBox1)
        Me.Controls.Add(Me.txt_files_copied)
        Me.Controls.Add(Me.txt_install_msg)
        Me.Controls.Add(Me.btn_start_update)
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.MinimumSize = New System.Drawing.Size(300, 145)
        Me.Name = "frmMain"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "TarotSG-2014 Updater"
        Me.TopMost = True
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents btn_start_update As System.Windows.Forms.Button
    Friend WithEvents txt_install_msg As System.Windows.Forms.Label
    Friend WithEvents txt_files_copied As System.Windows.Forms.Label
    Friend WithEvents ListBox1 As System.Windows.Forms.ListBox

End Class
