<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmPrintStatDetOpt
    Inherits Syvoza.slBase.frmBaseDlg

    'Form remplace la méthode Dispose pour nettoyer la liste des composants.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Requise par le Concepteur Windows Form
    Private components As System.ComponentModel.IContainer

    Friend WithEvents gbPrintMode As System.Windows.Forms.GroupBox
    Friend WithEvents rbDetail As System.Windows.Forms.RadioButton
    Friend WithEvents chkDetailMag As System.Windows.Forms.CheckBox
    Friend WithEvents btCancel As System.Windows.Forms.Button
    Friend WithEvents rbCompare As System.Windows.Forms.RadioButton
    Friend WithEvents UcPrintOrientation As Syvoza.slCommun.ucOrientation
    Friend WithEvents UcPrinterList1 As Syvoza.slCommun.ucPrinterList
    Friend WithEvents btOK As System.Windows.Forms.Button
    'REMARQUE : la procédure suivante est requise par le Concepteur Windows Form
    'Elle peut être modifiée à l'aide du Concepteur Windows Form.  
    'Ne la modifiez pas à l'aide de l'éditeur de code.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmPrintStatDetOpt))
        Me.gbPrintMode = New System.Windows.Forms.GroupBox()
        Me.rbCompare = New System.Windows.Forms.RadioButton()
        Me.rbDetail = New System.Windows.Forms.RadioButton()
        Me.chkDetailMag = New System.Windows.Forms.CheckBox()
        Me.btOK = New System.Windows.Forms.Button()
        Me.btCancel = New System.Windows.Forms.Button()
        Me.UcPrintOrientation = New Syvoza.slCommun.ucOrientation()
        Me.UcPrinterList1 = New Syvoza.slCommun.ucPrinterList()
        Me.gbPrintMode.SuspendLayout()
        Me.SuspendLayout()
        '
        'gbPrintMode
        '
        Me.gbPrintMode.Controls.Add(Me.rbCompare)
        Me.gbPrintMode.Controls.Add(Me.rbDetail)
        Me.gbPrintMode.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.gbPrintMode.ForeColor = System.Drawing.Color.Blue
        resources.ApplyResources(Me.gbPrintMode, "gbPrintMode")
        Me.gbPrintMode.Name = "gbPrintMode"
        Me.gbPrintMode.TabStop = False
        '
        'rbCompare
        '
        Me.rbCompare.ForeColor = System.Drawing.SystemColors.ControlText
        resources.ApplyResources(Me.rbCompare, "rbCompare")
        Me.rbCompare.Name = "rbCompare"
        '
        'rbDetail
        '
        Me.rbDetail.Checked = True
        Me.rbDetail.ForeColor = System.Drawing.SystemColors.ControlText
        resources.ApplyResources(Me.rbDetail, "rbDetail")
        Me.rbDetail.Name = "rbDetail"
        Me.rbDetail.TabStop = True
        '
        'chkDetailMag
        '
        Me.chkDetailMag.ForeColor = System.Drawing.SystemColors.ControlText
        resources.ApplyResources(Me.chkDetailMag, "chkDetailMag")
        Me.chkDetailMag.Name = "chkDetailMag"
        '
        'btOK
        '
        resources.ApplyResources(Me.btOK, "btOK")
        Me.btOK.Name = "btOK"
        '
        'btCancel
        '
        Me.btCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        resources.ApplyResources(Me.btCancel, "btCancel")
        Me.btCancel.Name = "btCancel"
        '
        'UcPrintOrientation
        '
        resources.ApplyResources(Me.UcPrintOrientation, "UcPrintOrientation")
        Me.UcPrintOrientation.Name = "UcPrintOrientation"
        Me.UcPrintOrientation.Orientation = Syvoza.slCommun.defs.EPrintMode.Portrait
        '
        'UcPrinterList1
        '
        resources.ApplyResources(Me.UcPrinterList1, "UcPrinterList1")
        Me.UcPrinterList1.Name = "UcPrinterList1"
        '
        'frmPrintStatDetOpt
        '
        Me.AcceptButton = Me.btOK
        resources.ApplyResources(Me, "$this")
        Me.BackgroundColor = System.Drawing.Color.FromArgb(CType(CType(192, Byte), Integer), CType(CType(192, Byte), Integer), CType(CType(255, Byte), Integer))
        Me.CancelButton = Me.btCancel
        Me.ControlBox = False
        Me.Controls.Add(Me.UcPrintOrientation)
        Me.Controls.Add(Me.UcPrinterList1)
        Me.Controls.Add(Me.btOK)
        Me.Controls.Add(Me.gbPrintMode)
        Me.Controls.Add(Me.chkDetailMag)
        Me.Controls.Add(Me.btCancel)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedToolWindow
        Me.Name = "frmPrintStatDetOpt"
        Me.gbPrintMode.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub

End Class
