<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmFilterHitP
    Inherits Syvoza.slBase.frmBaseDlg

    'Form Remplace la méthode Dispose pour nettoyer la liste des composants.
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

    'Requise par le Concepteur Windows Form
    Private components As System.ComponentModel.IContainer

    'REMARQUE : la procédure suivante est requise par le Concepteur Windows Form
    'Elle peut être modifiée à l'aide du Concepteur Windows Form.  
    'Ne la modifiez pas à l'aide de l'éditeur de code.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmFilterHitP))
        Me.GroupBox2 = New System.Windows.Forms.GroupBox()
        Me.cbSCat = New Syvoza.slCommun.cComboAutoComplete(Me.components)
        Me.lblScat = New System.Windows.Forms.Label()
        Me.cbCat = New Syvoza.slCommun.cComboAutoComplete(Me.components)
        Me.cbFourn = New Syvoza.slCommun.cComboAutoComplete(Me.components)
        Me.cbCrit = New Syvoza.slCommun.cComboAutoComplete(Me.components)
        Me.lblCrit = New System.Windows.Forms.Label()
        Me.lblCat = New System.Windows.Forms.Label()
        Me.lblFourn = New System.Windows.Forms.Label()
        Me.gbNbLignes = New System.Windows.Forms.GroupBox()
        Me.rbTopn = New System.Windows.Forms.RadioButton()
        Me.rbAfficherTout = New System.Windows.Forms.RadioButton()
        Me.tbTopn = New C1.Win.C1Input.C1TextBox()
        Me.btCancel = New System.Windows.Forms.Button()
        Me.btOK = New System.Windows.Forms.Button()
        Me.DSStatAVHitParadeFilter = New C1.Data.C1DataSet()
        Me.dvFourn = New C1.Data.C1DataView()
        Me.dvCat = New C1.Data.C1DataView()
        Me.dvCrit = New C1.Data.C1DataView()
        Me.dvSCat = New C1.Data.C1DataView()
        Me.GroupBox2.SuspendLayout()
        CType(Me.cbSCat, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.cbCat, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.cbFourn, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.cbCrit, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.gbNbLignes.SuspendLayout()
        CType(Me.tbTopn, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.DSStatAVHitParadeFilter, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.dvFourn, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.dvCat, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.dvCrit, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.dvSCat, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'GroupBox2
        '
        Me.GroupBox2.Controls.Add(Me.cbSCat)
        Me.GroupBox2.Controls.Add(Me.lblScat)
        Me.GroupBox2.Controls.Add(Me.cbCat)
        Me.GroupBox2.Controls.Add(Me.cbFourn)
        Me.GroupBox2.Controls.Add(Me.cbCrit)
        Me.GroupBox2.Controls.Add(Me.lblCrit)
        Me.GroupBox2.Controls.Add(Me.lblCat)
        Me.GroupBox2.Controls.Add(Me.lblFourn)
        Me.GroupBox2.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.GroupBox2.ForeColor = System.Drawing.SystemColors.ActiveCaption
        resources.ApplyResources(Me.GroupBox2, "GroupBox2")
        Me.GroupBox2.Name = "GroupBox2"
        Me.GroupBox2.TabStop = False
        '
        'cbSCat
        '
        Me.cbSCat.AddItemSeparator = Global.Microsoft.VisualBasic.ChrW(59)
        Me.cbSCat.AutoCompletion = True
        resources.ApplyResources(Me.cbSCat, "cbSCat")
        Me.cbSCat.CaptionHeight = 17
        Me.cbSCat.CaptionVisible = False
        Me.cbSCat.CharacterCasing = System.Windows.Forms.CharacterCasing.Normal
        Me.cbSCat.ColumnCaptionHeight = 17
        Me.cbSCat.ColumnFooterHeight = 17
        Me.cbSCat.ColumnHeaders = False
        Me.cbSCat.ContentHeight = 15
        Me.cbSCat.DeadAreaBackColor = System.Drawing.Color.Empty
        Me.cbSCat.EditorBackColor = System.Drawing.SystemColors.Window
        Me.cbSCat.EditorFont = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cbSCat.EditorForeColor = System.Drawing.SystemColors.WindowText
        Me.cbSCat.EditorHeight = 15
        Me.cbSCat.ExtendRightColumn = True
        Me.cbSCat.Images.Add(CType(resources.GetObject("cbSCat.Images"), System.Drawing.Image))
        Me.cbSCat.ItemHeight = 15
        Me.cbSCat.LimitToList = True
        Me.cbSCat.MatchEntryTimeout = CType(2000, Long)
        Me.cbSCat.MaxDropDownItems = CType(5, Short)
        Me.cbSCat.MaxLength = 32767
        Me.cbSCat.MouseCursor = System.Windows.Forms.Cursors.Default
        Me.cbSCat.Name = "cbSCat"
        Me.cbSCat.RowSubDividerColor = System.Drawing.Color.DarkGray
        Me.cbSCat.RowTracking = False
        Me.cbSCat.SuperBack = True
        Me.cbSCat.PropBag = resources.GetString("cbSCat.PropBag")
        '
        'lblScat
        '
        Me.lblScat.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.lblScat.ForeColor = System.Drawing.SystemColors.ControlText
        resources.ApplyResources(Me.lblScat, "lblScat")
        Me.lblScat.Name = "lblScat"
        '
        'cbCat
        '
        Me.cbCat.AddItemSeparator = Global.Microsoft.VisualBasic.ChrW(59)
        Me.cbCat.AutoCompletion = True
        resources.ApplyResources(Me.cbCat, "cbCat")
        Me.cbCat.CaptionHeight = 17
        Me.cbCat.CaptionVisible = False
        Me.cbCat.CharacterCasing = System.Windows.Forms.CharacterCasing.Normal
        Me.cbCat.ColumnCaptionHeight = 17
        Me.cbCat.ColumnFooterHeight = 17
        Me.cbCat.ColumnHeaders = False
        Me.cbCat.ContentHeight = 15
        Me.cbCat.DeadAreaBackColor = System.Drawing.Color.Empty
        Me.cbCat.EditorBackColor = System.Drawing.SystemColors.Window
        Me.cbCat.EditorFont = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cbCat.EditorForeColor = System.Drawing.SystemColors.WindowText
        Me.cbCat.EditorHeight = 15
        Me.cbCat.ExtendRightColumn = True
        Me.cbCat.Images.Add(CType(resources.GetObject("cbCat.Images"), System.Drawing.Image))
        Me.cbCat.ItemHeight = 15
        Me.cbCat.LimitToList = True
        Me.cbCat.MatchEntryTimeout = CType(2000, Long)
        Me.cbCat.MaxDropDownItems = CType(5, Short)
        Me.cbCat.MaxLength = 32767
        Me.cbCat.MouseCursor = System.Windows.Forms.Cursors.Default
        Me.cbCat.Name = "cbCat"
        Me.cbCat.RowSubDividerColor = System.Drawing.Color.DarkGray
        Me.cbCat.RowTracking = False
        Me.cbCat.SuperBack = True
        Me.cbCat.PropBag = resources.GetString("cbCat.PropBag")
        '
        'cbFourn
        '
        Me.cbFourn.AddItemSeparator = Global.Microsoft.VisualBasic.ChrW(59)
        Me.cbFourn.AutoCompletion = True
        resources.ApplyResources(Me.cbFourn, "cbFourn")
        Me.cbFourn.CaptionHeight = 17
        Me.cbFourn.CaptionVisible = False
        Me.cbFourn.CharacterCasing = System.Windows.Forms.CharacterCasing.Normal
        Me.cbFourn.ColumnCaptionHeight = 17
        Me.cbFourn.ColumnFooterHeight = 17
        Me.cbFourn.ColumnHeaders = False
        Me.cbFourn.ContentHeight = 15
        Me.cbFourn.DeadAreaBackColor = System.Drawing.Color.Empty
        Me.cbFourn.EditorBackColor = System.Drawing.SystemColors.Window
        Me.cbFourn.EditorFont = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cbFourn.EditorForeColor = System.Drawing.SystemColors.WindowText
        Me.cbFourn.EditorHeight = 15
        Me.cbFourn.ExtendRightColumn = True
        Me.cbFourn.Images.Add(CType(resources.GetObject("cbFourn.Images"), System.Drawing.Image))
        Me.cbFourn.ItemHeight = 15
        Me.cbFourn.LimitToList = True
        Me.cbFourn.MatchEntryTimeout = CType(2000, Long)
        Me.cbFourn.MaxDropDownItems = CType(5, Short)
        Me.cbFourn.MaxLength = 32767
        Me.cbFourn.MouseCursor = System.Windows.Forms.Cursors.Default
        Me.cbFourn.Name = "cbFourn"
        Me.cbFourn.RowSubDividerColor = System.Drawing.Color.DarkGray
        Me.cbFourn.RowTracking = False
        Me.cbFourn.SuperBack = True
        Me.cbFourn.PropBag = resources.GetString("cbFourn.PropBag")
        '
        'cbCrit
        '
        Me.cbCrit.AddItemSeparator = Global.Microsoft.VisualBasic.ChrW(59)
        Me.cbCrit.AutoCompletion = True
        resources.ApplyResources(Me.cbCrit, "cbCrit")
        Me.cbCrit.CaptionHeight = 17
        Me.cbCrit.CaptionVisible = False
        Me.cbCrit.CharacterCasing = System.Windows.Forms.CharacterCasing.Normal
        Me.cbCrit.ColumnCaptionHeight = 17
        Me.cbCrit.ColumnFooterHeight = 17
        Me.cbCrit.ColumnHeaders = False
        Me.cbCrit.ContentHeight = 15
        Me.cbCrit.DeadAreaBackColor = System.Drawing.Color.Empty
        Me.cbCrit.EditorBackColor = System.Drawing.SystemColors.Window
        Me.cbCrit.EditorFont = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cbCrit.EditorForeColor = System.Drawing.SystemColors.WindowText
        Me.cbCrit.EditorHeight = 15
        Me.cbCrit.ExtendRightColumn = True
        Me.cbCrit.Images.Add(CType(resources.GetObject("cbCrit.Images"), System.Drawing.Image))
        Me.cbCrit.ItemHeight = 15
        Me.cbCrit.LimitToList = True
        Me.cbCrit.MatchEntryTimeout = CType(2000, Long)
        Me.cbCrit.MaxDropDownItems = CType(5, Short)
        Me.cbCrit.MaxLength = 32767
        Me.cbCrit.MouseCursor = System.Windows.Forms.Cursors.Default
        Me.cbCrit.Name = "cbCrit"
        Me.cbCrit.RowSubDividerColor = System.Drawing.Color.DarkGray
        Me.cbCrit.RowTracking = False
        Me.cbCrit.SuperBack = True
        Me.cbCrit.PropBag = resources.GetString("cbCrit.PropBag")
        '
        'lblCrit
        '
        Me.lblCrit.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.lblCrit.ForeColor = System.Drawing.SystemColors.ControlText
        resources.ApplyResources(Me.lblCrit, "lblCrit")
        Me.lblCrit.Name = "lblCrit"
        '
        'lblCat
        '
        Me.lblCat.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.lblCat.ForeColor = System.Drawing.SystemColors.ControlText
        resources.ApplyResources(Me.lblCat, "lblCat")
        Me.lblCat.Name = "lblCat"
        '
        'lblFourn
        '
        Me.lblFourn.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.lblFourn.ForeColor = System.Drawing.SystemColors.ControlText
        resources.ApplyResources(Me.lblFourn, "lblFourn")
        Me.lblFourn.Name = "lblFourn"
        '
        'gbNbLignes
        '
        Me.gbNbLignes.Controls.Add(Me.rbTopn)
        Me.gbNbLignes.Controls.Add(Me.rbAfficherTout)
        Me.gbNbLignes.Controls.Add(Me.tbTopn)
        Me.gbNbLignes.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.gbNbLignes.ForeColor = System.Drawing.SystemColors.ActiveCaption
        resources.ApplyResources(Me.gbNbLignes, "gbNbLignes")
        Me.gbNbLignes.Name = "gbNbLignes"
        Me.gbNbLignes.TabStop = False
        '
        'rbTopn
        '
        Me.rbTopn.Checked = True
        resources.ApplyResources(Me.rbTopn, "rbTopn")
        Me.rbTopn.ForeColor = System.Drawing.SystemColors.ControlText
        Me.rbTopn.Name = "rbTopn"
        Me.rbTopn.TabStop = True
        '
        'rbAfficherTout
        '
        resources.ApplyResources(Me.rbAfficherTout, "rbAfficherTout")
        Me.rbAfficherTout.ForeColor = System.Drawing.SystemColors.ControlText
        Me.rbAfficherTout.Name = "rbAfficherTout"
        '
        'tbTopn
        '
        Me.tbTopn.DataType = GetType(Short)
        resources.ApplyResources(Me.tbTopn, "tbTopn")
        Me.tbTopn.Name = "tbTopn"
        '
        'btCancel
        '
        Me.btCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        resources.ApplyResources(Me.btCancel, "btCancel")
        Me.btCancel.Name = "btCancel"
        '
        'btOK
        '
        Me.btOK.DialogResult = System.Windows.Forms.DialogResult.OK
        resources.ApplyResources(Me.btOK, "btOK")
        Me.btOK.Name = "btOK"
        '
        'DSStatAVHitParadeFilter
        '
        Me.DSStatAVHitParadeFilter.DataLibrary = "slDataLibrary"
        Me.DSStatAVHitParadeFilter.DataLibraryUrl = ""
        Me.DSStatAVHitParadeFilter.DataSetDef = "DSStatAVHitParadeFilter"
        Me.DSStatAVHitParadeFilter.FillOnRequest = False
        Me.DSStatAVHitParadeFilter.Locale = New System.Globalization.CultureInfo("fr-FR")
        Me.DSStatAVHitParadeFilter.Name = "DSStatAVHitParadeFilter"
        Me.DSStatAVHitParadeFilter.SchemaClassName = "Syvoza.slDataLibrary.DataClass"
        Me.DSStatAVHitParadeFilter.SchemaDef = Nothing
        '
        'dvFourn
        '
        Me.dvFourn.AllowDelete = False
        Me.dvFourn.AutoRefresh = False
        Me.dvFourn.DataSet = Me.DSStatAVHitParadeFilter
        Me.dvFourn.Sort = "raison_sociale"
        Me.dvFourn.TableName = ""
        Me.dvFourn.TableViewName = "FournMagSimple"
        '
        'dvCat
        '
        Me.dvCat.AllowDelete = False
        Me.dvCat.AutoRefresh = False
        Me.dvCat.DataSet = Me.DSStatAVHitParadeFilter
        Me.dvCat.Sort = "nom"
        Me.dvCat.TableName = ""
        Me.dvCat.TableViewName = "Categorie"
        '
        'dvCrit
        '
        Me.dvCrit.AllowDelete = False
        Me.dvCrit.AutoRefresh = False
        Me.dvCrit.DataSet = Me.DSStatAVHitParadeFilter
        Me.dvCrit.Sort = "nom"
        Me.dvCrit.TableName = ""
        Me.dvCrit.TableViewName = "Critere"
        '
        'dvSCat
        '
        Me.dvSCat.AllowDelete = False
        Me.dvSCat.DataSet = Me.DSStatAVHitParadeFilter
        Me.dvSCat.Sort = "nom"
        Me.dvSCat.TableName = ""
        Me.dvSCat.TableViewName = "SousCategorie"
        '
        'frmFilterHitP
        '
        resources.ApplyResources(Me, "$this")
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackgroundColor = System.Drawing.Color.FromArgb(CType(CType(170, Byte), Integer), CType(CType(174, Byte), Integer), CType(CType(181, Byte), Integer))
        Me.Controls.Add(Me.GroupBox2)
        Me.Controls.Add(Me.gbNbLignes)
        Me.Controls.Add(Me.btCancel)
        Me.Controls.Add(Me.btOK)
        Me.Name = "frmFilterHitP"
        Me.VisualStyleHolder = C1.Win.C1Ribbon.VisualStyle.Office2007Silver
        Me.GroupBox2.ResumeLayout(False)
        Me.GroupBox2.PerformLayout()
        CType(Me.cbSCat, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.cbCat, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.cbFourn, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.cbCrit, System.ComponentModel.ISupportInitialize).EndInit()
        Me.gbNbLignes.ResumeLayout(False)
        CType(Me.tbTopn, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.DSStatAVHitParadeFilter, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.dvFourn, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.dvCat, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.dvCrit, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.dvSCat, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents GroupBox2 As GroupBox
    Friend WithEvents lblCrit As Label
    Friend WithEvents lblCat As Label
    Friend WithEvents lblFourn As Label
    Friend WithEvents gbNbLignes As GroupBox
    Friend WithEvents rbTopn As RadioButton
    Friend WithEvents rbAfficherTout As RadioButton
    Friend WithEvents tbTopn As C1.Win.C1Input.C1TextBox
    Friend WithEvents btCancel As Button
    Friend WithEvents btOK As Button
    Friend WithEvents cbCrit As slCommun.cComboAutoComplete
    Friend WithEvents DSStatAVHitParadeFilter As C1.Data.C1DataSet
    Friend WithEvents dvFourn As C1.Data.C1DataView
    Friend WithEvents dvCat As C1.Data.C1DataView
    Friend WithEvents dvCrit As C1.Data.C1DataView
    Friend WithEvents cbCat As slCommun.cComboAutoComplete
    Friend WithEvents cbFourn As slCommun.cComboAutoComplete
    Friend WithEvents cbSCat As slCommun.cComboAutoComplete
    Friend WithEvents lblScat As Label
    Friend WithEvents dvSCat As C1.Data.C1DataView
End Class
