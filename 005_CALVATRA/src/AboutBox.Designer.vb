Partial Class AboutBox
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    Protected Overloads Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing Then
            If Not components Is Nothing Then
                components.Dispose()
            End If
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    Friend WithEvents VersionLabel As System.Windows.Forms.Label
    Friend WithEvents CopyrightLabel As System.Windows.Forms.Label
    Friend WithEvents VendorCopyrightLabel As System.Windows.Forms.Label
    Friend WithEvents OKButton As System.Windows.Forms.Button
    Friend WithEvents FaxLabel As System.Windows.Forms.Label
    Friend WithEvents PhoneLabel As System.Windows.Forms.Label
    Friend WithEvents WebLabel As System.Windows.Forms.Label
    Friend WithEvents EmailLabel As System.Windows.Forms.Label
    Friend WithEvents FaxNumberLabel As System.Windows.Forms.Label
    Friend WithEvents PhoneNumberLabel As System.Windows.Forms.Label
    Friend WithEvents EmailAddressLabel As System.Windows.Forms.Label
    Friend WithEvents ContactLabel As System.Windows.Forms.Label
    Friend WithEvents PictureBox1 As System.Windows.Forms.PictureBox
    Friend WithEvents LinkLabel1 As System.Windows.Forms.LinkLabel
    Friend WithEvents LinkLabel2 As System.Windows.Forms.LinkLabel
    Friend WithEvents Label1 As System.Windows.Forms.Label

    ' NOTE: The following procedure is required by the Windows Form Designer
    ' It can be modified using the Windows Form Designer.
    ' Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Dim resources As System.Resources.ResourceManager = New System.Resources.ResourceManager(GetType(AboutBox))
        Me.VersionLabel = New System.Windows.Forms.Label
        Me.CopyrightLabel = New System.Windows.Forms.Label
        Me.VendorCopyrightLabel = New System.Windows.Forms.Label
        Me.OKButton = New System.Windows.Forms.Button
        Me.FaxLabel = New System.Windows.Forms.Label
        Me.PhoneLabel = New System.Windows.Forms.Label
        Me.WebLabel = New System.Windows.Forms.Label
        Me.EmailLabel = New System.Windows.Forms.Label
        Me.FaxNumberLabel = New System.Windows.Forms.Label
        Me.PhoneNumberLabel = New System.Windows.Forms.Label
        Me.EmailAddressLabel = New System.Windows.Forms.Label
        Me.ContactLabel = New System.Windows.Forms.Label
        Me.PictureBox1 = New System.Windows.Forms.PictureBox
        Me.LinkLabel1 = New System.Windows.Forms.LinkLabel
        Me.LinkLabel2 = New System.Windows.Forms.LinkLabel
        Me.Label1 = New System.Windows.Forms.Label
        Me.SuspendLayout()
        '
        'VersionLabel
        '
        Me.VersionLabel.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(177, Byte))
        Me.VersionLabel.Location = New System.Drawing.Point(14, 14)
        Me.VersionLabel.Name = "VersionLabel"
        Me.VersionLabel.Size = New System.Drawing.Size(344, 16)
        Me.VersionLabel.TabIndex = 2
        Me.VersionLabel.Text = "BeamStar"
        '
        'CopyrightLabel
        '
        Me.CopyrightLabel.Location = New System.Drawing.Point(14, 36)
        Me.CopyrightLabel.Name = "CopyrightLabel"
        Me.CopyrightLabel.Size = New System.Drawing.Size(344, 16)
        Me.CopyrightLabel.TabIndex = 3
        Me.CopyrightLabel.Text = "Copyright © 2002-2008 Mivelin Optronics Limited. All rights reserved."
        '
        'VendorCopyrightLabel
        '
        Me.VendorCopyrightLabel.Location = New System.Drawing.Point(14, 212)
        Me.VendorCopyrightLabel.Name = "VendorCopyrightLabel"
        Me.VendorCopyrightLabel.Size = New System.Drawing.Size(360, 40)
        Me.VendorCopyrightLabel.TabIndex = 4
        Me.VendorCopyrightLabel.Text = "Graph components © 2001 National Instruments.  All rights reserved.  Low level ca" & _
            "mera software © 2003 Point Grey Research, Inc. and © 2002 Vitana Corp.  All righ" & _
            "ts reserved."
        '
        'OKButton
        '
        Me.OKButton.DialogResult = System.Windows.Forms.DialogResult.OK
        Me.OKButton.Location = New System.Drawing.Point(131, 268)
        Me.OKButton.Name = "OKButton"
        Me.OKButton.Size = New System.Drawing.Size(104, 24)
        Me.OKButton.TabIndex = 0
        Me.OKButton.Text = "OK"
        '
        'FaxLabel
        '
        Me.FaxLabel.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(177, Byte))
        Me.FaxLabel.Location = New System.Drawing.Point(14, 176)
        Me.FaxLabel.Name = "FaxLabel"
        Me.FaxLabel.Size = New System.Drawing.Size(32, 16)
        Me.FaxLabel.TabIndex = 18
        Me.FaxLabel.Text = "FAX:"
        '
        'PhoneLabel
        '
        Me.PhoneLabel.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(177, Byte))
        Me.PhoneLabel.Location = New System.Drawing.Point(14, 158)
        Me.PhoneLabel.Name = "PhoneLabel"
        Me.PhoneLabel.Size = New System.Drawing.Size(40, 16)
        Me.PhoneLabel.TabIndex = 17
        Me.PhoneLabel.Text = "Phone:"
        '
        'WebLabel
        '
        Me.WebLabel.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(177, Byte))
        Me.WebLabel.Location = New System.Drawing.Point(14, 140)
        Me.WebLabel.Name = "WebLabel"
        Me.WebLabel.Size = New System.Drawing.Size(32, 16)
        Me.WebLabel.TabIndex = 16
        Me.WebLabel.Text = "Web:"
        '
        'EmailLabel
        '
        Me.EmailLabel.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(177, Byte))
        Me.EmailLabel.Location = New System.Drawing.Point(14, 122)
        Me.EmailLabel.Name = "EmailLabel"
        Me.EmailLabel.Size = New System.Drawing.Size(40, 16)
        Me.EmailLabel.TabIndex = 15
        Me.EmailLabel.Text = "Email:"
        '
        'FaxNumberLabel
        '
        Me.FaxNumberLabel.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(177, Byte))
        Me.FaxNumberLabel.Location = New System.Drawing.Point(62, 176)
        Me.FaxNumberLabel.Name = "FaxNumberLabel"
        Me.FaxNumberLabel.Size = New System.Drawing.Size(96, 16)
        Me.FaxNumberLabel.TabIndex = 13
        Me.FaxNumberLabel.Text = "+1 555 555 0101"
        '
        'PhoneNumberLabel
        '
        Me.PhoneNumberLabel.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(177, Byte))
        Me.PhoneNumberLabel.Location = New System.Drawing.Point(62, 158)
        Me.PhoneNumberLabel.Name = "PhoneNumberLabel"
        Me.PhoneNumberLabel.Size = New System.Drawing.Size(96, 16)
        Me.PhoneNumberLabel.TabIndex = 12
        Me.PhoneNumberLabel.Text = "+1 555 555 0100"
        '
        'EmailAddressLabel
        '
        Me.EmailAddressLabel.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(177, Byte))
        Me.EmailAddressLabel.Location = New System.Drawing.Point(62, 122)
        Me.EmailAddressLabel.Name = "EmailAddressLabel"
        Me.EmailAddressLabel.Size = New System.Drawing.Size(170, 16)
        Me.EmailAddressLabel.TabIndex = 10
        Me.EmailAddressLabel.Text = "support@vendor.example"
        '
        'ContactLabel
        '
        Me.ContactLabel.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(177, Byte))
        Me.ContactLabel.Location = New System.Drawing.Point(14, 104)
        Me.ContactLabel.Name = "ContactLabel"
        Me.ContactLabel.Size = New System.Drawing.Size(48, 16)
        Me.ContactLabel.TabIndex = 14
        Me.ContactLabel.Text = "Contact:"
        '
        'PictureBox1
        '
        Me.PictureBox1.Image = CType(resources.GetObject("PictureBox1.Image"), System.Drawing.Image)
        Me.PictureBox1.Location = New System.Drawing.Point(256, 120)
        Me.PictureBox1.Name = "PictureBox1"
        Me.PictureBox1.Size = New System.Drawing.Size(96, 71)
        Me.PictureBox1.SizeMode = System.Windows.Forms.PictureBoxSizeMode.AutoSize
        Me.PictureBox1.TabIndex = 19
        Me.PictureBox1.TabStop = False
        '
        'LinkLabel1
        '
        Me.LinkLabel1.Location = New System.Drawing.Point(62, 140)
        Me.LinkLabel1.Name = "LinkLabel1"
        Me.LinkLabel1.Size = New System.Drawing.Size(104, 16)
        Me.LinkLabel1.TabIndex = 20
        Me.LinkLabel1.TabStop = True
        Me.LinkLabel1.Text = "www.vendor.example"
        '
        'LinkLabel2
        '
        Me.LinkLabel2.Location = New System.Drawing.Point(250, 70)
        Me.LinkLabel2.Name = "LinkLabel2"
        Me.LinkLabel2.Size = New System.Drawing.Size(64, 16)
        Me.LinkLabel2.TabIndex = 21
        Me.LinkLabel2.TabStop = True
        Me.LinkLabel2.Text = "press here."
        '
        'Label1
        '
        Me.Label1.Location = New System.Drawing.Point(14, 70)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(252, 16)
        Me.Label1.TabIndex = 22
        Me.Label1.Text = "For most updated version of BeamStar software,"
        '
        'AboutBox
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
        Me.ClientSize = New System.Drawing.Size(386, 303)
        Me.Controls.Add(Me.LinkLabel2)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.LinkLabel1)
        Me.Controls.Add(Me.PictureBox1)
        Me.Controls.Add(Me.FaxLabel)
        Me.Controls.Add(Me.PhoneLabel)
        Me.Controls.Add(Me.WebLabel)
        Me.Controls.Add(Me.EmailLabel)
        Me.Controls.Add(Me.FaxNumberLabel)
        Me.Controls.Add(Me.PhoneNumberLabel)
        Me.Controls.Add(Me.EmailAddressLabel)
        Me.Controls.Add(Me.ContactLabel)
        Me.Controls.Add(Me.OKButton)
        Me.Controls.Add(Me.VendorCopyrightLabel)
        Me.Controls.Add(Me.CopyrightLabel)
        Me.Controls.Add(Me.VersionLabel)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.Location = New System.Drawing.Point(290, 80)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "AboutBox"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.Manual
        Me.Text = "About BeamStar"
        Me.ResumeLayout(False)

    End Sub

End Class
