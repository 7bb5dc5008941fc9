Imports System.Globalization
Imports C1.Win.C1FlexGrid
Imports C1.Win.C1Ribbon
Imports System.Math


<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmCalculObj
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

    'REMARQUE : la procédure suivante est requise par le Concepteur Windows Form
    'Elle peut être modifiée à l'aide du Concepteur Windows Form.  
    'Ne la modifiez pas à l'aide de l'éditeur de code.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmCalculObj))
        Me.lblMoisT = New System.Windows.Forms.Label()
        Me.lblMagT = New System.Windows.Forms.Label()
        Me.lblMois = New System.Windows.Forms.Label()
        Me.lblMag = New System.Windows.Forms.Label()
        Me.gbRef = New System.Windows.Forms.GroupBox()
        Me.gbAnneeRef = New System.Windows.Forms.GroupBox()
        Me.rbN1 = New System.Windows.Forms.RadioButton()
        Me.rbN2 = New System.Windows.Forms.RadioButton()
        Me.tbPourcent = New C1.Win.C1Input.C1NumericEdit()
        Me.tbMontant = New C1.Win.C1Input.C1NumericEdit()
        Me.rbPourcent = New System.Windows.Forms.RadioButton()
        Me.rbMontant = New System.Windows.Forms.RadioButton()
        Me.gbRepart = New System.Windows.Forms.GroupBox()
        Me.pnlCoefTable = New System.Windows.Forms.Panel()
        Me.fgRepart = New C1.Win.C1FlexGrid.C1FlexGrid()
        Me.lblRepartExplMois = New System.Windows.Forms.Label()
        Me.btReportYear = New System.Windows.Forms.Button()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.btReportMonth = New System.Windows.Forms.Button()
        Me.lblEnterCoef = New System.Windows.Forms.Label()
        Me.chkKeepCoef = New System.Windows.Forms.CheckBox()
        Me.btCancel = New System.Windows.Forms.Button()
        Me.btOK = New System.Windows.Forms.Button()
        Me.lblAnnee = New System.Windows.Forms.Label()
        Me.lblAnneeT = New System.Windows.Forms.Label()
        Me.DSStatCAJourSem = New C1.Data.C1DataSet()
        Me.dvStatCAJourSem = New C1.Data.C1DataView()
        Me.chkRepartJourMois = New System.Windows.Forms.CheckBox()
        Me.gbRef.SuspendLayout()
        Me.gbAnneeRef.SuspendLayout()
        CType(Me.tbPourcent, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.tbMontant, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.gbRepart.SuspendLayout()
        Me.pnlCoefTable.SuspendLayout()
        CType(Me.fgRepart, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.DSStatCAJourSem, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.dvStatCAJourSem, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'lblMoisT
        '
        resources.ApplyResources(Me.lblMoisT, "lblMoisT")
        Me.lblMoisT.Name = "lblMoisT"
        '
        'lblMagT
        '
        resources.ApplyResources(Me.lblMagT, "lblMagT")
        Me.lblMagT.Name = "lblMagT"
        '
        'lblMois
        '
        resources.ApplyResources(Me.lblMois, "lblMois")
        Me.lblMois.Name = "lblMois"
        '
        'lblMag
        '
        resources.ApplyResources(Me.lblMag, "lblMag")
        Me.lblMag.Name = "lblMag"
        '
        'gbRef
        '
        Me.gbRef.Controls.Add(Me.gbAnneeRef)
        Me.gbRef.Controls.Add(Me.tbPourcent)
        Me.gbRef.Controls.Add(Me.tbMontant)
        Me.gbRef.Controls.Add(Me.rbPourcent)
        Me.gbRef.Controls.Add(Me.rbMontant)
        Me.gbRef.FlatStyle = System.Windows.Forms.FlatStyle.System
        resources.ApplyResources(Me.gbRef, "gbRef")
        Me.gbRef.Name = "gbRef"
        Me.gbRef.TabStop = False
        '
        'gbAnneeRef
        '
        Me.gbAnneeRef.Controls.Add(Me.rbN1)
        Me.gbAnneeRef.Controls.Add(Me.rbN2)
        resources.ApplyResources(Me.gbAnneeRef, "gbAnneeRef")
        Me.gbAnneeRef.Name = "gbAnneeRef"
        Me.gbAnneeRef.TabStop = False
        '
        'rbN1
        '
        resources.ApplyResources(Me.rbN1, "rbN1")
        Me.rbN1.Checked = True
        Me.rbN1.Name = "rbN1"
        Me.rbN1.TabStop = True
        Me.rbN1.UseVisualStyleBackColor = True
        '
        'rbN2
        '
        resources.ApplyResources(Me.rbN2, "rbN2")
        Me.rbN2.Name = "rbN2"
        Me.rbN2.UseVisualStyleBackColor = True
        '
        'tbPourcent
        '
        resources.ApplyResources(Me.tbPourcent, "tbPourcent")
        Me.tbPourcent.Name = "tbPourcent"
        '
        'tbMontant
        '
        resources.ApplyResources(Me.tbMontant, "tbMontant")
        Me.tbMontant.Name = "tbMontant"
        '
        'rbPourcent
        '
        resources.ApplyResources(Me.rbPourcent, "rbPourcent")
        Me.rbPourcent.Name = "rbPourcent"
        Me.rbPourcent.UseVisualStyleBackColor = True
        '
        'rbMontant
        '
        resources.ApplyResources(Me.rbMontant, "rbMontant")
        Me.rbMontant.Checked = True
        Me.rbMontant.Name = "rbMontant"
        Me.rbMontant.TabStop = True
        Me.rbMontant.UseVisualStyleBackColor = True
        '
        'gbRepart
        '
        Me.gbRepart.Controls.Add(Me.pnlCoefTable)
        Me.gbRepart.Controls.Add(Me.chkKeepCoef)
        resources.ApplyResources(Me.gbRepart, "gbRepart")
        Me.gbRepart.Name = "gbRepart"
        Me.gbRepart.TabStop = False
        '
        'pnlCoefTable
        '
        Me.pnlCoefTable.Controls.Add(Me.fgRepart)
        Me.pnlCoefTable.Controls.Add(Me.lblRepartExplMois)
        Me.pnlCoefTable.Controls.Add(Me.btReportYear)
        Me.pnlCoefTable.Controls.Add(Me.Label2)
        Me.pnlCoefTable.Controls.Add(Me.btReportMonth)
        Me.pnlCoefTable.Controls.Add(Me.lblEnterCoef)
        resources.ApplyResources(Me.pnlCoefTable, "pnlCoefTable")
        Me.pnlCoefTable.Name = "pnlCoefTable"
        '
        'fgRepart
        '
        Me.fgRepart.AllowDragging = C1.Win.C1FlexGrid.AllowDraggingEnum.None
        Me.fgRepart.AllowResizing = C1.Win.C1FlexGrid.AllowResizingEnum.None
        Me.fgRepart.AllowSorting = C1.Win.C1FlexGrid.AllowSortingEnum.None
        Me.fgRepart.BackColor = System.Drawing.Color.White
        Me.fgRepart.BorderStyle = C1.Win.C1FlexGrid.Util.BaseControls.BorderStyleEnum.FixedSingle
        resources.ApplyResources(Me.fgRepart, "fgRepart")
        Me.fgRepart.HighLight = C1.Win.C1FlexGrid.HighLightEnum.WithFocus
        Me.fgRepart.KeyActionEnter = C1.Win.C1FlexGrid.KeyActionEnum.MoveAcross
        Me.fgRepart.Name = "fgRepart"
        Me.fgRepart.Rows.Count = 4
        Me.fgRepart.Rows.DefaultSize = 17
        Me.fgRepart.Rows.Frozen = 2
        Me.fgRepart.ScrollBars = System.Windows.Forms.ScrollBars.None
        Me.fgRepart.SelectionMode = C1.Win.C1FlexGrid.SelectionModeEnum.Cell
        Me.fgRepart.ShowSortPosition = C1.Win.C1FlexGrid.ShowSortPositionEnum.None
        Me.fgRepart.StyleInfo = resources.GetString("fgRepart.StyleInfo")
        '
        'lblRepartExplMois
        '
        resources.ApplyResources(Me.lblRepartExplMois, "lblRepartExplMois")
        Me.lblRepartExplMois.Name = "lblRepartExplMois"
        '
        'btReportYear
        '
        resources.ApplyResources(Me.btReportYear, "btReportYear")
        Me.btReportYear.Name = "btReportYear"
        Me.tTip.SetToolTip(Me.btReportYear, resources.GetString("btReportYear.ToolTip"))
        Me.btReportYear.UseVisualStyleBackColor = True
        '
        'Label2
        '
        resources.ApplyResources(Me.Label2, "Label2")
        Me.Label2.Name = "Label2"
        '
        'btReportMonth
        '
        resources.ApplyResources(Me.btReportMonth, "btReportMonth")
        Me.btReportMonth.Name = "btReportMonth"
        Me.tTip.SetToolTip(Me.btReportMonth, resources.GetString("btReportMonth.ToolTip"))
        Me.btReportMonth.UseVisualStyleBackColor = True
        '
        'lblEnterCoef
        '
        resources.ApplyResources(Me.lblEnterCoef, "lblEnterCoef")
        Me.lblEnterCoef.Name = "lblEnterCoef"
        '
        'chkKeepCoef
        '
        resources.ApplyResources(Me.chkKeepCoef, "chkKeepCoef")
        Me.chkKeepCoef.Name = "chkKeepCoef"
        Me.chkKeepCoef.UseVisualStyleBackColor = True
        '
        'btCancel
        '
        Me.btCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        resources.ApplyResources(Me.btCancel, "btCancel")
        Me.btCancel.Name = "btCancel"
        Me.btCancel.UseVisualStyleBackColor = True
        '
        'btOK
        '
        Me.btOK.DialogResult = System.Windows.Forms.DialogResult.OK
        resources.ApplyResources(Me.btOK, "btOK")
        Me.btOK.Name = "btOK"
        Me.btOK.UseVisualStyleBackColor = True
        '
        'lblAnnee
        '
        resources.ApplyResources(Me.lblAnnee, "lblAnnee")
        Me.lblAnnee.Name = "lblAnnee"
        '
        'lblAnneeT
        '
        resources.ApplyResources(Me.lblAnneeT, "lblAnneeT")
        Me.lblAnneeT.Name = "lblAnneeT"
        '
        'DSStatCAJourSem
        '
        Me.DSStatCAJourSem.BindingContextCtrl = Me
        Me.DSStatCAJourSem.DataLibrary = "slDataLibrary"
        Me.DSStatCAJourSem.DataLibraryUrl = ""
        Me.DSStatCAJourSem.DataSetDef = "DSStatCAJourSem"
        Me.DSStatCAJourSem.EnforceConstraints = False
        Me.DSStatCAJourSem.FillOnRequest = False
        Me.DSStatCAJourSem.Locale = New System.Globalization.CultureInfo("fr-FR")
        Me.DSStatCAJourSem.Name = "DSStatCAJourSem"
        Me.DSStatCAJourSem.SchemaClassName = "Syvoza.slDataLibrary.DataClass"
        Me.DSStatCAJourSem.SchemaDef = Nothing
        '
        'dvStatCAJourSem
        '
        Me.dvStatCAJourSem.AllowAddNew = False
        Me.dvStatCAJourSem.AllowDelete = False
        Me.dvStatCAJourSem.BindingContextCtrl = Me
        Me.dvStatCAJourSem.DataSet = Me.DSStatCAJourSem
        Me.dvStatCAJourSem.ReadOnly = True
        Me.dvStatCAJourSem.TableName = ""
        Me.dvStatCAJourSem.TableViewName = "StatCAJourSem"
        '
        'chkRepartJourMois
        '
        resources.ApplyResources(Me.chkRepartJourMois, "chkRepartJourMois")
        Me.chkRepartJourMois.Name = "chkRepartJourMois"
        Me.tTip.SetToolTip(Me.chkRepartJourMois, resources.GetString("chkRepartJourMois.ToolTip"))
        Me.chkRepartJourMois.UseVisualStyleBackColor = True
        '
        'frmCalculObj
        '
        Me.BackgroundColor = System.Drawing.Color.FromArgb(CType(CType(192, Byte), Integer), CType(CType(192, Byte), Integer), CType(CType(255, Byte), Integer))
        Me.CancelButton = Me.btCancel
        resources.ApplyResources(Me, "$this")
        Me.Controls.Add(Me.chkRepartJourMois)
        Me.Controls.Add(Me.lblAnnee)
        Me.Controls.Add(Me.lblAnneeT)
        Me.Controls.Add(Me.btOK)
        Me.Controls.Add(Me.btCancel)
        Me.Controls.Add(Me.gbRepart)
        Me.Controls.Add(Me.gbRef)
        Me.Controls.Add(Me.lblMag)
        Me.Controls.Add(Me.lblMois)
        Me.Controls.Add(Me.lblMagT)
        Me.Controls.Add(Me.lblMoisT)
        Me.Name = "frmCalculObj"
        Me.gbRef.ResumeLayout(False)
        Me.gbRef.PerformLayout()
        Me.gbAnneeRef.ResumeLayout(False)
        Me.gbAnneeRef.PerformLayout()
        CType(Me.tbPourcent, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.tbMontant, System.ComponentModel.ISupportInitialize).EndInit()
        Me.gbRepart.ResumeLayout(False)
        Me.gbRepart.PerformLayout()
        Me.pnlCoefTable.ResumeLayout(False)
        Me.pnlCoefTable.PerformLayout()
        CType(Me.fgRepart, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.DSStatCAJourSem, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.dvStatCAJourSem, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents lblMoisT As System.Windows.Forms.Label
    Friend WithEvents lblMagT As System.Windows.Forms.Label
    Friend WithEvents lblMois As System.Windows.Forms.Label
    Friend WithEvents lblMag As System.Windows.Forms.Label
    Friend WithEvents gbRef As System.Windows.Forms.GroupBox
    Friend WithEvents tbPourcent As C1.Win.C1Input.C1NumericEdit
    Friend WithEvents tbMontant As C1.Win.C1Input.C1NumericEdit
    Friend WithEvents rbPourcent As System.Windows.Forms.RadioButton
    Friend WithEvents rbMontant As System.Windows.Forms.RadioButton
    Friend WithEvents gbRepart As System.Windows.Forms.GroupBox
    Friend WithEvents fgRepart As C1.Win.C1FlexGrid.C1FlexGrid
    Friend WithEvents btReportMonth As System.Windows.Forms.Button
    Friend WithEvents btReportYear As System.Windows.Forms.Button
    Friend WithEvents lblEnterCoef As System.Windows.Forms.Label
    Friend WithEvents btCancel As System.Windows.Forms.Button
    Friend WithEvents btOK As System.Windows.Forms.Button
    Friend WithEvents lblAnnee As System.Windows.Forms.Label
    Friend WithEvents lblAnneeT As System.Windows.Forms.Label
    Friend WithEvents gbAnneeRef As System.Windows.Forms.GroupBox
    Friend WithEvents rbN1 As System.Windows.Forms.RadioButton
    Friend WithEvents rbN2 As System.Windows.Forms.RadioButton
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents lblRepartExplMois As System.Windows.Forms.Label
    Friend WithEvents DSStatCAJourSem As Global.C1.Data.C1DataSet
    Friend WithEvents dvStatCAJourSem As Global.C1.Data.C1DataView
    Friend WithEvents chkKeepCoef As System.Windows.Forms.CheckBox
    Friend WithEvents pnlCoefTable As System.Windows.Forms.Panel
    Friend WithEvents chkRepartJourMois As System.Windows.Forms.CheckBox
End Class
