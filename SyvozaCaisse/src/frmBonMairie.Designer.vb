<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmBonMairie
    Inherits Syvoza.slBase.frmBaseDlg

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

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmBonMairie))
        Me.tbNomClient = New System.Windows.Forms.TextBox()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.btOK = New System.Windows.Forms.Button()
        Me.btCancel = New System.Windows.Forms.Button()
        Me.tbMontant = New C1.Win.C1Input.C1TextBox()
        Me.Label5 = New System.Windows.Forms.Label()
        Me.tbNumBon = New System.Windows.Forms.TextBox()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.GroupBox2 = New System.Windows.Forms.GroupBox()
        Me.tbTelClient = New System.Windows.Forms.TextBox()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.cbMairie = New Syvoza.slCommun.cComboAutoComplete(Me.components)
        Me.Label2 = New System.Windows.Forms.Label()
        Me.btNewMairie = New System.Windows.Forms.Button()
        Me.Label6 = New System.Windows.Forms.Label()
        CType(Me.tbMontant, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.GroupBox2.SuspendLayout()
        CType(Me.cbMairie, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'tbNomClient
        '
        Me.tbNomClient.Location = New System.Drawing.Point(103, 21)
        Me.tbNomClient.MaxLength = 25
        Me.tbNomClient.Name = "tbNomClient"
        Me.tbNomClient.Size = New System.Drawing.Size(179, 22)
        Me.tbNomClient.TabIndex = 1
        '
        'Label4
        '
        Me.Label4.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.Label4.Location = New System.Drawing.Point(6, 24)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(52, 16)
        Me.Label4.TabIndex = 0
        Me.Label4.Text = "Nom"
        '
        'btOK
        '
        Me.btOK.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.btOK.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.btOK.Location = New System.Drawing.Point(185, 194)
        Me.btOK.Name = "btOK"
        Me.btOK.Size = New System.Drawing.Size(75, 29)
        Me.btOK.TabIndex = 7
        Me.btOK.Text = "Valider (F8)"
        '
        'btCancel
        '
        Me.btCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.btCancel.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.btCancel.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.btCancel.Location = New System.Drawing.Point(266, 194)
        Me.btCancel.Name = "btCancel"
        Me.btCancel.Size = New System.Drawing.Size(75, 29)
        Me.btCancel.TabIndex = 8
        Me.btCancel.Text = "Annuler"
        '
        'tbMontant
        '
        Me.tbMontant.DataType = GetType(Decimal)
        Me.tbMontant.FormatType = CType(4, C1.Win.C1Input.FormatTypeEnum)
        Me.tbMontant.Location = New System.Drawing.Point(111, 75)
        Me.tbMontant.Name = "tbMontant"
        Me.tbMontant.NumericInputKeys = CType(72, C1.Win.C1Input.NumericInputKeyFlags)
        Me.tbMontant.Size = New System.Drawing.Size(88, 20)
        Me.tbMontant.TabIndex = 5
        Me.tbMontant.Tag = Nothing
        Me.tbMontant.VisualStyleBaseStyle = C1.Win.C1Input.VisualStyle.Office2007Blue
        '
        'Label5
        '
        Me.Label5.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.Label5.Location = New System.Drawing.Point(5, 78)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(52, 16)
        Me.Label5.TabIndex = 4
        Me.Label5.Text = "Montant"
        '
        'tbNumBon
        '
        Me.tbNumBon.Location = New System.Drawing.Point(111, 45)
        Me.tbNumBon.MaxLength = 50
        Me.tbNumBon.Name = "tbNumBon"
        Me.tbNumBon.Size = New System.Drawing.Size(139, 22)
        Me.tbNumBon.TabIndex = 3
        '
        'Label1
        '
        Me.Label1.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.Label1.Location = New System.Drawing.Point(5, 48)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(100, 16)
        Me.Label1.TabIndex = 2
        Me.Label1.Text = "Numéro du bon"
        '
        'GroupBox2
        '
        Me.GroupBox2.Controls.Add(Me.tbTelClient)
        Me.GroupBox2.Controls.Add(Me.Label3)
        Me.GroupBox2.Controls.Add(Me.tbNomClient)
        Me.GroupBox2.Controls.Add(Me.Label4)
        Me.GroupBox2.Location = New System.Drawing.Point(7, 110)
        Me.GroupBox2.Name = "GroupBox2"
        Me.GroupBox2.Size = New System.Drawing.Size(297, 78)
        Me.GroupBox2.TabIndex = 6
        Me.GroupBox2.TabStop = False
        Me.GroupBox2.Text = "Client"
        '
        'tbTelClient
        '
        Me.tbTelClient.Location = New System.Drawing.Point(103, 49)
        Me.tbTelClient.MaxLength = 50
        Me.tbTelClient.Name = "tbTelClient"
        Me.tbTelClient.Size = New System.Drawing.Size(179, 22)
        Me.tbTelClient.TabIndex = 3
        '
        'Label3
        '
        Me.Label3.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.Label3.Location = New System.Drawing.Point(6, 52)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(117, 16)
        Me.Label3.TabIndex = 2
        Me.Label3.Text = "Téléphone"
        '
        'cbMairie
        '
        Me.cbMairie.AddItemSeparator = Global.Microsoft.VisualBasic.ChrW(59)
        Me.cbMairie.AutoCompletion = True
        Me.cbMairie.Caption = ""
        Me.cbMairie.CaptionVisible = False
        Me.cbMairie.CharacterCasing = System.Windows.Forms.CharacterCasing.Normal
        Me.cbMairie.ColumnHeaders = False
        Me.cbMairie.DeadAreaBackColor = System.Drawing.Color.Empty
        Me.cbMairie.EditorBackColor = System.Drawing.SystemColors.Window
        Me.cbMairie.EditorFont = New System.Drawing.Font("Segoe UI", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cbMairie.EditorForeColor = System.Drawing.SystemColors.WindowText
        Me.cbMairie.ExtendRightColumn = True
        Me.cbMairie.Images.Add(CType(resources.GetObject("cbMairie.Images"), System.Drawing.Image))
        Me.cbMairie.LimitToList = True
        Me.cbMairie.Location = New System.Drawing.Point(111, 12)
        Me.cbMairie.MatchEntryTimeout = CType(2000, Long)
        Me.cbMairie.MaxDropDownItems = CType(5, Short)
        Me.cbMairie.MaxLength = 32767
        Me.cbMairie.MouseCursor = System.Windows.Forms.Cursors.Default
        Me.cbMairie.Name = "cbMairie"
        Me.cbMairie.RowDivider.Style = C1.Win.C1List.LineStyleEnum.None
        Me.cbMairie.RowSubDividerColor = System.Drawing.Color.DarkGray
        Me.cbMairie.RowTracking = False
        Me.cbMairie.Size = New System.Drawing.Size(157, 23)
        Me.cbMairie.SuperBack = True
        Me.cbMairie.TabIndex = 1
        Me.cbMairie.PropBag = resources.GetString("cbMairie.PropBag")
        '
        'Label2
        '
        Me.Label2.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.Label2.Location = New System.Drawing.Point(5, 16)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(100, 16)
        Me.Label2.TabIndex = 0
        Me.Label2.Text = "Mairie / Assoc ..."
        '
        'btNewMairie
        '
        Me.btNewMairie.Location = New System.Drawing.Point(274, 11)
        Me.btNewMairie.Name = "btNewMairie"
        Me.btNewMairie.Size = New System.Drawing.Size(67, 23)
        Me.btNewMairie.TabIndex = 9
        Me.btNewMairie.Text = "&Ajouter ..."
        Me.btNewMairie.UseVisualStyleBackColor = True
        '
        'Label6
        '
        Me.Label6.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.Label6.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.Label6.Location = New System.Drawing.Point(0, 228)
        Me.Label6.Name = "Label6"
        Me.Label6.Size = New System.Drawing.Size(345, 18)
        Me.Label6.TabIndex = 10
        Me.Label6.Text = "Ce bon donnera lieu à la création d'un avoir en caisse."
        '
        'frmBonMairie
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(345, 246)
        Me.Controls.Add(Me.Label6)
        Me.Controls.Add(Me.btNewMairie)
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.cbMairie)
        Me.Controls.Add(Me.GroupBox2)
        Me.Controls.Add(Me.tbNumBon)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.btOK)
        Me.Controls.Add(Me.btCancel)
        Me.Controls.Add(Me.tbMontant)
        Me.Controls.Add(Me.Label5)
        Me.Font = New System.Drawing.Font("Segoe UI", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Name = "frmBonMairie"
        Me.Text = "Bon de mairie"
        CType(Me.tbMontant, System.ComponentModel.ISupportInitialize).EndInit()
        Me.GroupBox2.ResumeLayout(False)
        Me.GroupBox2.PerformLayout()
        CType(Me.cbMairie, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents tbNomClient As System.Windows.Forms.TextBox
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents btOK As System.Windows.Forms.Button
    Friend WithEvents btCancel As System.Windows.Forms.Button
    Friend WithEvents tbMontant As C1.Win.C1Input.C1TextBox
    Friend WithEvents Label5 As System.Windows.Forms.Label
    Friend WithEvents tbNumBon As System.Windows.Forms.TextBox
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents GroupBox2 As System.Windows.Forms.GroupBox
    Friend WithEvents tbTelClient As System.Windows.Forms.TextBox
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents cbMairie As Syvoza.slCommun.cComboAutoComplete
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents btNewMairie As System.Windows.Forms.Button
    Friend WithEvents Label6 As System.Windows.Forms.Label
End Class
