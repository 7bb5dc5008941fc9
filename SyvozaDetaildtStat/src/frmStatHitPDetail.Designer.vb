<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmStatHitPDetail
    Inherits slBase.frmBaseDlg

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub
    Friend WithEvents lblMod As System.Windows.Forms.Label
    Friend WithEvents lblTFourn As System.Windows.Forms.Label
    Friend WithEvents lblCoul As System.Windows.Forms.Label
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents lblFourn As System.Windows.Forms.Label
    Friend WithEvents lblSCat As System.Windows.Forms.Label
    Friend WithEvents lblCateg As System.Windows.Forms.Label
    Friend WithEvents Label12 As System.Windows.Forms.Label
    Friend WithEvents btCancel As System.Windows.Forms.Button
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents lblClass As System.Windows.Forms.Label
    Friend WithEvents C1Sizer1 As C1.Win.C1Sizer.C1Sizer
    Friend WithEvents lblTCoul As System.Windows.Forms.Label
    Friend WithEvents fgStat As C1.Win.C1FlexGrid.C1FlexGrid

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmStatHitPDetail))
        Me.lblMod = New System.Windows.Forms.Label
        Me.lblTFourn = New System.Windows.Forms.Label
        Me.lblCoul = New System.Windows.Forms.Label
        Me.Label2 = New System.Windows.Forms.Label
        Me.Label3 = New System.Windows.Forms.Label
        Me.lblFourn = New System.Windows.Forms.Label
        Me.lblTCoul = New System.Windows.Forms.Label
        Me.lblSCat = New System.Windows.Forms.Label
        Me.lblCateg = New System.Windows.Forms.Label
        Me.Label12 = New System.Windows.Forms.Label
        Me.btCancel = New System.Windows.Forms.Button
        Me.Label4 = New System.Windows.Forms.Label
        Me.lblClass = New System.Windows.Forms.Label
        Me.C1Sizer1 = New C1.Win.C1Sizer.C1Sizer
        Me.fgStat = New C1.Win.C1FlexGrid.C1FlexGrid
        CType(Me.C1Sizer1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.C1Sizer1.SuspendLayout()
        CType(Me.fgStat, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'lblMod
        '
        Me.lblMod.ForeColor = System.Drawing.Color.Brown
        resources.ApplyResources(Me.lblMod, "lblMod")
        Me.lblMod.Name = "lblMod"
        '
        'lblTFourn
        '
        Me.lblTFourn.ForeColor = System.Drawing.Color.RoyalBlue
        resources.ApplyResources(Me.lblTFourn, "lblTFourn")
        Me.lblTFourn.Name = "lblTFourn"
        '
        'lblCoul
        '
        Me.lblCoul.ForeColor = System.Drawing.Color.Brown
        resources.ApplyResources(Me.lblCoul, "lblCoul")
        Me.lblCoul.Name = "lblCoul"
        '
        'Label2
        '
        Me.Label2.ForeColor = System.Drawing.Color.RoyalBlue
        resources.ApplyResources(Me.Label2, "Label2")
        Me.Label2.Name = "Label2"
        '
        'Label3
        '
        Me.Label3.ForeColor = System.Drawing.Color.RoyalBlue
        resources.ApplyResources(Me.Label3, "Label3")
        Me.Label3.Name = "Label3"
        '
        'lblFourn
        '
        Me.lblFourn.ForeColor = System.Drawing.Color.Brown
        resources.ApplyResources(Me.lblFourn, "lblFourn")
        Me.lblFourn.Name = "lblFourn"
        '
        'lblTCoul
        '
        Me.lblTCoul.ForeColor = System.Drawing.Color.RoyalBlue
        resources.ApplyResources(Me.lblTCoul, "lblTCoul")
        Me.lblTCoul.Name = "lblTCoul"
        '
        'lblSCat
        '
        Me.lblSCat.ForeColor = System.Drawing.Color.Brown
        resources.ApplyResources(Me.lblSCat, "lblSCat")
        Me.lblSCat.Name = "lblSCat"
        '
        'lblCateg
        '
        Me.lblCateg.ForeColor = System.Drawing.Color.Brown
        resources.ApplyResources(Me.lblCateg, "lblCateg")
        Me.lblCateg.Name = "lblCateg"
        '
        'Label12
        '
        Me.Label12.ForeColor = System.Drawing.Color.RoyalBlue
        resources.ApplyResources(Me.Label12, "Label12")
        Me.Label12.Name = "Label12"
        '
        'btCancel
        '
        Me.btCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        resources.ApplyResources(Me.btCancel, "btCancel")
        Me.btCancel.Name = "btCancel"
        '
        'Label4
        '
        Me.Label4.ForeColor = System.Drawing.Color.RoyalBlue
        resources.ApplyResources(Me.Label4, "Label4")
        Me.Label4.Name = "Label4"
        '
        'lblClass
        '
        Me.lblClass.ForeColor = System.Drawing.Color.Brown
        resources.ApplyResources(Me.lblClass, "lblClass")
        Me.lblClass.Name = "lblClass"
        '
        'C1Sizer1
        '
        Me.C1Sizer1.AllowDrop = True
        Me.C1Sizer1.Controls.Add(Me.fgStat)
        Me.C1Sizer1.Controls.Add(Me.btCancel)
        Me.C1Sizer1.Controls.Add(Me.lblMod)
        Me.C1Sizer1.Controls.Add(Me.Label4)
        Me.C1Sizer1.Controls.Add(Me.lblClass)
        Me.C1Sizer1.Controls.Add(Me.lblTFourn)
        Me.C1Sizer1.Controls.Add(Me.lblCoul)
        Me.C1Sizer1.Controls.Add(Me.Label2)
        Me.C1Sizer1.Controls.Add(Me.Label3)
        Me.C1Sizer1.Controls.Add(Me.lblFourn)
        Me.C1Sizer1.Controls.Add(Me.lblTCoul)
        Me.C1Sizer1.Controls.Add(Me.lblSCat)
        Me.C1Sizer1.Controls.Add(Me.lblCateg)
        Me.C1Sizer1.Controls.Add(Me.Label12)
        resources.ApplyResources(Me.C1Sizer1, "C1Sizer1")
        Me.C1Sizer1.GridDefinition = resources.GetString("C1Sizer1.GridDefinition")
        Me.C1Sizer1.Name = "C1Sizer1"
        Me.C1Sizer1.SplitterWidth = 1
        Me.C1Sizer1.TabStop = False
        '
        'fgStat
        '
        Me.fgStat.AllowEditing = False
        Me.fgStat.AllowSorting = C1.Win.C1FlexGrid.AllowSortingEnum.None
        resources.ApplyResources(Me.fgStat, "fgStat")
        Me.fgStat.KeyActionEnter = C1.Win.C1FlexGrid.KeyActionEnum.None
        Me.fgStat.Name = "fgStat"
        Me.fgStat.Rows.Count = 3
        Me.fgStat.Rows.DefaultSize = 17
        Me.fgStat.SelectionMode = C1.Win.C1FlexGrid.SelectionModeEnum.Cell
        Me.fgStat.ShowSortPosition = C1.Win.C1FlexGrid.ShowSortPositionEnum.None
        '
        'frmStatHitPDetail
        '
        resources.ApplyResources(Me, "$this")
        Me.CancelButton = Me.btCancel
        Me.Controls.Add(Me.C1Sizer1)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.Sizable
        Me.Name = "frmStatHitPDetail"
        CType(Me.C1Sizer1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.C1Sizer1.ResumeLayout(False)
        CType(Me.fgStat, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub

End Class
