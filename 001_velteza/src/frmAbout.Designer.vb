<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmAbout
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
    Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmAbout))
    Me.cmdOk = New System.Windows.Forms.Button()
    Me.Button1 = New System.Windows.Forms.Button()
    Me.Label5 = New System.Windows.Forms.Label()
    Me.PictureBox1 = New System.Windows.Forms.PictureBox()
    Me.cboDetails = New System.Windows.Forms.ListView()
    Me.ModName = New System.Windows.Forms.ColumnHeader()
    Me.ColumnHeader1 = New System.Windows.Forms.ColumnHeader()
    Me.Label1 = New System.Windows.Forms.Label()
    Me.Label2 = New System.Windows.Forms.Label()
    Me.Label3 = New System.Windows.Forms.Label()
    Me.Label4 = New System.Windows.Forms.Label()
    Me.Label6 = New System.Windows.Forms.Label()
    Me.Label7 = New System.Windows.Forms.Label()
    Me.Label8 = New System.Windows.Forms.Label()
    CType(Me.PictureBox1, System.ComponentModel.ISupportInitialize).BeginInit()
    Me.SuspendLayout()
    '
    'cmdOk
    '
    Me.cmdOk.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
    Me.cmdOk.DialogResult = System.Windows.Forms.DialogResult.OK
    Me.cmdOk.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
    Me.cmdOk.Location = New System.Drawing.Point(12, 287)
    Me.cmdOk.Name = "cmdOk"
    Me.cmdOk.Size = New System.Drawing.Size(93, 31)
    Me.cmdOk.TabIndex = 1
    Me.cmdOk.Text = "&Close"
    Me.cmdOk.UseVisualStyleBackColor = True
    '
    'Button1
    '
    Me.Button1.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
    Me.Button1.Font = New System.Drawing.Font("Microsoft Sans Serif", 6.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
    Me.Button1.Location = New System.Drawing.Point(321, 255)
    Me.Button1.Name = "Button1"
    Me.Button1.Size = New System.Drawing.Size(134, 21)
    Me.Button1.TabIndex = 11
    Me.Button1.Text = "Copy Details To Clipboard"
    Me.Button1.UseVisualStyleBackColor = True
    '
    'Label5
    '
    Me.Label5.Font = New System.Drawing.Font("Arial", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
    Me.Label5.Location = New System.Drawing.Point(158, 3)
    Me.Label5.Name = "Label5"
    Me.Label5.Size = New System.Drawing.Size(238, 19)
    Me.Label5.TabIndex = 9
    Me.Label5.Text = "VELVILIX StormGenie® V 2.6"
    Me.Label5.TextAlign = System.Drawing.ContentAlignment.TopCenter
    '
    'PictureBox1
    '
    Me.PictureBox1.Image = CType(resources.GetObject("PictureBox1.Image"), System.Drawing.Image)
    Me.PictureBox1.Location = New System.Drawing.Point(12, 5)
    Me.PictureBox1.Name = "PictureBox1"
    Me.PictureBox1.Size = New System.Drawing.Size(96, 118)
    Me.PictureBox1.SizeMode = System.Windows.Forms.PictureBoxSizeMode.StretchImage
    Me.PictureBox1.TabIndex = 16
    Me.PictureBox1.TabStop = False
    '
    'cboDetails
    '
    Me.cboDetails.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
    Me.cboDetails.Columns.AddRange(New System.Windows.Forms.ColumnHeader() {Me.ModName, Me.ColumnHeader1})
    Me.cboDetails.Font = New System.Drawing.Font("Microsoft Sans Serif", 6.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
    Me.cboDetails.FullRowSelect = True
    Me.cboDetails.Location = New System.Drawing.Point(12, 129)
    Me.cboDetails.Name = "cboDetails"
    Me.cboDetails.Size = New System.Drawing.Size(520, 122)
    Me.cboDetails.TabIndex = 10
    Me.cboDetails.UseCompatibleStateImageBehavior = False
    Me.cboDetails.View = System.Windows.Forms.View.Details
    '
    'ModName
    '
    Me.ModName.Text = "Module"
    Me.ModName.Width = 393
    '
    'ColumnHeader1
    '
    Me.ColumnHeader1.Text = "Date"
    Me.ColumnHeader1.Width = 88
    '
    'Label1
    '
    Me.Label1.AutoSize = True
    Me.Label1.Font = New System.Drawing.Font("Microsoft Sans Serif", 14.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
    Me.Label1.Location = New System.Drawing.Point(138, 39)
    Me.Label1.Name = "Label1"
    Me.Label1.Size = New System.Drawing.Size(136, 24)
    Me.Label1.TabIndex = 17
    Me.Label1.Text = "VELVILIX, Inc."
    '
    'Label2
    '
    Me.Label2.AutoSize = True
    Me.Label2.Location = New System.Drawing.Point(141, 64)
    Me.Label2.Name = "Label2"
    Me.Label2.Size = New System.Drawing.Size(304, 13)
    Me.Label2.TabIndex = 18
    Me.Label2.Text = "100 Example Road • P.O. Box 100 • Sampletown, ST 00000 USA"
    '
    'Label3
    '
    Me.Label3.AutoSize = True
    Me.Label3.Location = New System.Drawing.Point(141, 80)
    Me.Label3.Name = "Label3"
    Me.Label3.Size = New System.Drawing.Size(253, 13)
    Me.Label3.TabIndex = 19
    Me.Label3.Text = "Phone: 555-010-0000 • Toll Free: 1-800-555-0100 "
    '
    'Label4
    '
    Me.Label4.AutoSize = True
    Me.Label4.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Underline, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
    Me.Label4.Location = New System.Drawing.Point(141, 95)
    Me.Label4.Name = "Label4"
    Me.Label4.Size = New System.Drawing.Size(182, 13)
    Me.Label4.TabIndex = 20
    Me.Label4.Text = "www.stormsupplier.example • support@stormsupplier.example"
    '
    'Label6
    '
    Me.Label6.AutoSize = True
    Me.Label6.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
    Me.Label6.Location = New System.Drawing.Point(154, 312)
    Me.Label6.Name = "Label6"
    Me.Label6.Size = New System.Drawing.Size(346, 13)
    Me.Label6.TabIndex = 21
    Me.Label6.Text = "©Copyright 2009 – 2017 VELVILIX, Inc. All Rights Reserved."
    '
    'Label7
    '
    Me.Label7.AutoSize = True
    Me.Label7.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
    Me.Label7.Location = New System.Drawing.Point(154, 294)
    Me.Label7.Name = "Label7"
    Me.Label7.Size = New System.Drawing.Size(312, 13)
    Me.Label7.TabIndex = 22
    Me.Label7.Text = "HydroCAD® is a trademark of HydroCAD Software Solutions LLC"
    '
    'Label8
    '
    Me.Label8.AutoSize = True
    Me.Label8.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
    Me.Label8.Location = New System.Drawing.Point(154, 278)
    Me.Label8.Name = "Label8"
    Me.Label8.Size = New System.Drawing.Size(251, 13)
    Me.Label8.TabIndex = 23
    Me.Label8.Text = "VELVILIX StormGenie is  trademark of VELVILIX, Inc."
    '
    'frmAbout
    '
    Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
    Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
    Me.BackColor = System.Drawing.Color.White
    Me.ClientSize = New System.Drawing.Size(540, 334)
    Me.Controls.Add(Me.Label8)
    Me.Controls.Add(Me.Label7)
    Me.Controls.Add(Me.Label6)
    Me.Controls.Add(Me.Label4)
    Me.Controls.Add(Me.Label3)
    Me.Controls.Add(Me.Label2)
    Me.Controls.Add(Me.Label1)
    Me.Controls.Add(Me.Label5)
    Me.Controls.Add(Me.PictureBox1)
    Me.Controls.Add(Me.cboDetails)
    Me.Controls.Add(Me.Button1)
    Me.Controls.Add(Me.cmdOk)
    Me.MaximizeBox = False
    Me.MinimizeBox = False
    Me.Name = "frmAbout"
    Me.ShowInTaskbar = False
    Me.Text = "About"
    CType(Me.PictureBox1, System.ComponentModel.ISupportInitialize).EndInit()
    Me.ResumeLayout(False)
    Me.PerformLayout()

  End Sub
  Friend WithEvents cmdOk As System.Windows.Forms.Button
  Friend WithEvents Button1 As System.Windows.Forms.Button
  Friend WithEvents Label5 As System.Windows.Forms.Label
  Friend WithEvents PictureBox1 As System.Windows.Forms.PictureBox
  Friend WithEvents cboDetails As System.Windows.Forms.ListView
  Friend WithEvents ModName As System.Windows.Forms.ColumnHeader
  Friend WithEvents ColumnHeader1 As System.Windows.Forms.ColumnHeader
  Friend WithEvents Label1 As System.Windows.Forms.Label
  Friend WithEvents Label2 As System.Windows.Forms.Label
  Friend WithEvents Label3 As System.Windows.Forms.Label
  Friend WithEvents Label4 As System.Windows.Forms.Label
  Friend WithEvents Label6 As System.Windows.Forms.Label
  Friend WithEvents Label7 As System.Windows.Forms.Label
  Friend WithEvents Label8 As System.Windows.Forms.Label
End Class
