Namespace SydeMex
''' <summary>
''' The dialog that Help > Version opens.
''' </summary>
Public Class Version
    Inherits System.Windows.Forms.Form

    Friend WithEvents labProduct As System.Windows.Forms.Label
    Friend WithEvents labCopyright As System.Windows.Forms.Label
    Friend WithEvents btnOK As System.Windows.Forms.Button

    Public Sub New()
        MyBase.New()

        labProduct = New System.Windows.Forms.Label
        labCopyright = New System.Windows.Forms.Label
        btnOK = New System.Windows.Forms.Button

        labProduct.Location = New System.Drawing.Point(12, 12)
        labProduct.Size = New System.Drawing.Size(400, 16)
        labProduct.Name = "labProduct"
        labProduct.Text = Application.ProductName & " Ver" & GetType(Version).Assembly.GetName().Version.ToString(2)
        labCopyright.Location = New System.Drawing.Point(12, 36)
        labCopyright.Size = New System.Drawing.Size(400, 16)
        labCopyright.Name = "labCopyright"
        labCopyright.UseMnemonic = False
        labCopyright.Text = "(C)2003-2010. Example Soft & J Sample. All rights reserved."
        btnOK.Location = New System.Drawing.Point(332, 64)
        btnOK.Size = New System.Drawing.Size(80, 24)
        btnOK.Name = "btnOK"
        btnOK.Text = "OK"
        ' Because this button carries DialogResult.OK, clicking it sets the form's DialogResult
        ' and closes the dialog when it was opened modally.
        btnOK.DialogResult = DialogResult.OK

        Controls.Add(labProduct)
        Controls.Add(labCopyright)
        Controls.Add(btnOK)
        ' With btnOK as the AcceptButton, pressing Enter works like clicking OK.
        AcceptButton = btnOK
        ClientSize = New System.Drawing.Size(424, 100)
        FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        MaximizeBox = False
        MinimizeBox = False
        ' CenterParent centers the dialog over the window that shows it.
        StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Text = "Version"
    End Sub

End Class
End Namespace
