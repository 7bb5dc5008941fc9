<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmCalculObjCoef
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmCalculObjCoef))
        Me.fgRepart = New C1.Win.C1FlexGrid.C1FlexGrid()
        Me.chkApplyAll = New System.Windows.Forms.CheckBox()
        Me.btOK = New System.Windows.Forms.Button()
        Me.btCancel = New System.Windows.Forms.Button()
        Me.lblTitle = New System.Windows.Forms.Label()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.tbMontant = New C1.Win.C1Input.C1NumericEdit()
        CType(Me.fgRepart, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.tbMontant, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'fgRepart
        '
        Me.fgRepart.AllowDragging = C1.Win.C1FlexGrid.AllowDraggingEnum.None
        Me.fgRepart.AllowResizing = C1.Win.C1FlexGrid.AllowResizingEnum.None
        Me.fgRepart.AllowSorting = C1.Win.C1FlexGrid.AllowSortingEnum.None
        Me.fgRepart.BackColor = System.Drawing.Color.White
        Me.fgRepart.BorderStyle = C1.Win.C1FlexGrid.Util.BaseControls.BorderStyleEnum.FixedSingle
        resources.ApplyResources(Me.fgRepart, "fgRepart")
        Me.fgRepart.Cursor = System.Windows.Forms.Cursors.Default
        Me.fgRepart.HighLight = C1.Win.C1FlexGrid.HighLightEnum.Never
        Me.fgRepart.KeyActionEnter = C1.Win.C1FlexGrid.KeyActionEnum.MoveAcross
        Me.fgRepart.Name = "fgRepart"
        Me.fgRepart.Rows.Count = 2
        Me.fgRepart.Rows.DefaultSize = 17
        Me.fgRepart.ScrollBars = System.Windows.Forms.ScrollBars.None
        Me.fgRepart.SelectionMode = C1.Win.C1FlexGrid.SelectionModeEnum.Cell
        Me.fgRepart.ShowSortPosition = C1.Win.C1FlexGrid.ShowSortPositionEnum.None
        Me.fgRepart.StyleInfo = resources.GetString("fgRepart.StyleInfo")
        '
        'chkApplyAll
        '
        resources.ApplyResources(Me.chkApplyAll, "chkApplyAll")
        Me.chkApplyAll.Name = "chkApplyAll"
        Me.chkApplyAll.UseVisualStyleBackColor = True
        '
        'btOK
        '
        Me.btOK.DialogResult = System.Windows.Forms.DialogResult.OK
        resources.ApplyResources(Me.btOK, "btOK")
        Me.btOK.Name = "btOK"
        Me.btOK.UseVisualStyleBackColor = True
        '
        'btCancel
        '
        Me.btCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        resources.ApplyResources(Me.btCancel, "btCancel")
        Me.btCancel.Name = "btCancel"
        Me.btCancel.UseVisualStyleBackColor = True
        '
        'lblTitle
        '
        resources.ApplyResources(Me.lblTitle, "lblTitle")
        Me.lblTitle.Name = "lblTitle"
        '
        'Label2
        '
        resources.ApplyResources(Me.Label2, "Label2")
        Me.Label2.Name = "Label2"
        '
        'tbMontant
        '
        resources.ApplyResources(Me.tbMontant, "tbMontant")
        Me.tbMontant.Name = "tbMontant"
        '
        'frmCalculObjCoef
        '
        resources.ApplyResources(Me, "$this")
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackgroundColor = System.Drawing.Color.FromArgb(CType(CType(192, Byte), Integer), CType(CType(192, Byte), Integer), CType(CType(255, Byte), Integer))
        Me.Controls.Add(Me.tbMontant)
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.lblTitle)
        Me.Controls.Add(Me.btCancel)
        Me.Controls.Add(Me.btOK)
        Me.Controls.Add(Me.chkApplyAll)
        Me.Controls.Add(Me.fgRepart)
        Me.KeepDialogPosition = False
        Me.Name = "frmCalculObjCoef"
        CType(Me.fgRepart, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.tbMontant, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

    Friend WithEvents fgRepart As C1.Win.C1FlexGrid.C1FlexGrid
    Friend WithEvents chkApplyAll As System.Windows.Forms.CheckBox
    Friend WithEvents btOK As System.Windows.Forms.Button
    Friend WithEvents btCancel As System.Windows.Forms.Button
    Friend WithEvents lblTitle As System.Windows.Forms.Label
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents tbMontant As C1.Win.C1Input.C1NumericEdit
End Class
