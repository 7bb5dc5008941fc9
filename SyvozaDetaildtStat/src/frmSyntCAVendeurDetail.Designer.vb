Partial Class frmSyntCAVendeurDetail
  Inherits Syvoza.slBaseGrid.frmBaseGrid

  'Form overrides dispose to clean up the component list.
  Protected Overrides Sub Dispose(ByVal disposing As Boolean)
    If disposing AndAlso components IsNot Nothing Then
      components.Dispose()
    End If
    MyBase.Dispose(disposing)
  End Sub
  Friend WithEvents gbInfos As System.Windows.Forms.GroupBox
  Friend WithEvents lblMag As System.Windows.Forms.Label
  Friend WithEvents lblShowPeriode As System.Windows.Forms.Label
  Friend WithEvents lblPeriode As System.Windows.Forms.Label
  Friend WithEvents lblNomVendeur As System.Windows.Forms.Label
  Friend WithEvents lblVendeur As System.Windows.Forms.Label
  Friend WithEvents Label1 As System.Windows.Forms.Label

  Friend WithEvents dvStatDetailCAVendeur As C1.Data.C1DataView
  Friend WithEvents DSDetailCAVendeur As C1.Data.C1DataSet

  'Required by the Windows Form Designer
  Private components As System.ComponentModel.IContainer

  'NOTE: The following procedure is required by the Windows Form Designer
  'It can be modified using the Windows Form Designer.  
  'Do not modify it using the code editor.
  <System.Diagnostics.DebuggerStepThrough()> _
  Private Sub InitializeComponent()
    Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmSyntCAVendeurDetail))
    Me.gbInfos = New System.Windows.Forms.GroupBox
    Me.Label1 = New System.Windows.Forms.Label
    Me.lblMag = New System.Windows.Forms.Label
    Me.lblShowPeriode = New System.Windows.Forms.Label
    Me.lblPeriode = New System.Windows.Forms.Label
    Me.lblNomVendeur = New System.Windows.Forms.Label
    Me.lblVendeur = New System.Windows.Forms.Label
    Me.dvStatDetailCAVendeur = New C1.Data.C1DataView
    Me.DSDetailCAVendeur = New C1.Data.C1DataSet
    Me.gbResult.SuspendLayout()
    CType(Me.fgResult, System.ComponentModel.ISupportInitialize).BeginInit()
    CType(Me.szDialog, System.ComponentModel.ISupportInitialize).BeginInit()
    Me.szDialog.SuspendLayout()
    CType(Me.C1StatusBar1, System.ComponentModel.ISupportInitialize).BeginInit()
    Me.gbInfos.SuspendLayout()
    CType(Me.dvStatDetailCAVendeur, System.ComponentModel.ISupportInitialize).BeginInit()
    CType(Me.DSDetailCAVendeur, System.ComponentModel.ISupportInitialize).BeginInit()
    Me.SuspendLayout()
    '
    'gbResult
    '
    resources.ApplyResources(Me.gbResult, "gbResult")
    '
    'fgResult
    '
    Me.fgResult.Rows.Count = 3
    Me.fgResult.Rows.DefaultSize = 17
    resources.ApplyResources(Me.fgResult, "fgResult")
    Me.fgResult.StyleInfo = resources.GetString("fgResult.StyleInfo")
    Me.fgResult.Tree.Column = 0
    Me.fgResult.Tree.Style = C1.Win.C1FlexGrid.TreeStyleFlags.None
    '
    'szDialog
    '
    Me.szDialog.AutoSizeMode = C1.Win.C1Sizer.AutoSizeEnum.None
    Me.szDialog.Controls.Add(Me.gbInfos)
    Me.szDialog.GridDefinition = resources.GetString("szDialog.GridDefinition")
    resources.ApplyResources(Me.szDialog, "szDialog")
    Me.szDialog.Controls.SetChildIndex(Me.btClose, 0)
    Me.szDialog.Controls.SetChildIndex(Me.btPrint, 0)
    Me.szDialog.Controls.SetChildIndex(Me.gbResult, 0)
    Me.szDialog.Controls.SetChildIndex(Me.gbInfos, 0)
    '
    'btClose
    '
    resources.ApplyResources(Me.btClose, "btClose")
    '
    'btPrint
    '
    resources.ApplyResources(Me.btPrint, "btPrint")
    '
    'gbInfos
    '
    Me.gbInfos.Controls.Add(Me.Label1)
    Me.gbInfos.Controls.Add(Me.lblMag)
    Me.gbInfos.Controls.Add(Me.lblShowPeriode)
    Me.gbInfos.Controls.Add(Me.lblPeriode)
    Me.gbInfos.Controls.Add(Me.lblNomVendeur)
    Me.gbInfos.Controls.Add(Me.lblVendeur)
    Me.gbInfos.ForeColor = System.Drawing.SystemColors.ControlText
    resources.ApplyResources(Me.gbInfos, "gbInfos")
    Me.gbInfos.Name = "gbInfos"
    Me.gbInfos.TabStop = False
    '
    'Label1
    '
    Me.Label1.ForeColor = System.Drawing.Color.Blue
    resources.ApplyResources(Me.Label1, "Label1")
    Me.Label1.Name = "Label1"
    '
    'lblMag
    '
    Me.lblMag.ForeColor = System.Drawing.SystemColors.ControlText
    resources.ApplyResources(Me.lblMag, "lblMag")
    Me.lblMag.Name = "lblMag"
    '
    'lblShowPeriode
    '
    Me.lblShowPeriode.ForeColor = System.Drawing.SystemColors.ControlText
    resources.ApplyResources(Me.lblShowPeriode, "lblShowPeriode")
    Me.lblShowPeriode.Name = "lblShowPeriode"
    '
    'lblPeriode
    '
    Me.lblPeriode.ForeColor = System.Drawing.Color.Blue
    resources.ApplyResources(Me.lblPeriode, "lblPeriode")
    Me.lblPeriode.Name = "lblPeriode"
    '
    'lblNomVendeur
    '
    Me.lblNomVendeur.ForeColor = System.Drawing.SystemColors.ControlText
    resources.ApplyResources(Me.lblNomVendeur, "lblNomVendeur")
    Me.lblNomVendeur.Name = "lblNomVendeur"
    '
    'lblVendeur
    '
    Me.lblVendeur.ForeColor = System.Drawing.Color.Blue
    resources.ApplyResources(Me.lblVendeur, "lblVendeur")
    Me.lblVendeur.Name = "lblVendeur"
    '
    'dvStatDetailCAVendeur
    '
    Me.dvStatDetailCAVendeur.BindingContextCtrl = Me
    Me.dvStatDetailCAVendeur.DataSet = Me.DSDetailCAVendeur
    Me.dvStatDetailCAVendeur.TableName = ""
    Me.dvStatDetailCAVendeur.TableViewName = ""
    '
    'DSDetailCAVendeur
    '
    Me.DSDetailCAVendeur.BindingContextCtrl = Me
    Me.DSDetailCAVendeur.DataLibrary = "slDataLibrary"
    Me.DSDetailCAVendeur.DataLibraryUrl = ""
    Me.DSDetailCAVendeur.DataSetDef = "DSStatDetailCAVendeur"
    Me.DSDetailCAVendeur.FillOnRequest = False
    Me.DSDetailCAVendeur.Locale = New System.Globalization.CultureInfo("fr-FR")
    Me.DSDetailCAVendeur.Name = "DSDetailCAVendeur"
    Me.DSDetailCAVendeur.SchemaClassName = "Syvoza.slDataLibrary.DataClass"
    Me.DSDetailCAVendeur.SchemaDef = Nothing
    '
    'frmSyntCAVendeurDetail
    '
    Me.BackgroundColor = System.Drawing.Color.FromArgb(CType(CType(192, Byte), Integer), CType(CType(192, Byte), Integer), CType(CType(255, Byte), Integer))
    resources.ApplyResources(Me, "$this")
    Me.Name = "frmSyntCAVendeurDetail"
    Me.VisualStyleHolder = CType(2, C1.Win.C1Ribbon.VisualStyle)
    Me.gbResult.ResumeLayout(False)
    CType(Me.fgResult, System.ComponentModel.ISupportInitialize).EndInit()
    CType(Me.szDialog, System.ComponentModel.ISupportInitialize).EndInit()
    Me.szDialog.ResumeLayout(False)
    CType(Me.C1StatusBar1, System.ComponentModel.ISupportInitialize).EndInit()
    Me.gbInfos.ResumeLayout(False)
    CType(Me.dvStatDetailCAVendeur, System.ComponentModel.ISupportInitialize).EndInit()
    CType(Me.DSDetailCAVendeur, System.ComponentModel.ISupportInitialize).EndInit()
    Me.ResumeLayout(False)
    Me.PerformLayout()

  End Sub

End Class
