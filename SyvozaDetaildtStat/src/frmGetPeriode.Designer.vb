Partial Class frmGetPeriode
    Inherits slBase.frmBaseDlg

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'Form overrides dispose to clean up the component list.
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing Then
            If Not (components Is Nothing) Then
                components.Dispose()
            End If
        End If
        MyBase.Dispose(disposing)
    End Sub

    Friend WithEvents rbJours As System.Windows.Forms.RadioButton
    Friend WithEvents rbMois As System.Windows.Forms.RadioButton
    Friend WithEvents rbAnnee As System.Windows.Forms.RadioButton
    Friend WithEvents btValid As System.Windows.Forms.Button
    Friend WithEvents btCancel As System.Windows.Forms.Button
    Friend WithEvents Label1 As System.Windows.Forms.Label

    'NOTE : la procédure suivante est requise par le Concepteur Windows Form
    'Elle peut être modifiée en utilisant le Concepteur Windows Form.  
    'Ne la modifiez pas à l'aide de l'éditeur de code.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmGetPeriode))
        Me.rbAnnee = New System.Windows.Forms.RadioButton
        Me.rbMois = New System.Windows.Forms.RadioButton
        Me.rbJours = New System.Windows.Forms.RadioButton
        Me.btValid = New System.Windows.Forms.Button
        Me.btCancel = New System.Windows.Forms.Button
        Me.Label1 = New System.Windows.Forms.Label
        Me.SuspendLayout()
        '
        'rbAnnee
        '
        resources.ApplyResources(Me.rbAnnee, "rbAnnee")
        Me.rbAnnee.Name = "rbAnnee"
        '
        'rbMois
        '
        Me.rbMois.Checked = True
        resources.ApplyResources(Me.rbMois, "rbMois")
        Me.rbMois.Name = "rbMois"
        Me.rbMois.TabStop = True
        '
        'rbJours
        '
        resources.ApplyResources(Me.rbJours, "rbJours")
        Me.rbJours.Name = "rbJours"
        '
        'btValid
        '
        Me.btValid.DialogResult = System.Windows.Forms.DialogResult.OK
        resources.ApplyResources(Me.btValid, "btValid")
        Me.btValid.Name = "btValid"
        '
        'btCancel
        '
        Me.btCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        resources.ApplyResources(Me.btCancel, "btCancel")
        Me.btCancel.Name = "btCancel"
        '
        'Label1
        '
        Me.Label1.FlatStyle = System.Windows.Forms.FlatStyle.System
        resources.ApplyResources(Me.Label1, "Label1")
        Me.Label1.Name = "Label1"
        '
        'frmGetPeriode
        '
        Me.AcceptButton = Me.btValid
        resources.ApplyResources(Me, "$this")
        Me.BackColor = System.Drawing.Color.FromArgb(CType(CType(192, Byte), Integer), CType(CType(192, Byte), Integer), CType(CType(255, Byte), Integer))
        Me.CancelButton = Me.btCancel
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.btCancel)
        Me.Controls.Add(Me.btValid)
        Me.Controls.Add(Me.rbAnnee)
        Me.Controls.Add(Me.rbMois)
        Me.Controls.Add(Me.rbJours)
        Me.Name = "frmGetPeriode"
        Me.ResumeLayout(False)

    End Sub

End Class
