Namespace RCK02Net
''' <summary>
''' Demo screen, shown when the control's own licence is not met and, with LblDemoCopy emptied, as
''' the About box. OK closes it.
''' </summary>
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class FrmDemoScreen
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
        Me.LblDemoCopy = New System.Windows.Forms.Label
        Me.btnOK = New System.Windows.Forms.Button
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
        'LblDemoCopy
        '
        Me.LblDemoCopy.Location = New System.Drawing.Point(12, 44)
        Me.LblDemoCopy.Name = "LblDemoCopy"
        Me.LblDemoCopy.Size = New System.Drawing.Size(300, 48)
        Me.LblDemoCopy.TabIndex = 1
        Me.LblDemoCopy.Text = "Demo copy: it runs with the demo program ID, sequence and software ID."
        '
        'btnOK
        '
        Me.btnOK.DialogResult = System.Windows.Forms.DialogResult.OK
        Me.btnOK.Location = New System.Drawing.Point(237, 100)
        Me.btnOK.Name = "btnOK"
        Me.btnOK.Size = New System.Drawing.Size(75, 23)
        Me.btnOK.TabIndex = 2
        Me.btnOK.Text = "OK"
        '
        'FrmDemoScreen
        '
        Me.AcceptButton = Me.btnOK
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(324, 135)
        Me.Controls.Add(Me.lblCopyControlerVer)
        Me.Controls.Add(Me.LblDemoCopy)
        Me.Controls.Add(Me.btnOK)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.Name = "FrmDemoScreen"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Copy Controller"
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents lblCopyControlerVer As System.Windows.Forms.Label
    Friend WithEvents LblDemoCopy As System.Windows.Forms.Label
    Friend WithEvents btnOK As System.Windows.Forms.Button

End Class
End Namespace
