Partial Class frmStatConsult
    Inherits slBase.frmBaseDlg

    Public Sub New()
        MyBase.New()
        InitializeComponent()
    End Sub

    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub

    Private components As System.ComponentModel.IContainer

    <System.Diagnostics.DebuggerStepThrough()>
    Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmStatConsult))
        Me.btCancel = New System.Windows.Forms.Button()
        Me.btPrint = New System.Windows.Forms.Button()
        Me.lblMag = New System.Windows.Forms.Label()
        Me.ucCTLStat1 = New Syvoza.Detail.dtStat.ucCTLStat()
        Me.ucDetStatArt1 = New Syvoza.Detail.dtStat.ucDetStatArt()
        Me.C1Sizer1 = New C1.Win.C1Sizer.C1Sizer()
        Me.btChangeDisplayMode = New System.Windows.Forms.Button()
        Me.DSZoomStat = New C1.Data.C1DataSet()
        Me.dvZoomStatV = New C1.Data.C1DataView()
        Me.dvZoomStock = New C1.Data.C1DataView()
        Me.dvZoomStatA = New C1.Data.C1DataView()
        Me.dvZoomStatVVendeur = New C1.Data.C1DataView()
        Me.dvZoomStatVHorsGC = New C1.Data.C1DataView()
        Me.dvZoomStatVGC = New C1.Data.C1DataView()
        Me.btChangeGrouping = New System.Windows.Forms.Button()
        CType(Me.C1Sizer1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.C1Sizer1.SuspendLayout()
        CType(Me.DSZoomStat, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.dvZoomStatV, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.dvZoomStock, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.dvZoomStatA, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.dvZoomStatVVendeur, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.dvZoomStatVHorsGC, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.dvZoomStatVGC, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'btCancel
        '
        Me.btCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        resources.ApplyResources(Me.btCancel, "btCancel")
        Me.btCancel.Name = "btCancel"
        Me.tTip.SetToolTip(Me.btCancel, resources.GetString("btCancel.ToolTip"))
        '
        'btPrint
        '
        resources.ApplyResources(Me.btPrint, "btPrint")
        Me.btPrint.Name = "btPrint"
        '
        'lblMag
        '
        Me.lblMag.ForeColor = System.Drawing.Color.Blue
        resources.ApplyResources(Me.lblMag, "lblMag")
        Me.lblMag.Name = "lblMag"
        '
        'ucCTLStat1
        '
        resources.ApplyResources(Me.ucCTLStat1, "ucCTLStat1")
        Me.ucCTLStat1.Name = "ucCTLStat1"
        '
        'ucDetStatArt1
        '
        resources.ApplyResources(Me.ucDetStatArt1, "ucDetStatArt1")
        Me.ucDetStatArt1.Name = "ucDetStatArt1"
        '
        'C1Sizer1
        '
        Me.C1Sizer1.AllowDrop = True
        Me.C1Sizer1.Controls.Add(Me.btChangeGrouping)
        Me.C1Sizer1.Controls.Add(Me.btChangeDisplayMode)
        Me.C1Sizer1.Controls.Add(Me.btPrint)
        Me.C1Sizer1.Controls.Add(Me.lblMag)
        Me.C1Sizer1.Controls.Add(Me.ucCTLStat1)
        Me.C1Sizer1.Controls.Add(Me.ucDetStatArt1)
        Me.C1Sizer1.Controls.Add(Me.btCancel)
        resources.ApplyResources(Me.C1Sizer1, "C1Sizer1")
        Me.C1Sizer1.GridDefinition = resources.GetString("C1Sizer1.GridDefinition")
        Me.C1Sizer1.Name = "C1Sizer1"
        Me.C1Sizer1.SplitterWidth = 1
        Me.C1Sizer1.TabStop = False
        '
        'btChangeDisplayMode
        '
        resources.ApplyResources(Me.btChangeDisplayMode, "btChangeDisplayMode")
        Me.btChangeDisplayMode.Name = "btChangeDisplayMode"
        '
        'DSZoomStat
        '
        Me.DSZoomStat.BindingContextCtrl = Me
        Me.DSZoomStat.DataLibrary = "slDataLibrary"
        Me.DSZoomStat.DataLibraryUrl = ""
        Me.DSZoomStat.DataSetDef = "DSZoomStat"
        Me.DSZoomStat.EnforceConstraints = False
        Me.DSZoomStat.FillOnRequest = False
        Me.DSZoomStat.Locale = New System.Globalization.CultureInfo("fr-FR")
        Me.DSZoomStat.Name = "DSZoomStat"
        Me.DSZoomStat.SchemaClassName = "Syvoza.slDataLibrary.DataClass"
        Me.DSZoomStat.SchemaDef = Nothing
        '
        'dvZoomStatV
        '
        Me.dvZoomStatV.AllowAddNew = False
        Me.dvZoomStatV.AllowDelete = False
        Me.dvZoomStatV.BindingContextCtrl = Me
        Me.dvZoomStatV.DataSet = Me.DSZoomStat
        Me.dvZoomStatV.Sort = "idMod, idMag, idCoul, idTail, idLong"
        Me.dvZoomStatV.TableName = ""
        Me.dvZoomStatV.TableViewName = "ZoomStatV"
        '
        'dvZoomStock
        '
        Me.dvZoomStock.AllowAddNew = False
        Me.dvZoomStock.AllowDelete = False
        Me.dvZoomStock.BindingContextCtrl = Me
        Me.dvZoomStock.DataSet = Me.DSZoomStat
        Me.dvZoomStock.Sort = "idMod,idArt,idMag"
        Me.dvZoomStock.TableName = ""
        Me.dvZoomStock.TableViewName = "ZoomStock"
        '
        'dvZoomStatA
        '
        Me.dvZoomStatA.AllowAddNew = False
        Me.dvZoomStatA.AllowDelete = False
        Me.dvZoomStatA.BindingContextCtrl = Me
        Me.dvZoomStatA.DataSet = Me.DSZoomStat
        Me.dvZoomStatA.Sort = "idMod, idMag, idCoul, idTail, idLong"
        Me.dvZoomStatA.TableName = ""
        Me.dvZoomStatA.TableViewName = "ZoomStatA"
        '
        'dvZoomStatVVendeur
        '
        Me.dvZoomStatVVendeur.AllowAddNew = False
        Me.dvZoomStatVVendeur.AllowDelete = False
        Me.dvZoomStatVVendeur.BindingContextCtrl = Me
        Me.dvZoomStatVVendeur.DataSet = Me.DSZoomStat
        Me.dvZoomStatVVendeur.Sort = "idMod, idMag, idCoul, idTail, idLong"
        Me.dvZoomStatVVendeur.TableName = ""
        Me.dvZoomStatVVendeur.TableViewName = "ZoomStatVVendeur"
        '
        'dvZoomStatVHorsGC
        '
        Me.dvZoomStatVHorsGC.AllowAddNew = False
        Me.dvZoomStatVHorsGC.AllowDelete = False
        Me.dvZoomStatVHorsGC.BindingContextCtrl = Me
        Me.dvZoomStatVHorsGC.DataSet = Me.DSZoomStat
        Me.dvZoomStatVHorsGC.Sort = "idMod, idMag, idCoul, idTail, idLong"
        Me.dvZoomStatVHorsGC.TableName = ""
        Me.dvZoomStatVHorsGC.TableViewName = "ZoomStatVHorsGC"
        '
        'dvZoomStatVGC
        '
        Me.dvZoomStatVGC.AllowAddNew = False
        Me.dvZoomStatVGC.AllowDelete = False
        Me.dvZoomStatVGC.BindingContextCtrl = Me
        Me.dvZoomStatVGC.DataSet = Me.DSZoomStat
        Me.dvZoomStatVGC.Sort = "idMod, idMag, idCoul, idTail, idLong"
        Me.dvZoomStatVGC.TableName = ""
        Me.dvZoomStatVGC.TableViewName = "ZoomStatVGC"
        '
        'btChangeGrouping
        '
        resources.ApplyResources(Me.btChangeGrouping, "btChangeGrouping")
        Me.btChangeGrouping.Name = "btChangeGrouping"
        '
        'frmStatConsult
        '
        resources.ApplyResources(Me, "$this")
        Me.CancelButton = Me.btCancel
        Me.Controls.Add(Me.C1Sizer1)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.Sizable
        Me.MaximizeBox = True
        Me.Name = "frmStatConsult"
        CType(Me.C1Sizer1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.C1Sizer1.ResumeLayout(False)
        CType(Me.DSZoomStat, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.dvZoomStatV, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.dvZoomStock, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.dvZoomStatA, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.dvZoomStatVVendeur, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.dvZoomStatVHorsGC, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.dvZoomStatVGC, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub

    Friend WithEvents btCancel As System.Windows.Forms.Button
    Friend WithEvents btPrint As System.Windows.Forms.Button
    Friend WithEvents lblMag As System.Windows.Forms.Label
    Friend WithEvents ucCTLStat1 As Syvoza.Detail.dtStat.ucCTLStat
    Friend WithEvents ucDetStatArt1 As Syvoza.Detail.dtStat.ucDetStatArt
    Friend WithEvents C1Sizer1 As C1.Win.C1Sizer.C1Sizer
    Friend WithEvents DSZoomStat As C1.Data.C1DataSet
    Friend WithEvents dvZoomStatV As C1.Data.C1DataView
    Friend WithEvents dvZoomStock As C1.Data.C1DataView
    Friend WithEvents dvZoomStatA As C1.Data.C1DataView
    Friend WithEvents dvZoomStatVVendeur As C1.Data.C1DataView
    Friend WithEvents dvZoomStatVHorsGC As C1.Data.C1DataView
    Friend WithEvents dvZoomStatVGC As C1.Data.C1DataView
    Friend WithEvents btChangeGrouping As System.Windows.Forms.Button
    Friend WithEvents btChangeDisplayMode As System.Windows.Forms.Button
End Class
