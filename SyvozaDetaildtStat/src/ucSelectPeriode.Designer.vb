<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class ucSelectPeriode
    Inherits System.Windows.Forms.UserControl

    'UserControl remplace la méthode Dispose pour nettoyer la liste des composants.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Requise par le Concepteur Windows Form
    Private components As System.ComponentModel.IContainer

    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(ucSelectPeriode))
        Me.gbPeriode = New System.Windows.Forms.GroupBox()
        Me.C1Sizer1 = New C1.Win.C1Sizer.C1Sizer()
        Me.dtpMois1 = New C1.Win.C1Input.C1DateEdit()
        Me.rbPeriode = New System.Windows.Forms.RadioButton()
        Me.dtpAnnee = New System.Windows.Forms.DateTimePicker()
        Me.ucDateSel = New slCommun.ucDateRange()
        Me.rbAnnee = New System.Windows.Forms.RadioButton()
        Me.rbMois = New System.Windows.Forms.RadioButton()
        Me.gbPeriode.SuspendLayout()
        CType(Me.C1Sizer1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.C1Sizer1.SuspendLayout()
        CType(Me.dtpMois1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'gbPeriode
        '
        Me.gbPeriode.Controls.Add(Me.C1Sizer1)
        resources.ApplyResources(Me.gbPeriode, "gbPeriode")
        Me.gbPeriode.ForeColor = System.Drawing.SystemColors.ControlText
        Me.gbPeriode.Name = "gbPeriode"
        Me.gbPeriode.TabStop = False
        '
        'C1Sizer1
        '
        Me.C1Sizer1.AllowDrop = True
        Me.C1Sizer1.Controls.Add(Me.dtpMois1)
        Me.C1Sizer1.Controls.Add(Me.rbPeriode)
        Me.C1Sizer1.Controls.Add(Me.dtpAnnee)
        Me.C1Sizer1.Controls.Add(Me.ucDateSel)
        Me.C1Sizer1.Controls.Add(Me.rbAnnee)
        Me.C1Sizer1.Controls.Add(Me.rbMois)
        resources.ApplyResources(Me.C1Sizer1, "C1Sizer1")
        Me.C1Sizer1.GridDefinition = resources.GetString("C1Sizer1.GridDefinition")
        Me.C1Sizer1.Name = "C1Sizer1"
        Me.C1Sizer1.SplitterWidth = 1
        Me.C1Sizer1.TabStop = False
        '
        'dtpMois1
        '
        resources.ApplyResources(Me.dtpMois1, "dtpMois1")
        Me.dtpMois1.Name = "dtpMois1"
        '
        'rbPeriode
        '
        Me.rbPeriode.ForeColor = System.Drawing.SystemColors.ControlText
        resources.ApplyResources(Me.rbPeriode, "rbPeriode")
        Me.rbPeriode.Name = "rbPeriode"
        '
        'dtpAnnee
        '
        resources.ApplyResources(Me.dtpAnnee, "dtpAnnee")
        Me.dtpAnnee.Format = System.Windows.Forms.DateTimePickerFormat.Custom
        Me.dtpAnnee.Name = "dtpAnnee"
        Me.dtpAnnee.ShowUpDown = True
        '
        'ucDateSel
        '
        Me.ucDateSel.ForeColor = System.Drawing.SystemColors.ControlText
        resources.ApplyResources(Me.ucDateSel, "ucDateSel")
        Me.ucDateSel.Name = "ucDateSel"
        Me.ucDateSel.TitleBold = False
        Me.ucDateSel.TitleText = ""
        '
        'rbAnnee
        '
        Me.rbAnnee.ForeColor = System.Drawing.SystemColors.ControlText
        resources.ApplyResources(Me.rbAnnee, "rbAnnee")
        Me.rbAnnee.Name = "rbAnnee"
        '
        'rbMois
        '
        Me.rbMois.Checked = True
        Me.rbMois.ForeColor = System.Drawing.SystemColors.ControlText
        resources.ApplyResources(Me.rbMois, "rbMois")
        Me.rbMois.Name = "rbMois"
        Me.rbMois.TabStop = True
        '
        'ucSelectPeriode
        '
        Me.Controls.Add(Me.gbPeriode)
        Me.ForeColor = System.Drawing.Color.Blue
        Me.Name = "ucSelectPeriode"
        resources.ApplyResources(Me, "$this")
        Me.gbPeriode.ResumeLayout(False)
        CType(Me.C1Sizer1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.C1Sizer1.ResumeLayout(False)
        CType(Me.dtpMois1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub

    Friend WithEvents gbPeriode As System.Windows.Forms.GroupBox
    Friend WithEvents dtpAnnee As System.Windows.Forms.DateTimePicker
    Friend WithEvents rbPeriode As System.Windows.Forms.RadioButton
    Friend WithEvents rbAnnee As System.Windows.Forms.RadioButton
    Friend WithEvents rbMois As System.Windows.Forms.RadioButton
    Public WithEvents ucDateSel As slCommun.ucDateRange
    Friend WithEvents dtpMois1 As C1.Win.C1Input.C1DateEdit
    Friend WithEvents C1Sizer1 As C1.Win.C1Sizer.C1Sizer
End Class
