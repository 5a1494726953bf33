<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class ObvaZo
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
        Me.components = New System.ComponentModel.Container
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(ObvaZo))
        Me.PrgFrissítés = New System.Windows.Forms.ProgressBar
        Me.Timer1 = New System.Windows.Forms.Timer(Me.components)
        Me.OpenFileDialog1 = New System.Windows.Forms.OpenFileDialog
        Me.LabNév1 = New System.Windows.Forms.Label
        Me.LabNév = New System.Windows.Forms.Label
        Me.ButMegnyitás = New System.Windows.Forms.Button
        Me.sptSorosPort = New System.IO.Ports.SerialPort(Me.components)
        Me.LabRégi = New System.Windows.Forms.Label
        Me.LabRéginév = New System.Windows.Forms.Label
        Me.butTovább = New System.Windows.Forms.Button
        Me.butKilépés = New System.Windows.Forms.Button
        Me.SuspendLayout()
        '
        'PrgFrissítés
        '
        Me.PrgFrissítés.Location = New System.Drawing.Point(30, 154)
        Me.PrgFrissítés.Name = "PrgFrissítés"
        Me.PrgFrissítés.Size = New System.Drawing.Size(232, 15)
        Me.PrgFrissítés.TabIndex = 20
        Me.PrgFrissítés.Visible = False
        '
        'OpenFileDialog1
        '
        Me.OpenFileDialog1.FileName = "OpenFileDialog1"
        '
        'LabNév1
        '
        Me.LabNév1.BackColor = System.Drawing.Color.PaleGreen
        Me.LabNév1.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.LabNév1.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(238, Byte))
        Me.LabNév1.Location = New System.Drawing.Point(30, 67)
        Me.LabNév1.Name = "LabNév1"
        Me.LabNév1.Size = New System.Drawing.Size(232, 23)
        Me.LabNév1.TabIndex = 16
        Me.LabNév1.Text = "Label1"
        Me.LabNév1.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.LabNév1.Visible = False
        '
        'LabNév
        '
        Me.LabNév.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.LabNév.Location = New System.Drawing.Point(91, 43)
        Me.LabNév.Name = "LabNév"
        Me.LabNév.Size = New System.Drawing.Size(108, 24)
        Me.LabNév.TabIndex = 15
        Me.LabNév.Text = "Új Firmware:"
        Me.LabNév.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.LabNév.Visible = False
        '
        'ButMegnyitás
        '
        Me.ButMegnyitás.BackColor = System.Drawing.Color.FromArgb(CType(CType(128, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(128, Byte), Integer))
        Me.ButMegnyitás.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.ButMegnyitás.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(238, Byte))
        Me.ButMegnyitás.Location = New System.Drawing.Point(30, 12)
        Me.ButMegnyitás.Name = "ButMegnyitás"
        Me.ButMegnyitás.Size = New System.Drawing.Size(232, 28)
        Me.ButMegnyitás.TabIndex = 14
        Me.ButMegnyitás.Text = "Firmware kiválasztása"
        Me.ButMegnyitás.UseVisualStyleBackColor = False
        '
        'sptSorosPort
        '
        Me.sptSorosPort.BaudRate = 19200
        '
        'LabRégi
        '
        Me.LabRégi.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.LabRégi.Location = New System.Drawing.Point(91, 100)
        Me.LabRégi.Name = "LabRégi"
        Me.LabRégi.Size = New System.Drawing.Size(108, 21)
        Me.LabRégi.TabIndex = 21
        Me.LabRégi.Text = "Régi Firmware:"
        Me.LabRégi.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.LabRégi.Visible = False
        '
        'LabRéginév
        '
        Me.LabRéginév.BackColor = System.Drawing.Color.Silver
        Me.LabRéginév.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.LabRéginév.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(238, Byte))
        Me.LabRéginév.Location = New System.Drawing.Point(30, 121)
        Me.LabRéginév.Name = "LabRéginév"
        Me.LabRéginév.Size = New System.Drawing.Size(232, 23)
        Me.LabRéginév.TabIndex = 23
        Me.LabRéginév.Text = "?"
        Me.LabRéginév.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.LabRéginév.Visible = False
        '
        'butTovább
        '
        Me.butTovább.BackColor = System.Drawing.Color.Lime
        Me.butTovább.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(238, Byte))
        Me.butTovább.Location = New System.Drawing.Point(30, 175)
        Me.butTovább.Name = "butTovább"
        Me.butTovább.Size = New System.Drawing.Size(106, 28)
        Me.butTovább.TabIndex = 24
        Me.butTovább.Text = "Frissítés"
        Me.butTovább.UseVisualStyleBackColor = False
        Me.butTovább.Visible = False
        '
        'butKilépés
        '
        Me.butKilépés.BackColor = System.Drawing.Color.Cyan
        Me.butKilépés.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(238, Byte))
        Me.butKilépés.Location = New System.Drawing.Point(155, 175)
        Me.butKilépés.Name = "butKilépés"
        Me.butKilépés.Size = New System.Drawing.Size(107, 28)
        Me.butKilépés.TabIndex = 25
        Me.butKilépés.Text = "Kilépés"
        Me.butKilépés.UseVisualStyleBackColor = False
        Me.butKilépés.Visible = False
        '
        'ObvaZo
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.Color.Yellow
        Me.ClientSize = New System.Drawing.Size(292, 215)
        Me.Controls.Add(Me.butKilépés)
        Me.Controls.Add(Me.butTovább)
        Me.Controls.Add(Me.LabRéginév)
        Me.Controls.Add(Me.LabRégi)
        Me.Controls.Add(Me.PrgFrissítés)
        Me.Controls.Add(Me.LabNév1)
        Me.Controls.Add(Me.LabNév)
        Me.Controls.Add(Me.ButMegnyitás)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MaximizeBox = False
        Me.Name = "ObvaZo"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "DraviNix Flash v2.0"
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents PrgFrissítés As System.Windows.Forms.ProgressBar
    Friend WithEvents Timer1 As System.Windows.Forms.Timer
    Friend WithEvents OpenFileDialog1 As System.Windows.Forms.OpenFileDialog

    Friend WithEvents LabNév1 As System.Windows.Forms.Label
    Friend WithEvents LabNév As System.Windows.Forms.Label
    Friend WithEvents ButMegnyitás As System.Windows.Forms.Button
    Friend WithEvents sptSorosPort As System.IO.Ports.SerialPort
    Friend WithEvents LabRégi As System.Windows.Forms.Label
    Friend WithEvents LabRéginév As System.Windows.Forms.Label
    Friend WithEvents butTovább As System.Windows.Forms.Button
    Friend WithEvents butKilépés As System.Windows.Forms.Button
End Class
