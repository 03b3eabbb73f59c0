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
        Me.components = New System.ComponentModel.Container()
        Me.DataGridView1 = New System.Windows.Forms.DataGridView()
        Me.cmbcountry = New System.Windows.Forms.ComboBox()
        Me.cal_arrival = New System.Windows.Forms.DateTimePicker()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.cal_departure = New System.Windows.Forms.DateTimePicker()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.btnAddTrip = New System.Windows.Forms.Button()
        Me.BindingSource1 = New System.Windows.Forms.BindingSource(Me.components)
        Me.txtNotes = New System.Windows.Forms.RichTextBox()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.lblDays = New System.Windows.Forms.Label()
        Me.Label5 = New System.Windows.Forms.Label()
        Me.Label6 = New System.Windows.Forms.Label()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.lblCurrentUser = New System.Windows.Forms.Label()
        Me.btnListTrips = New System.Windows.Forms.Button()
        Me.btnUpdate = New System.Windows.Forms.Button()
        Me.btnDiscard = New System.Windows.Forms.Button()
        Me.btnDeleteTrip = New System.Windows.Forms.Button()
        Me.btn_daysabroad = New System.Windows.Forms.Button()
        Me.daysabroad_1year = New System.Windows.Forms.Button()
        Me.daysabroad_6months = New System.Windows.Forms.Button()
        Me.lbladded = New System.Windows.Forms.Label()
        Me.lbllastmodified = New System.Windows.Forms.Label()
        Me.pnl_actionbuttons = New System.Windows.Forms.Panel()
        Me.BtnListTrips6Months = New System.Windows.Forms.Button()
        Me.btnListTrips1Year = New System.Windows.Forms.Button()
        CType(Me.DataGridView1, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.BindingSource1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.pnl_actionbuttons.SuspendLayout()
        Me.SuspendLayout()
        '
        'DataGridView1
        '
        Me.DataGridView1.AllowUserToAddRows = False
        Me.DataGridView1.AllowUserToDeleteRows = False
        Me.DataGridView1.AllowUserToResizeRows = False
        Me.DataGridView1.AutoSizeColumnsMode = System.Windows.Forms.DataGridViewAutoSizeColumnsMode.AllCells
        Me.DataGridView1.AutoSizeRowsMode = System.Windows.Forms.DataGridViewAutoSizeRowsMode.AllCells
        Me.DataGridView1.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.DataGridView1.Location = New System.Drawing.Point(55, 56)
        Me.DataGridView1.Name = "DataGridView1"
        Me.DataGridView1.ReadOnly = True
        Me.DataGridView1.RowTemplate.Height = 25
        Me.DataGridView1.SelectionMode = System.Windows.Forms.DataGridViewSelectionMode.FullRowSelect
        Me.DataGridView1.Size = New System.Drawing.Size(471, 249)
        Me.DataGridView1.TabIndex = 0
        '
        'cmbcountry
        '
        Me.cmbcountry.AutoCompleteMode = System.Windows.Forms.AutoCompleteMode.Suggest
        Me.cmbcountry.Font = New System.Drawing.Font("Segoe UI", 18.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point)
        Me.cmbcountry.FormattingEnabled = True
        Me.cmbcountry.Location = New System.Drawing.Point(143, 471)
        Me.cmbcountry.Name = "cmbcountry"
        Me.cmbcountry.Size = New System.Drawing.Size(349, 40)
        Me.cmbcountry.TabIndex = 1
        '
        'cal_arrival
        '
        Me.cal_arrival.Font = New System.Drawing.Font("Segoe UI", 16.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point)
        Me.cal_arrival.Location = New System.Drawing.Point(143, 328)
        Me.cal_arrival.Name = "cal_arrival"
        Me.cal_arrival.Size = New System.Drawing.Size(349, 36)
        Me.cal_arrival.TabIndex = 3
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Font = New System.Drawing.Font("Segoe UI", 16.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point)
        Me.Label1.Location = New System.Drawing.Point(49, 334)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(88, 30)
        Me.Label1.TabIndex = 4
        Me.Label1.Text = "Arrival:"
        '
        'cal_departure
        '
        Me.cal_departure.Font = New System.Drawing.Font("Segoe UI", 16.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point)
        Me.cal_departure.Location = New System.Drawing.Point(143, 370)
        Me.cal_departure.Name = "cal_departure"
        Me.cal_departure.Size = New System.Drawing.Size(349, 36)
        Me.cal_departure.TabIndex = 5
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Font = New System.Drawing.Font("Segoe UI", 16.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point)
        Me.Label2.Location = New System.Drawing.Point(12, 376)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(126, 30)
        Me.Label2.TabIndex = 6
        Me.Label2.Text = "Departure:"
        '
        'btnAddTrip
        '
        Me.btnAddTrip.Font = New System.Drawing.Font("Segoe UI", 14.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point)
        Me.btnAddTrip.Location = New System.Drawing.Point(211, 638)
        Me.btnAddTrip.Name = "btnAddTrip"
        Me.btnAddTrip.Size = New System.Drawing.Size(231, 41)
        Me.btnAddTrip.TabIndex = 7
        Me.btnAddTrip.Text = "Add Trip"
        Me.btnAddTrip.UseVisualStyleBackColor = True
        '
        'txtNotes
        '
        Me.txtNotes.Font = New System.Drawing.Font("Segoe UI", 14.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point)
        Me.txtNotes.Location = New System.Drawing.Point(143, 527)
        Me.txtNotes.MaxLength = 500
        Me.txtNotes.Name = "txtNotes"
        Me.txtNotes.Size = New System.Drawing.Size(349, 92)
        Me.txtNotes.TabIndex = 8
        Me.txtNotes.Text = ""
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.Font = New System.Drawing.Font("Segoe UI", 16.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point)
        Me.Label3.Location = New System.Drawing.Point(34, 471)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(103, 30)
        Me.Label3.TabIndex = 9
        Me.Label3.Text = "Country:"
        '
        'lblDays
        '
        Me.lblDays.AutoSize = True
        Me.lblDays.Font = New System.Drawing.Font("Segoe UI", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point)
        Me.lblDays.Location = New System.Drawing.Point(464, 409)
        Me.lblDays.Name = "lblDays"
        Me.lblDays.Size = New System.Drawing.Size(28, 21)
        Me.lblDays.TabIndex = 10
        Me.lblDays.Text = "---"
        '
        'Label5
        '
        Me.Label5.AutoSize = True
        Me.Label5.Font = New System.Drawing.Font("Segoe UI", 16.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point)
        Me.Label5.Location = New System.Drawing.Point(67, 527)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(70, 30)
        Me.Label5.TabIndex = 11
        Me.Label5.Text = "Note:"
        '
        'Label6
        '
        Me.Label6.AutoSize = True
        Me.Label6.Font = New System.Drawing.Font("Segoe UI", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point)
        Me.Label6.Location = New System.Drawing.Point(407, 409)
        Me.Label6.Name = "Label6"
        Me.Label6.Size = New System.Drawing.Size(51, 21)
        Me.Label6.TabIndex = 12
        Me.Label6.Text = "Days:"
        '
        'Label4
        '
        Me.Label4.AutoSize = True
        Me.Label4.Location = New System.Drawing.Point(565, 56)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(91, 15)
        Me.Label4.TabIndex = 13
        Me.Label4.Text = "Registered User:"
        '
        'lblCurrentUser
        '
        Me.lblCurrentUser.AutoSize = True
        Me.lblCurrentUser.Font = New System.Drawing.Font("Segoe UI", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point)
        Me.lblCurrentUser.Location = New System.Drawing.Point(592, 71)
        Me.lblCurrentUser.Name = "lblCurrentUser"
        Me.lblCurrentUser.Size = New System.Drawing.Size(28, 21)
        Me.lblCurrentUser.TabIndex = 14
        Me.lblCurrentUser.Text = "---"
        '
        'btnListTrips
        '
        Me.btnListTrips.Location = New System.Drawing.Point(4, 3)
        Me.btnListTrips.Name = "btnListTrips"
        Me.btnListTrips.Size = New System.Drawing.Size(146, 27)
        Me.btnListTrips.TabIndex = 15
        Me.btnListTrips.Text = "List Trips"
        Me.btnListTrips.UseVisualStyleBackColor = True
        '
        'btnUpdate
        '
        Me.btnUpdate.Location = New System.Drawing.Point(585, 625)
        Me.btnUpdate.Name = "btnUpdate"
        Me.btnUpdate.Size = New System.Drawing.Size(146, 70)
        Me.btnUpdate.TabIndex = 16
        Me.btnUpdate.Text = "Update"
        Me.btnUpdate.UseVisualStyleBackColor = True
        Me.btnUpdate.Visible = False
        '
        'btnDiscard
        '
        Me.btnDiscard.Location = New System.Drawing.Point(585, 578)
        Me.btnDiscard.Name = "btnDiscard"
        Me.btnDiscard.Size = New System.Drawing.Size(146, 41)
        Me.btnDiscard.TabIndex = 17
        Me.btnDiscard.Text = "Discard Changes"
        Me.btnDiscard.UseVisualStyleBackColor = True
        Me.btnDiscard.Visible = False
        '
        'btnDeleteTrip
        '
        Me.btnDeleteTrip.BackColor = System.Drawing.Color.MistyRose
        Me.btnDeleteTrip.Location = New System.Drawing.Point(585, 545)
        Me.btnDeleteTrip.Name = "btnDeleteTrip"
        Me.btnDeleteTrip.Size = New System.Drawing.Size(146, 27)
        Me.btnDeleteTrip.TabIndex = 18
        Me.btnDeleteTrip.Text = "Delete Trip"
        Me.btnDeleteTrip.UseVisualStyleBackColor = False
        Me.btnDeleteTrip.Visible = False
        '
        'btn_daysabroad
        '
        Me.btn_daysabroad.Location = New System.Drawing.Point(4, 120)
        Me.btn_daysabroad.Name = "btn_daysabroad"
        Me.btn_daysabroad.Size = New System.Drawing.Size(146, 27)
        Me.btn_daysabroad.TabIndex = 19
        Me.btn_daysabroad.Text = "Days Abroad"
        Me.btn_daysabroad.UseVisualStyleBackColor = True
        '
        'daysabroad_1year
        '
        Me.daysabroad_1year.Location = New System.Drawing.Point(37, 153)
        Me.daysabroad_1year.Name = "daysabroad_1year"
        Me.daysabroad_1year.Size = New System.Drawing.Size(113, 27)
        Me.daysabroad_1year.TabIndex = 20
        Me.daysabroad_1year.Text = "Within 1 Year"
        Me.daysabroad_1year.UseVisualStyleBackColor = True
        '
        'daysabroad_6months
        '
        Me.daysabroad_6months.Location = New System.Drawing.Point(37, 186)
        Me.daysabroad_6months.Name = "daysabroad_6months"
        Me.daysabroad_6months.Size = New System.Drawing.Size(113, 27)
        Me.daysabroad_6months.TabIndex = 21
        Me.daysabroad_6months.Text = "Within 6 Months"
        Me.daysabroad_6months.UseVisualStyleBackColor = True
        '
        'lbladded
        '
        Me.lbladded.AutoSize = True
        Me.lbladded.Font = New System.Drawing.Font("Segoe UI", 10.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point)
        Me.lbladded.Location = New System.Drawing.Point(499, 456)
        Me.lbladded.Name = "lbladded"
        Me.lbladded.Size = New System.Drawing.Size(27, 19)
        Me.lbladded.TabIndex = 22
        Me.lbladded.Text = "---"
        Me.lbladded.Visible = False
        '
        'lbllastmodified
        '
        Me.lbllastmodified.AutoSize = True
        Me.lbllastmodified.Font = New System.Drawing.Font("Segoe UI", 10.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point)
        Me.lbllastmodified.Location = New System.Drawing.Point(499, 486)
        Me.lbllastmodified.Name = "lbllastmodified"
        Me.lbllastmodified.Size = New System.Drawing.Size(27, 19)
        Me.lbllastmodified.TabIndex = 23
        Me.lbllastmodified.Text = "---"
        Me.lbllastmodified.Visible = False
        '
        'pnl_actionbuttons
        '
        Me.pnl_actionbuttons.Controls.Add(Me.BtnListTrips6Months)
        Me.pnl_actionbuttons.Controls.Add(Me.btnListTrips1Year)
        Me.pnl_actionbuttons.Controls.Add(Me.btnListTrips)
        Me.pnl_actionbuttons.Controls.Add(Me.btn_daysabroad)
        Me.pnl_actionbuttons.Controls.Add(Me.daysabroad_1year)
        Me.pnl_actionbuttons.Controls.Add(Me.daysabroad_6months)
        Me.pnl_actionbuttons.Location = New System.Drawing.Point(545, 95)
        Me.pnl_actionbuttons.Name = "pnl_actionbuttons"
        Me.pnl_actionbuttons.Size = New System.Drawing.Size(161, 254)
        Me.pnl_actionbuttons.TabIndex = 24
        '
        'BtnListTrips6Months
        '
        Me.BtnListTrips6Months.Location = New System.Drawing.Point(40, 69)
        Me.BtnListTrips6Months.Name = "BtnListTrips6Months"
        Me.BtnListTrips6Months.Size = New System.Drawing.Size(110, 27)
        Me.BtnListTrips6Months.TabIndex = 23
        Me.BtnListTrips6Months.Text = "Within 6 Months"
        Me.BtnListTrips6Months.UseVisualStyleBackColor = True
        '
        'btnListTrips1Year
        '
        Me.btnListTrips1Year.Location = New System.Drawing.Point(40, 36)
        Me.btnListTrips1Year.Name = "btnListTrips1Year"
        Me.btnListTrips1Year.Size = New System.Drawing.Size(110, 27)
        Me.btnListTrips1Year.TabIndex = 22
        Me.btnListTrips1Year.Text = "Within 1 Year"
        Me.btnListTrips1Year.UseVisualStyleBackColor = True
        '
        'Form1
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(7.0!, 15.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(743, 707)
        Me.Controls.Add(Me.pnl_actionbuttons)
        Me.Controls.Add(Me.lbllastmodified)
        Me.Controls.Add(Me.lbladded)
        Me.Controls.Add(Me.btnDeleteTrip)
        Me.Controls.Add(Me.btnDiscard)
        Me.Controls.Add(Me.btnUpdate)
        Me.Controls.Add(Me.lblCurrentUser)
        Me.Controls.Add(Me.Label4)
        Me.Controls.Add(Me.Label6)
        Me.Controls.Add(Me.Label5)
        Me.Controls.Add(Me.lblDays)
        Me.Controls.Add(Me.Label3)
        Me.Controls.Add(Me.txtNotes)
        Me.Controls.Add(Me.btnAddTrip)
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.cal_departure)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.cal_arrival)
        Me.Controls.Add(Me.cmbcountry)
        Me.Controls.Add(Me.DataGridView1)
        Me.Name = "Form1"
        Me.Text = "Country Day Tracker v1.00"
        CType(Me.DataGridView1, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.BindingSource1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.pnl_actionbuttons.ResumeLayout(False)
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

    Friend WithEvents DataGridView1 As DataGridView
    Friend WithEvents cmbcountry As ComboBox
    Friend WithEvents cal_arrival As DateTimePicker
    Friend WithEvents Label1 As Label
    Friend WithEvents cal_departure As DateTimePicker
    Friend WithEvents Label2 As Label
    Friend WithEvents btnAddTrip As Button
    Friend WithEvents BindingSource1 As BindingSource
    Friend WithEvents txtNotes As RichTextBox
    Friend WithEvents Label3 As Label
    Friend WithEvents lblDays As Label
    Friend WithEvents Label5 As Label
    Friend WithEvents Label6 As Label
    Friend WithEvents Label4 As Label
    Friend WithEvents lblCurrentUser As Label
    Friend WithEvents btnListTrips As Button
    Friend WithEvents btnUpdate As Button
    Friend WithEvents btnDiscard As Button
    Friend WithEvents btnDeleteTrip As Button
    Friend WithEvents btn_daysabroad As Button
    Friend WithEvents daysabroad_1year As Button
    Friend WithEvents daysabroad_6months As Button
    Friend WithEvents lbladded As Label
    Friend WithEvents lbllastmodified As Label
    Friend WithEvents pnl_actionbuttons As Panel
    Friend WithEvents BtnListTrips6Months As Button
    Friend WithEvents btnListTrips1Year As Button
End Class
