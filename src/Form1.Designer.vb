<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class Form1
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
        Me.weather_lb = New System.Windows.Forms.Label()
        Me.weather_tb = New System.Windows.Forms.TextBox()
        Me.weather_bt = New System.Windows.Forms.Button()
        Me.station_lb = New System.Windows.Forms.Label()
        Me.station_tb = New System.Windows.Forms.TextBox()
        Me.station_bt = New System.Windows.Forms.Button()
        Me.name_lb = New System.Windows.Forms.Label()
        Me.name_tb = New System.Windows.Forms.TextBox()
        Me.date_format_us_cb = New System.Windows.Forms.CheckBox()
        Me.run_bt = New System.Windows.Forms.Button()
        Me.status_lb = New System.Windows.Forms.Label()
        Me.OpenFileDialog1 = New System.Windows.Forms.OpenFileDialog()
        Me.SuspendLayout()
        '
        'weather_lb
        '
        Me.weather_lb.AutoSize = True
        Me.weather_lb.Location = New System.Drawing.Point(12, 15)
        Me.weather_lb.Name = "weather_lb"
        Me.weather_lb.Size = New System.Drawing.Size(72, 13)
        Me.weather_lb.TabIndex = 0
        Me.weather_lb.Text = "Weather file"
        '
        'weather_tb
        '
        Me.weather_tb.Location = New System.Drawing.Point(110, 12)
        Me.weather_tb.Name = "weather_tb"
        Me.weather_tb.Size = New System.Drawing.Size(300, 20)
        Me.weather_tb.TabIndex = 1
        '
        'weather_bt
        '
        Me.weather_bt.Location = New System.Drawing.Point(416, 10)
        Me.weather_bt.Name = "weather_bt"
        Me.weather_bt.Size = New System.Drawing.Size(30, 23)
        Me.weather_bt.TabIndex = 2
        Me.weather_bt.Text = "..."
        Me.weather_bt.UseVisualStyleBackColor = True
        '
        'station_lb
        '
        Me.station_lb.AutoSize = True
        Me.station_lb.Location = New System.Drawing.Point(12, 44)
        Me.station_lb.Name = "station_lb"
        Me.station_lb.Size = New System.Drawing.Size(64, 13)
        Me.station_lb.TabIndex = 3
        Me.station_lb.Text = "Station file"
        '
        'station_tb
        '
        Me.station_tb.Location = New System.Drawing.Point(110, 41)
        Me.station_tb.Name = "station_tb"
        Me.station_tb.Size = New System.Drawing.Size(300, 20)
        Me.station_tb.TabIndex = 4
        '
        'station_bt
        '
        Me.station_bt.Location = New System.Drawing.Point(416, 39)
        Me.station_bt.Name = "station_bt"
        Me.station_bt.Size = New System.Drawing.Size(30, 23)
        Me.station_bt.TabIndex = 5
        Me.station_bt.Text = "..."
        Me.station_bt.UseVisualStyleBackColor = True
        '
        'name_lb
        '
        Me.name_lb.AutoSize = True
        Me.name_lb.Location = New System.Drawing.Point(12, 73)
        Me.name_lb.Name = "name_lb"
        Me.name_lb.Size = New System.Drawing.Size(74, 13)
        Me.name_lb.TabIndex = 6
        Me.name_lb.Text = "Station name"
        '
        'name_tb
        '
        Me.name_tb.Location = New System.Drawing.Point(110, 70)
        Me.name_tb.Name = "name_tb"
        Me.name_tb.Size = New System.Drawing.Size(150, 20)
        Me.name_tb.TabIndex = 7
        '
        'date_format_us_cb
        '
        Me.date_format_us_cb.AutoSize = True
        Me.date_format_us_cb.Location = New System.Drawing.Point(110, 99)
        Me.date_format_us_cb.Name = "date_format_us_cb"
        Me.date_format_us_cb.Size = New System.Drawing.Size(180, 17)
        Me.date_format_us_cb.TabIndex = 8
        Me.date_format_us_cb.Text = "US dates (MM/dd/yyyy)"
        Me.date_format_us_cb.UseVisualStyleBackColor = True
        '
        'run_bt
        '
        Me.run_bt.Location = New System.Drawing.Point(110, 126)
        Me.run_bt.Name = "run_bt"
        Me.run_bt.Size = New System.Drawing.Size(75, 23)
        Me.run_bt.TabIndex = 9
        Me.run_bt.Text = "Run"
        Me.run_bt.UseVisualStyleBackColor = True
        '
        'status_lb
        '
        Me.status_lb.AutoSize = True
        Me.status_lb.Location = New System.Drawing.Point(12, 160)
        Me.status_lb.Name = "status_lb"
        Me.status_lb.Size = New System.Drawing.Size(0, 13)
        Me.status_lb.TabIndex = 10
        '
        'Form1
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(460, 185)
        Me.Controls.Add(Me.weather_lb)
        Me.Controls.Add(Me.weather_tb)
        Me.Controls.Add(Me.weather_bt)
        Me.Controls.Add(Me.station_lb)
        Me.Controls.Add(Me.station_tb)
        Me.Controls.Add(Me.station_bt)
        Me.Controls.Add(Me.name_lb)
        Me.Controls.Add(Me.name_tb)
        Me.Controls.Add(Me.date_format_us_cb)
        Me.Controls.Add(Me.run_bt)
        Me.Controls.Add(Me.status_lb)
        Me.Name = "Form1"
        Me.Text = "Weather station analysis"
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

    Friend WithEvents weather_lb As System.Windows.Forms.Label
    Friend WithEvents weather_tb As System.Windows.Forms.TextBox
    Friend WithEvents weather_bt As System.Windows.Forms.Button
    Friend WithEvents station_lb As System.Windows.Forms.Label
    Friend WithEvents station_tb As System.Windows.Forms.TextBox
    Friend WithEvents station_bt As System.Windows.Forms.Button
    Friend WithEvents name_lb As System.Windows.Forms.Label
    Friend WithEvents name_tb As System.Windows.Forms.TextBox
    Friend WithEvents date_format_us_cb As System.Windows.Forms.CheckBox
    Friend WithEvents run_bt As System.Windows.Forms.Button
    Friend WithEvents status_lb As System.Windows.Forms.Label
    Friend WithEvents OpenFileDialog1 As System.Windows.Forms.OpenFileDialog

End Class
