Namespace Activation
''' <summary>
''' Design-time activation form. It shows the control's MID from modRCKLIC.PendingCode for the user
''' to send to the vendor; OK stores the typed activation code in modRCKLIC.SavedCode, Cancel stores
''' nothing. ModuleMyAct.MyMidCalcul checks the code afterwards.
''' </summary>
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class ActivationForm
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

    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.lblCopyControlerVer = New System.Windows.Forms.Label
        Me.txtMidCode = New System.Windows.Forms.TextBox
        Me.txtActCode = New System.Windows.Forms.TextBox
        Me.btnOK = New System.Windows.Forms.Button
        Me.btnCancel = New System.Windows.Forms.Button
        Me.SuspendLayout()
        '
        'lblCopyControlerVer
        '
        Me.lblCopyControlerVer.AutoSize = True
        Me.lblCopyControlerVer.Font = New System.Drawing.Font("Arial", 11.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblCopyControlerVer.Location = New System.Drawing.Point(12, 12)
        Me.lblCopyControlerVer.Name = "lblCopyControlerVer"
        Me.lblCopyControlerVer.TabIndex = 0
        '
        'txtMidCode
        '
        Me.txtMidCode.Location = New System.Drawing.Point(12, 44)
        Me.txtMidCode.Name = "txtMidCode"
        Me.txtMidCode.ReadOnly = True
        Me.txtMidCode.Size = New System.Drawing.Size(300, 20)
        Me.txtMidCode.TabIndex = 1
        '
        'txtActCode
        '
        Me.txtActCode.Location = New System.Drawing.Point(12, 72)
        Me.txtActCode.Name = "txtActCode"
        Me.txtActCode.Size = New System.Drawing.Size(300, 20)
        Me.txtActCode.TabIndex = 2
        '
        'btnOK
        '
        Me.btnOK.Location = New System.Drawing.Point(156, 100)
        Me.btnOK.Name = "btnOK"
        Me.btnOK.Size = New System.Drawing.Size(75, 23)
        Me.btnOK.TabIndex = 3
        Me.btnOK.Text = "OK"
        '
        'btnCancel
        '
        Me.btnCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.btnCancel.Location = New System.Drawing.Point(237, 100)
        Me.btnCancel.Name = "btnCancel"
        Me.btnCancel.Size = New System.Drawing.Size(75, 23)
        Me.btnCancel.TabIndex = 4
        Me.btnCancel.Text = "Cancel"
        '
        'ActivationForm
        '
        Me.AcceptButton = Me.btnOK
        Me.CancelButton = Me.btnCancel
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(324, 135)
        Me.Controls.Add(Me.lblCopyControlerVer)
        Me.Controls.Add(Me.txtMidCode)
        Me.Controls.Add(Me.txtActCode)
        Me.Controls.Add(Me.btnOK)
        Me.Controls.Add(Me.btnCancel)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.Name = "ActivationForm"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Activation"
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents lblCopyControlerVer As System.Windows.Forms.Label
    Friend WithEvents txtMidCode As System.Windows.Forms.TextBox
    Friend WithEvents txtActCode As System.Windows.Forms.TextBox
    Friend WithEvents btnOK As System.Windows.Forms.Button
    Friend WithEvents btnCancel As System.Windows.Forms.Button

    Private Sub ActivationForm_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        txtMidCode.Text = LicenseState.modRCKLIC.PendingCode
    End Sub

    Private Sub btnOK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnOK.Click
        LicenseState.modRCKLIC.SavedCode = txtActCode.Text
        DialogResult = System.Windows.Forms.DialogResult.OK
    End Sub

End Class
End Namespace
