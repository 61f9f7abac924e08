<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class F_Main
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
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(F_Main))
        Me.PictureBox1 = New System.Windows.Forms.PictureBox()
        Me.F_Einstellungen = New System.Windows.Forms.GroupBox()
        Me.C_EEPROM = New System.Windows.Forms.CheckBox()
        Me.C_Open = New System.Windows.Forms.Button()
        Me.C_Start = New System.Windows.Forms.Button()
        Me.C_Datei = New System.Windows.Forms.Button()
        Me.L_Hexfile = New System.Windows.Forms.Label()
        Me.T_Hexfile = New System.Windows.Forms.TextBox()
        Me.C_Baudrate = New System.Windows.Forms.ComboBox()
        Me.C_Comport = New System.Windows.Forms.ComboBox()
        Me.L_Baudrate = New System.Windows.Forms.Label()
        Me.L_COMport = New System.Windows.Forms.Label()
        Me.F_Status = New System.Windows.Forms.GroupBox()
        Me.P_Progress = New System.Windows.Forms.ProgressBar()
        Me.T_Status = New System.Windows.Forms.TextBox()
        Me.SerialPort1 = New System.IO.Ports.SerialPort(Me.components)
        Me.OpenFileDialog1 = New System.Windows.Forms.OpenFileDialog()
        Me.StatusStrip1 = New System.Windows.Forms.StatusStrip()
        Me.L_Status = New System.Windows.Forms.ToolStripStatusLabel()
        Me.L_Info = New System.Windows.Forms.Label()
        CType(Me.PictureBox1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.F_Einstellungen.SuspendLayout()
        Me.F_Status.SuspendLayout()
        Me.StatusStrip1.SuspendLayout()
        Me.SuspendLayout()
        '
        'PictureBox1
        '
        Me.PictureBox1.Image = CType(resources.GetObject("PictureBox1.Image"), System.Drawing.Image)
        Me.PictureBox1.Location = New System.Drawing.Point(2, 3)
        Me.PictureBox1.Name = "PictureBox1"
        Me.PictureBox1.Size = New System.Drawing.Size(643, 55)
        Me.PictureBox1.SizeMode = System.Windows.Forms.PictureBoxSizeMode.AutoSize
        Me.PictureBox1.TabIndex = 0
        Me.PictureBox1.TabStop = False
        '
        'F_Einstellungen
        '
        Me.F_Einstellungen.Controls.Add(Me.C_EEPROM)
        Me.F_Einstellungen.Controls.Add(Me.C_Open)
        Me.F_Einstellungen.Controls.Add(Me.C_Start)
        Me.F_Einstellungen.Controls.Add(Me.C_Datei)
        Me.F_Einstellungen.Controls.Add(Me.L_Hexfile)
        Me.F_Einstellungen.Controls.Add(Me.T_Hexfile)
        Me.F_Einstellungen.Controls.Add(Me.C_Baudrate)
        Me.F_Einstellungen.Controls.Add(Me.C_Comport)
        Me.F_Einstellungen.Controls.Add(Me.L_Baudrate)
        Me.F_Einstellungen.Controls.Add(Me.L_COMport)
        Me.F_Einstellungen.Location = New System.Drawing.Point(2, 101)
        Me.F_Einstellungen.Name = "F_Einstellungen"
        Me.F_Einstellungen.Size = New System.Drawing.Size(639, 187)
        Me.F_Einstellungen.TabIndex = 1
        Me.F_Einstellungen.TabStop = False
        '
        'C_EEPROM
        '
        Me.C_EEPROM.AutoSize = True
        Me.C_EEPROM.Checked = True
        Me.C_EEPROM.CheckState = System.Windows.Forms.CheckState.Checked
        Me.C_EEPROM.Location = New System.Drawing.Point(527, 159)
        Me.C_EEPROM.Name = "C_EEPROM"
        Me.C_EEPROM.Size = New System.Drawing.Size(102, 17)
        Me.C_EEPROM.TabIndex = 11
        Me.C_EEPROM.Text = "Erase EEPROM"
        Me.C_EEPROM.UseVisualStyleBackColor = True
        '
        'C_Open
        '
        Me.C_Open.Image = CType(resources.GetObject("C_Open.Image"), System.Drawing.Image)
        Me.C_Open.ImageAlign = System.Drawing.ContentAlignment.TopCenter
        Me.C_Open.Location = New System.Drawing.Point(530, 19)
        Me.C_Open.Name = "C_Open"
        Me.C_Open.Size = New System.Drawing.Size(100, 37)
        Me.C_Open.TabIndex = 10
        Me.C_Open.Text = "Open Port"
        Me.C_Open.TextAlign = System.Drawing.ContentAlignment.BottomCenter
        Me.C_Open.UseVisualStyleBackColor = True
        '
        'C_Start
        '
        Me.C_Start.Enabled = False
        Me.C_Start.Image = CType(resources.GetObject("C_Start.Image"), System.Drawing.Image)
        Me.C_Start.ImageAlign = System.Drawing.ContentAlignment.TopCenter
        Me.C_Start.Location = New System.Drawing.Point(530, 62)
        Me.C_Start.Name = "C_Start"
        Me.C_Start.Size = New System.Drawing.Size(100, 37)
        Me.C_Start.TabIndex = 8
        Me.C_Start.Text = "Start"
        Me.C_Start.TextAlign = System.Drawing.ContentAlignment.BottomCenter
        Me.C_Start.UseVisualStyleBackColor = True
        '
        'C_Datei
        '
        Me.C_Datei.Location = New System.Drawing.Point(358, 35)
        Me.C_Datei.Name = "C_Datei"
        Me.C_Datei.Size = New System.Drawing.Size(36, 20)
        Me.C_Datei.TabIndex = 6
        Me.C_Datei.Text = "..."
        Me.C_Datei.UseVisualStyleBackColor = True
        '
        'L_Hexfile
        '
        Me.L_Hexfile.AutoSize = True
        Me.L_Hexfile.Location = New System.Drawing.Point(13, 19)
        Me.L_Hexfile.Name = "L_Hexfile"
        Me.L_Hexfile.Size = New System.Drawing.Size(45, 13)
        Me.L_Hexfile.TabIndex = 5
        Me.L_Hexfile.Text = "Hex File"
        '
        'T_Hexfile
        '
        Me.T_Hexfile.BackColor = System.Drawing.SystemColors.Window
        Me.T_Hexfile.Location = New System.Drawing.Point(16, 35)
        Me.T_Hexfile.Name = "T_Hexfile"
        Me.T_Hexfile.ReadOnly = True
        Me.T_Hexfile.Size = New System.Drawing.Size(336, 20)
        Me.T_Hexfile.TabIndex = 4
        '
        'C_Baudrate
        '
        Me.C_Baudrate.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.C_Baudrate.Enabled = False
        Me.C_Baudrate.FormattingEnabled = True
        Me.C_Baudrate.Items.AddRange(New Object() {"1200", "2400", "9600", "19200", "38400", "115200"})
        Me.C_Baudrate.Location = New System.Drawing.Point(16, 149)
        Me.C_Baudrate.Name = "C_Baudrate"
        Me.C_Baudrate.Size = New System.Drawing.Size(124, 21)
        Me.C_Baudrate.TabIndex = 3
        '
        'C_Comport
        '
        Me.C_Comport.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.C_Comport.FormattingEnabled = True
        Me.C_Comport.Location = New System.Drawing.Point(16, 106)
        Me.C_Comport.Name = "C_Comport"
        Me.C_Comport.Size = New System.Drawing.Size(124, 21)
        Me.C_Comport.TabIndex = 2
        '
        'L_Baudrate
        '
        Me.L_Baudrate.AutoSize = True
        Me.L_Baudrate.Location = New System.Drawing.Point(13, 133)
        Me.L_Baudrate.Name = "L_Baudrate"
        Me.L_Baudrate.Size = New System.Drawing.Size(50, 13)
        Me.L_Baudrate.TabIndex = 1
        Me.L_Baudrate.Text = "Baudrate"
        '
        'L_COMport
        '
        Me.L_COMport.AutoSize = True
        Me.L_COMport.Location = New System.Drawing.Point(13, 90)
        Me.L_COMport.Name = "L_COMport"
        Me.L_COMport.Size = New System.Drawing.Size(55, 13)
        Me.L_COMport.TabIndex = 0
        Me.L_COMport.Text = "Serial Port"
        '
        'F_Status
        '
        Me.F_Status.Controls.Add(Me.P_Progress)
        Me.F_Status.Controls.Add(Me.T_Status)
        Me.F_Status.Location = New System.Drawing.Point(2, 294)
        Me.F_Status.Name = "F_Status"
        Me.F_Status.Size = New System.Drawing.Size(639, 193)
        Me.F_Status.TabIndex = 2
        Me.F_Status.TabStop = False
        Me.F_Status.Text = "Status"
        '
        'P_Progress
        '
        Me.P_Progress.Location = New System.Drawing.Point(8, 156)
        Me.P_Progress.Name = "P_Progress"
        Me.P_Progress.Size = New System.Drawing.Size(621, 26)
        Me.P_Progress.TabIndex = 6
        '
        'T_Status
        '
        Me.T_Status.BackColor = System.Drawing.SystemColors.Window
        Me.T_Status.Location = New System.Drawing.Point(6, 17)
        Me.T_Status.Multiline = True
        Me.T_Status.Name = "T_Status"
        Me.T_Status.ReadOnly = True
        Me.T_Status.ScrollBars = System.Windows.Forms.ScrollBars.Both
        Me.T_Status.Size = New System.Drawing.Size(623, 130)
        Me.T_Status.TabIndex = 5
        '
        'OpenFileDialog1
        '
        Me.OpenFileDialog1.FileName = "OpenFileDialog1"
        '
        'StatusStrip1
        '
        Me.StatusStrip1.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.L_Status})
        Me.StatusStrip1.Location = New System.Drawing.Point(0, 495)
        Me.StatusStrip1.Name = "StatusStrip1"
        Me.StatusStrip1.Size = New System.Drawing.Size(647, 22)
        Me.StatusStrip1.TabIndex = 3
        Me.StatusStrip1.Text = "StatusStrip1"
        '
        'L_Status
        '
        Me.L_Status.Name = "L_Status"
        Me.L_Status.Size = New System.Drawing.Size(79, 17)
        Me.L_Status.Text = "Disconnected"
        '
        'L_Info
        '
        Me.L_Info.AutoSize = True
        Me.L_Info.Font = New System.Drawing.Font("Microsoft Sans Serif", 21.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.L_Info.Location = New System.Drawing.Point(4, 68)
        Me.L_Info.Name = "L_Info"
        Me.L_Info.Size = New System.Drawing.Size(425, 33)
        Me.L_Info.TabIndex = 4
        Me.L_Info.Text = "JalmeNo V.1.XX"
        '
        'F_Main
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(647, 517)
        Me.Controls.Add(Me.L_Info)
        Me.Controls.Add(Me.StatusStrip1)
        Me.Controls.Add(Me.F_Status)
        Me.Controls.Add(Me.F_Einstellungen)
        Me.Controls.Add(Me.PictureBox1)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MaximizeBox = False
        Me.Name = "F_Main"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Bootloader  www.torvanor.example"
        CType(Me.PictureBox1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.F_Einstellungen.ResumeLayout(False)
        Me.F_Einstellungen.PerformLayout()
        Me.F_Status.ResumeLayout(False)
        Me.F_Status.PerformLayout()
        Me.StatusStrip1.ResumeLayout(False)
        Me.StatusStrip1.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents PictureBox1 As System.Windows.Forms.PictureBox
    Friend WithEvents F_Einstellungen As System.Windows.Forms.GroupBox
    Friend WithEvents F_Status As System.Windows.Forms.GroupBox
    Friend WithEvents C_Baudrate As System.Windows.Forms.ComboBox
    Friend WithEvents C_Comport As System.Windows.Forms.ComboBox
    Friend WithEvents L_Baudrate As System.Windows.Forms.Label
    Friend WithEvents L_COMport As System.Windows.Forms.Label
    Friend WithEvents L_Hexfile As System.Windows.Forms.Label
    Friend WithEvents T_Hexfile As System.Windows.Forms.TextBox
    Friend WithEvents C_Datei As System.Windows.Forms.Button
    Friend WithEvents T_Status As System.Windows.Forms.TextBox
    Friend WithEvents C_Start As System.Windows.Forms.Button
    Friend WithEvents SerialPort1 As System.IO.Ports.SerialPort
    Friend WithEvents OpenFileDialog1 As System.Windows.Forms.OpenFileDialog
    Friend WithEvents C_Open As System.Windows.Forms.Button
    Friend WithEvents StatusStrip1 As System.Windows.Forms.StatusStrip
    Friend WithEvents L_Status As System.Windows.Forms.ToolStripStatusLabel
    Friend WithEvents L_Info As System.Windows.Forms.Label
    Friend WithEvents P_Progress As System.Windows.Forms.ProgressBar
    Friend WithEvents C_EEPROM As System.Windows.Forms.CheckBox

End Class
