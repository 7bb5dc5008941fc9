Imports C1.Win.C1FlexGrid

''' <summary>
''' Description d'une colonne de grille : titre, type (donc type de donnée, format et alignement),
''' visibilité, total, édition. Les grilles de base créent leurs colonnes par Apply.
''' </summary>
Public Class cGridColDesc

    ''' <summary>
    ''' Type de colonne. Chaque écran le nomme à sa façon ; les écrits d'un même type partagent sa
    ''' valeur, d'après l'usage qu'en fait l'écran (ex. "S" de frmStatRechercheCopyToto porte des
    ''' montants, "Pourcent" des coefficients, "TypeString" de frmSyntCAVendeurDetail des nombres).
    ''' </summary>
    Public Enum gridColType
        ' Texte
        text = 0 : typeText = 0 :  T = 0 : Str = 0 : strType = 0 : charCol = 0
        col_STRING = 0 : colString = 0 : eColString = 0 : gctString = 0 : GridColText = 0
        ngString = 0 : fixedText = 0 : expandText = 0 : frnRef = 0 : xTypeFixCaption = 0
        ' Entier
        typeInt = 1 : colInteger = 1 : eColInt = 1 : gcInt = 1 : gctLong = 1 : I = 1 : IDtype = 1
        intType = 1 : Link = 1 : ngInteger = 1 : numerique = 1 : Numero = 1 : TypeString = 1
        uint = 1 : xTypeInt = 1 : col_NUMBER = 1 : colNumMulti = 1
        ' Quantité (décimales seulement s'il y en a)
        qtt = 2 : QttStock = 2 : Q = 2 : numeric = 2 : col_Numeric = 2 : Colused = 2 : eColNbr = 2
        GridColNumber = 2 : int2Type = 2 : NumType = 2 : typeQuantity = 2 : TypeInteger = 2
        ' Montant
        money = 3 : price = 3 : PriceType = 3 : S = 3 : col_Currency = 3 : colCurrency = 3
        colMonetary = 3 : curType = 3 : eColE2 = 3 : gcMoney = 3 : GridColCurrency = 3
        numCol = 3 : typeCurrency = 3 : typeDbl = 3 : TypeDecimal2 = 3 : xTypeAmount = 3
        ' Nombre à deux décimales
        eColP2 = 4 : xTypeNumDec = 4 : TypeDecimal4 = 4
        ' Pourcentage (valeur stockée en fraction : 0,25 pour 25 %)
        percent = 5 : P = 5 : col_Percent1 = 5 : colPercent = 5 : eColPerc = 5 : gcPercent = 5
        GridColPercent = 5 : floatCol = 5 : pctType = 5 : typePercent = 5 : xTypePct = 5
        TypeDecimal3 = 5
        ' Coefficient (ex. prix de vente / prix d'achat ; xTypePctStars : taux de marge, pièces par vente)
        coef = 6 : coeffType = 6 : Coution = 6 : Pourcent = 6 : PercentType = 6 : typeRatio = 6
        xTypePctStars = 6
        ' Date
        typeDate = 7 :  colDate = 7 : D = 7 : DateType = 7 : datType = 7 : ngDate = 7
        ' Case à cocher (booléen)
        checkBox = 8 : gctCheckBox = 8 : gctObs = 8 : gctObject = 8 : GridColBool = 8
        GridColHDI = 8 : ngBoolean = 8
        ' Image
        image = 9 : imgType = 9
        ' Clé cachée
        keyType = 10 : HiddenNumeric = 10
        ' Montant en Double (frmSaisieObj copie ces cellules dans un tableau de Double)
        gctDouble = 11
    End Enum

    ''' <summary>Style de cellule.</summary>
    Public Enum cellStyleKey
        LSTYLECENTER = 1
    End Enum

    ''' <summary>Mode d'édition de la cellule ; une colonne qui en a un est modifiable.</summary>
    Public Enum CellEditStyleType
        Combo = 1
    End Enum

    ''' <summary>Indicateurs du troisième argument : 1 cachée, 2 totalisée, 4 modifiable.</summary>
    Public Const Hidden As Integer = 1, Total As Integer = 2, Editable As Integer = 4

    Public Property Caption As String = ""
    Public Property ColType As gridColType
    Public Property DataType As Type
    Public Property Format As String = ""
    Public Property Visible As Boolean = True
    ''' <summary>La ligne de total fait la somme de la colonne.</summary>
    Public Property IsTotal As Boolean
    Public Property AllowEditing As Boolean
    Public Property TextAlign As TextAlignEnum = TextAlignEnum.GeneralCenter
    ''' <summary>Indicateurs donnés à la création (voir Hidden, Total, Editable).</summary>
    Public Property Flags As Integer

    Public Sub New()
        Me.New("", gridColType.text)
    End Sub

    Public Sub New(ByVal caption As String)
        Me.New(caption, gridColType.text)
    End Sub

    Public Sub New(ByVal caption As String, ByVal colType As gridColType, Optional ByVal flags As Integer = 0)
        Me.Caption = caption
        Me.ColType = colType
        Me.Flags = flags
        Select Case colType
            Case gridColType.typeInt, gridColType.keyType
                SetType(GetType(Integer), "#,##0", TextAlignEnum.RightCenter)
            Case gridColType.qtt
                SetType(GetType(Decimal), "#,##0.##", TextAlignEnum.RightCenter)
            Case gridColType.money, gridColType.eColP2
                SetType(GetType(Decimal), "#,##0.00", TextAlignEnum.RightCenter)
            Case gridColType.gctDouble
                SetType(GetType(Double), "#,##0.00", TextAlignEnum.RightCenter)
            Case gridColType.percent
                SetType(GetType(Double), "0.0 %", TextAlignEnum.RightCenter)
            Case gridColType.coef
                SetType(GetType(Double), "0.00", TextAlignEnum.RightCenter)
            Case gridColType.typeDate
                SetType(GetType(Date), "dd/MM/yyyy", TextAlignEnum.CenterCenter)
            Case gridColType.checkBox
                SetType(GetType(Boolean), "", TextAlignEnum.CenterCenter)
            Case gridColType.image
                SetType(Nothing, "", TextAlignEnum.CenterCenter)
            Case Else
                SetType(Nothing, "", TextAlignEnum.LeftCenter)
        End Select
        Visible = (flags And Hidden) = 0 AndAlso colType <> gridColType.keyType
        IsTotal = (flags And Total) <> 0
        AllowEditing = (flags And Editable) <> 0
    End Sub

    Public Sub New(ByVal caption As String, ByVal colType As gridColType, ByVal style As cellStyleKey)
        Me.New(caption, colType)
        If style = cellStyleKey.LSTYLECENTER Then TextAlign = TextAlignEnum.CenterCenter
    End Sub

    Public Sub New(ByVal caption As String, ByVal colType As gridColType, ByVal editStyle As CellEditStyleType)
        Me.New(caption, colType, Editable)
    End Sub

    ''' <summary>Colonne d'un type .NET donné, avec son format.</summary>
    Public Sub New(ByVal caption As String, ByVal dataType As Type, Optional ByVal format As String = "", Optional ByVal flags As Integer = 0)
        Me.New(caption, gridColType.text, flags)
        SetType(dataType, format, If(dataType Is GetType(String), TextAlignEnum.LeftCenter, TextAlignEnum.RightCenter))
    End Sub

    Private Sub SetType(ByVal t As Type, ByVal f As String, ByVal align As TextAlignEnum)
        DataType = t
        Format = f
        TextAlign = align
    End Sub

    ''' <summary>Donne à la colonne de grille le titre, le type, le format et l'état décrits.</summary>
    Public Sub Apply(ByVal col As Column)
        col.Caption = Caption
        col.DataType = DataType
        col.Format = Format
        col.Visible = Visible
        col.AllowEditing = AllowEditing
        col.TextAlign = TextAlign
    End Sub

End Class
