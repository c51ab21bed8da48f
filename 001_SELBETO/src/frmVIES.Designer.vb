<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmVIES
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmVIES))
        Me.btnCheckVies = New System.Windows.Forms.Button
        Me.Label1 = New System.Windows.Forms.Label
        Me.TextBoxVATNbr = New System.Windows.Forms.TextBox
        Me.TextBoxName = New System.Windows.Forms.TextBox
        Me.TextBoxStreet1 = New System.Windows.Forms.TextBox
        Me.TextBoxStreet2 = New System.Windows.Forms.TextBox
        Me.TextBoxPostalcode = New System.Windows.Forms.TextBox
        Me.TextBoxCity = New System.Windows.Forms.TextBox
        Me.TextBoxCountry = New System.Windows.Forms.TextBox
        Me.TextBoxErrorMessage = New System.Windows.Forms.TextBox
        Me.PictureBox1 = New System.Windows.Forms.PictureBox
        CType(Me.PictureBox1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'btnCheckVies
        '
        Me.btnCheckVies.Location = New System.Drawing.Point(270, 246)
        Me.btnCheckVies.Name = "btnCheckVies"
        Me.btnCheckVies.Size = New System.Drawing.Size(75, 23)
        Me.btnCheckVies.TabIndex = 0
        Me.btnCheckVies.Text = "Check VIES"
        Me.btnCheckVies.UseVisualStyleBackColor = True
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(156, 251)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(44, 13)
        Me.Label1.TabIndex = 1
        Me.Label1.Text = "IsValid?"
        '
        'TextBoxVATNbr
        '
        Me.TextBoxVATNbr.Location = New System.Drawing.Point(156, 12)
        Me.TextBoxVATNbr.Name = "TextBoxVATNbr"
        Me.TextBoxVATNbr.Size = New System.Drawing.Size(189, 20)
        Me.TextBoxVATNbr.TabIndex = 2
        '
        'TextBoxName
        '
        Me.TextBoxName.Location = New System.Drawing.Point(156, 58)
        Me.TextBoxName.Name = "TextBoxName"
        Me.TextBoxName.Size = New System.Drawing.Size(189, 20)
        Me.TextBoxName.TabIndex = 3
        '
        'TextBoxStreet1
        '
        Me.TextBoxStreet1.Location = New System.Drawing.Point(156, 84)
        Me.TextBoxStreet1.Name = "TextBoxStreet1"
        Me.TextBoxStreet1.Size = New System.Drawing.Size(189, 20)
        Me.TextBoxStreet1.TabIndex = 4
        '
        'TextBoxStreet2
        '
        Me.TextBoxStreet2.Location = New System.Drawing.Point(156, 110)
        Me.TextBoxStreet2.Name = "TextBoxStreet2"
        Me.TextBoxStreet2.Size = New System.Drawing.Size(189, 20)
        Me.TextBoxStreet2.TabIndex = 5
        '
        'TextBoxPostalcode
        '
        Me.TextBoxPostalcode.Location = New System.Drawing.Point(156, 136)
        Me.TextBoxPostalcode.Name = "TextBoxPostalcode"
        Me.TextBoxPostalcode.Size = New System.Drawing.Size(189, 20)
        Me.TextBoxPostalcode.TabIndex = 6
        '
        'TextBoxCity
        '
        Me.TextBoxCity.Location = New System.Drawing.Point(156, 162)
        Me.TextBoxCity.Name = "TextBoxCity"
        Me.TextBoxCity.Size = New System.Drawing.Size(189, 20)
        Me.TextBoxCity.TabIndex = 7
        '
        'TextBoxCountry
        '
        Me.TextBoxCountry.Location = New System.Drawing.Point(156, 188)
        Me.TextBoxCountry.Name = "TextBoxCountry"
        Me.TextBoxCountry.Size = New System.Drawing.Size(189, 20)
        Me.TextBoxCountry.TabIndex = 8
        '
        'TextBoxErrorMessage
        '
        Me.TextBoxErrorMessage.Location = New System.Drawing.Point(156, 214)
        Me.TextBoxErrorMessage.Name = "TextBoxErrorMessage"
        Me.TextBoxErrorMessage.Size = New System.Drawing.Size(189, 20)
        Me.TextBoxErrorMessage.TabIndex = 9
        '
        'PictureBox1
        '
        Me.PictureBox1.Image = CType(resources.GetObject("PictureBox1.Image"), System.Drawing.Image)
        Me.PictureBox1.Location = New System.Drawing.Point(0, -2)
        Me.PictureBox1.Name = "PictureBox1"
        Me.PictureBox1.Size = New System.Drawing.Size(150, 278)
        Me.PictureBox1.SizeMode = System.Windows.Forms.PictureBoxSizeMode.StretchImage
        Me.PictureBox1.TabIndex = 10
        Me.PictureBox1.TabStop = False
        '
        'frmVIES
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(360, 277)
        Me.Controls.Add(Me.TextBoxErrorMessage)
        Me.Controls.Add(Me.TextBoxCountry)
        Me.Controls.Add(Me.TextBoxCity)
        Me.Controls.Add(Me.TextBoxPostalcode)
        Me.Controls.Add(Me.TextBoxStreet2)
        Me.Controls.Add(Me.TextBoxStreet1)
        Me.Controls.Add(Me.TextBoxName)
        Me.Controls.Add(Me.TextBoxVATNbr)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.btnCheckVies)
        Me.Controls.Add(Me.PictureBox1)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.MaximizeBox = False
        Me.Name = "frmVIES"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "TordeDor VIES Check"
        CType(Me.PictureBox1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents btnCheckVies As System.Windows.Forms.Button
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents TextBoxVATNbr As System.Windows.Forms.TextBox
    Friend WithEvents TextBoxName As System.Windows.Forms.TextBox
    Friend WithEvents TextBoxStreet1 As System.Windows.Forms.TextBox
    Friend WithEvents TextBoxStreet2 As System.Windows.Forms.TextBox
    Friend WithEvents TextBoxPostalcode As System.Windows.Forms.TextBox
    Friend WithEvents TextBoxCity As System.Windows.Forms.TextBox
    Friend WithEvents TextBoxCountry As System.Windows.Forms.TextBox
    Friend WithEvents TextBoxErrorMessage As System.Windows.Forms.TextBox
    Friend WithEvents PictureBox1 As System.Windows.Forms.PictureBox

End Class
