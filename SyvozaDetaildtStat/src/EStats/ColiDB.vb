' Maps three SQL Server tables (order lines, packages and package detail rows) to LINQ to SQL
' entity classes that report every edit to change tracking. Each column setter compares the new
' value with the stored one. Only when it differs does the setter raise PropertyChanging, store
' the value and raise PropertyChanged naming the property. Coli and ColisDetail keep a two-sided
' one-to-many link: the ColisDetails set on Coli calls back into ColisDetail.Coli, and that setter
' updates the set and copies the key into idColis. LigneCom holds the child side of a similar link
' to Commande through idCom.
Imports System.ComponentModel
Imports System.Data.Linq.Mapping
Imports System.Data.Linq

Namespace EStats

    ''' <summary>
    ''' Order line row; quantities are stored as Decimal(9,2) and prices as Decimal(19,2), so values
    ''' with more than two decimals are rounded or rejected by the database, not here.
    ''' </summary>
    <Table(Name:="dbo.LigneCom")> _
    Public Class LigneCom
        Implements INotifyPropertyChanging, INotifyPropertyChanged

        ''' <summary>
        ''' One shared instance is reused for every PropertyChanging raise on every LigneCom; its
        ''' empty property name tells listeners only that some property is about to change.
        ''' </summary>
        Private Shared emptyChangingEventArgs As PropertyChangingEventArgs = New PropertyChangingEventArgs(String.Empty)

        Public Event PropertyChanging As PropertyChangingEventHandler Implements INotifyPropertyChanging.PropertyChanging
        Public Event PropertyChanged As PropertyChangedEventHandler Implements INotifyPropertyChanged.PropertyChanged

        Private _id As Long
        Private _idCom As Integer
        Private _idArt As Long
        Private _quantiteCom As Decimal
        Private _quantiteRest As Decimal
        Private _prixAchat As Decimal
        Private _prixVente As Decimal
        Private _prixAchatExpediteur As Nullable(Of Decimal)
        ''' <summary>
        ''' Holds the linked Commande; once it is loaded or assigned, it, not idCom, decides the
        ''' foreign key value.
        ''' </summary>
        Private _Commande As EntityRef(Of Commande)

        Public Sub New()
            ' Created up front so the Commande getter and the idCom check never dereference
            ' Nothing.
            _Commande = New EntityRef(Of Commande)
        End Sub

        ''' <summary>
        ''' The database generates the identity, and AutoSync OnInsert copies the new value back
        ''' into this property after the insert is submitted.
        ''' </summary>
        <Column(Storage:="_id", AutoSync:=AutoSync.OnInsert, DbType:="BigInt NOT NULL IDENTITY", IsPrimaryKey:=True, IsDbGenerated:=True)> _
        Public Property id() As Long
            Get
                Return _id
            End Get
            Set(ByVal value As Long)
                ' Setting the current value again raises no events, so it is not reported as a
                ' change.
                If ((_id <> value) = True) Then
                    Me.SendPropertyChanging()
                    _id = value
                    Me.SendPropertyChanged("id")
                End If
            End Set
        End Property

        <Column(Storage:="_idCom", DbType:="Int NOT NULL")> _
        Public Property idCom() As Integer
            Get
                Return _idCom
            End Get
            Set(ByVal value As Integer)
                If ((_idCom <> value) = True) Then
                    ' After the Commande reference has been loaded or assigned, writing the key
                    ' directly would contradict that reference, so it throws; change the Commande
                    ' property instead.
                    If _Commande.HasLoadedOrAssignedValue Then
                        Throw New ForeignKeyReferenceAlreadyHasValueException()
                    End If
                    Me.SendPropertyChanging()
                    _idCom = value
                    Me.SendPropertyChanged("idCom")
                End If
            End Set
        End Property

        <Column(Storage:="_idArt", DbType:="BigInt NOT NULL")> _
        Public Property idArt() As Long
            Get
                Return _idArt
            End Get
            Set(ByVal value As Long)
                If ((_idArt <> value) = True) Then
                    Me.SendPropertyChanging()
                    _idArt = value
                    Me.SendPropertyChanged("idArt")
                End If
            End Set
        End Property

        <Column(Storage:="_quantiteCom", DbType:="Decimal(9,2) NOT NULL")> _
        Public Property quantiteCom() As Decimal
            Get
                Return _quantiteCom
            End Get
            Set(ByVal value As Decimal)
                ' Decimal equality ignores scale, so 1.5 and 1.50 count as the same value and
                ' raise nothing.
                If Not (_quantiteCom = value) Then
                    Me.SendPropertyChanging()
                    _quantiteCom = value
                    Me.SendPropertyChanged("quantiteCom")
                End If
            End Set
        End Property

        <Column(Storage:="_quantiteRest", DbType:="Decimal(9,2) NOT NULL")> _
        Public Property quantiteRest() As Decimal
            Get
                Return _quantiteRest
            End Get
            Set(ByVal value As Decimal)
                If Not (_quantiteRest = value) Then
                    Me.SendPropertyChanging()
                    _quantiteRest = value
                    Me.SendPropertyChanged("quantiteRest")
                End If
            End Set
        End Property

        <Column(Storage:="_prixAchat", DbType:="Decimal(19,2) NOT NULL")> _
        Public Property prixAchat() As Decimal
            Get
                Return _prixAchat
            End Get
            Set(ByVal value As Decimal)
                If Not (_prixAchat = value) Then
                    Me.SendPropertyChanging()
                    _prixAchat = value
                    Me.SendPropertyChanged("prixAchat")
                End If
            End Set
        End Property

        <Column(Storage:="_prixVente", DbType:="Decimal(19,2) NOT NULL")> _
        Public Property prixVente() As Decimal
            Get
                Return _prixVente
            End Get
            Set(ByVal value As Decimal)
                If Not (_prixVente = value) Then
                    Me.SendPropertyChanging()
                    _prixVente = value
                    Me.SendPropertyChanged("prixVente")
                End If
            End Set
        End Property

        <Column(Storage:="_prixAchatExpediteur", DbType:="Decimal(19,2)")> _
        Public Property prixAchatExpediteur() As Nullable(Of Decimal)
            Get
                Return _prixAchatExpediteur
            End Get
            Set(ByVal value As Nullable(Of Decimal))
                ' Nullable Equals treats two empty values as equal and an empty value as unequal
                ' to any number, so Nothing to Nothing raises nothing but Nothing to 0 does.
                If (_prixAchatExpediteur.Equals(value) = False) Then
                    Me.SendPropertyChanging()
                    _prixAchatExpediteur = value
                    Me.SendPropertyChanged("prixAchatExpediteur")
                End If
            End Set
        End Property

        ''' <summary>
        ''' Child side of the link: idCom on this row is matched against id on Commande.
        ''' </summary>
        <Association(Name:="Commande_LigneCom", Storage:="_Commande", ThisKey:="idCom", OtherKey:="id", IsForeignKey:=True)> _
        Public Property Commande() As Commande
            Get
                Return Me._Commande.Entity
            End Get
            Set(ByVal value As Commande)
                Dim previousValue As Commande = Me._Commande.Entity
                ' Also runs when the reference has never been loaded or assigned, so even
                ' assigning Nothing to a fresh line marks the link as assigned and locks idCom.
                If ((Object.Equals(previousValue, value) = False) _
                        OrElse (Me._Commande.HasLoadedOrAssignedValue = False)) Then
                    Me.SendPropertyChanging()
                    If (Not (previousValue) Is Nothing) Then
                        ' The reference is cleared before the line leaves the old order's
                        ' LigneComs, so nothing reading this line during removal still sees the
                        ' old order.
                        Me._Commande.Entity = Nothing
                        previousValue.LigneComs.Remove(Me)
                    End If
                    Me._Commande.Entity = value
                    If (Not (value) Is Nothing) Then
                        value.LigneComs.Add(Me)
                        ' The key is copied from the order at the moment of assignment.
                        _idCom = value.id
                    Else
                        ' Detaching from any order resets idCom to 0, the default Integer value.
                        _idCom = CType(Nothing, Integer)
                    End If
                    Me.SendPropertyChanged("Commande")
                End If
            End Set
        End Property

        Protected Overridable Sub SendPropertyChanging()
            ' Checks the event's hidden delegate field, so nothing is raised when no handler is
            ' attached.
            If (Not (Me.PropertyChangingEvent) Is Nothing) Then
                RaiseEvent PropertyChanging(Me, emptyChangingEventArgs)
            End If
        End Sub

        Protected Overridable Sub SendPropertyChanged(ByVal propertyName As [String])
            If (Not (Me.PropertyChangedEvent) Is Nothing) Then
                ' A new args object is built per call because each carries the changed property's
                ' name.
                RaiseEvent PropertyChanged(Me, New PropertyChangedEventArgs(propertyName))
            End If
        End Sub
    End Class


    ''' <summary>
    ''' Package row; its id is a plain key the database does not generate, so it must be set before
    ''' the row is inserted.
    ''' </summary>
    <Table(Name:="dbo.Colis")> Public Class Coli
        Implements INotifyPropertyChanging, INotifyPropertyChanged

        Private Shared emptyChangingEventArgs As PropertyChangingEventArgs = New PropertyChangingEventArgs(String.Empty)

        Public Event PropertyChanging As PropertyChangingEventHandler Implements INotifyPropertyChanging.PropertyChanging
        Public Event PropertyChanged As PropertyChangedEventHandler Implements INotifyPropertyChanged.PropertyChanged

        Private _id As Long

        Private _codeB_EAN As String

        Private _nom As String

        Private _pv As Decimal

        Private _qtt As Integer

        Private _grille As String

        Private _colisage As String

        ''' <summary>
        ''' Child detail rows of this package, kept in step with each ColisDetail's Coli reference.
        ''' </summary>
        Private _ColisDetails As EntitySet(Of ColisDetail)

        Public Sub New()
            ' Passing attach and detach makes every Add or Remove on the set also set or clear the
            ' detail's Coli, which updates its idColis.
            Me._ColisDetails = New EntitySet(Of ColisDetail)(AddressOf Me.attach_ColisDetails, AddressOf Me.detach_ColisDetails)
        End Sub

        <Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_id", DbType:="BigInt NOT NULL", IsPrimaryKey:=True)> _
        Public Property id() As Long
            Get
                Return Me._id
            End Get
            Set(ByVal value As Long)
                If ((Me._id = value) _
                            = False) Then
                    Me.SendPropertyChanging()
                    Me._id = value
                    Me.SendPropertyChanged("id")
                End If
            End Set
        End Property

        <Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_codeB_EAN", DbType:="VarChar(15)")> _
        Public Property codeB_EAN() As String
            Get
                Return Me._codeB_EAN
            End Get
            Set(ByVal value As String)
                ' String.Equals with two arguments handles Nothing on either side, so Nothing to
                ' Nothing raises no events.
                If (String.Equals(Me._codeB_EAN, value) = False) Then
                    Me.SendPropertyChanging()
                    Me._codeB_EAN = value
                    Me.SendPropertyChanged("codeB_EAN")
                End If
            End Set
        End Property

        <Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_nom", DbType:="VarChar(100)")> _
        Public Property nom() As String
            Get
                Return Me._nom
            End Get
            Set(ByVal value As String)
                If (String.Equals(Me._nom, value) = False) Then
                    Me.SendPropertyChanging()
                    Me._nom = value
                    Me.SendPropertyChanged("nom")
                End If
            End Set
        End Property

        <Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_pv", DbType:="Decimal(19,2) NOT NULL")> _
        Public Property pv() As Decimal
            Get
                Return Me._pv
            End Get
            Set(ByVal value As Decimal)
                If ((Me._pv = value) _
                            = False) Then
                    Me.SendPropertyChanging()
                    Me._pv = value
                    Me.SendPropertyChanged("pv")
                End If
            End Set
        End Property

        <Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_qtt", DbType:="Int NOT NULL")> _
        Public Property qtt() As Integer
            Get
                Return Me._qtt
            End Get
            Set(ByVal value As Integer)
                If ((Me._qtt = value) _
                            = False) Then
                    Me.SendPropertyChanging()
                    Me._qtt = value
                    Me.SendPropertyChanged("qtt")
                End If
            End Set
        End Property

        <Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_grille", DbType:="VarChar(500)")> _
        Public Property grille() As String
            Get
                Return Me._grille
            End Get
            Set(ByVal value As String)
                If (String.Equals(Me._grille, value) = False) Then
                    Me.SendPropertyChanging()
                    Me._grille = value
                    Me.SendPropertyChanged("grille")
                End If
            End Set
        End Property

        <Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_colisage", DbType:="VarChar(500)")> _
        Public Property colisage() As String
            Get
                Return Me._colisage
            End Get
            Set(ByVal value As String)
                If (String.Equals(Me._colisage, value) = False) Then
                    Me.SendPropertyChanging()
                    Me._colisage = value
                    Me.SendPropertyChanged("colisage")
                End If
            End Set
        End Property

        ''' <summary>
        ''' Parent side of the link: detail rows whose idColis equals this id belong here; no
        ''' IsForeignKey, because the key lives on ColisDetail.
        ''' </summary>
        <Global.System.Data.Linq.Mapping.AssociationAttribute(Name:="Coli_ColisDetail", Storage:="_ColisDetails", ThisKey:="id", OtherKey:="idColis")> _
        Public Property ColisDetails() As EntitySet(Of ColisDetail)
            Get
                Return Me._ColisDetails
            End Get
            Set(ByVal value As EntitySet(Of ColisDetail))
                ' Replaces the contents of the existing set rather than swapping the instance, so
                ' the attach and detach callbacks stay wired to this package.
                Me._ColisDetails.Assign(value)
            End Set
        End Property

        Protected Overridable Sub SendPropertyChanging()
            If ((Me.PropertyChangingEvent _
                        Is Nothing) _
                        = False) Then
                RaiseEvent PropertyChanging(Me, emptyChangingEventArgs)
            End If
        End Sub

        Protected Overridable Sub SendPropertyChanged(ByVal propertyName As [String])
            If ((Me.PropertyChangedEvent _
                        Is Nothing) _
                        = False) Then
                RaiseEvent PropertyChanged(Me, New PropertyChangedEventArgs(propertyName))
            End If
        End Sub

        Private Sub attach_ColisDetails(ByVal entity As ColisDetail)
            ' Raised on the package so tracking sees the collection change before the detail row
            ' changes.
            Me.SendPropertyChanging()
            ' Sets the back-reference, which also copies this package's id into the detail's
            ' idColis; when the call comes from ColisDetail.Coli, that setter already points here
            ' and returns at once.
            entity.Coli = Me
        End Sub

        Private Sub detach_ColisDetails(ByVal entity As ColisDetail)
            Me.SendPropertyChanging()
            ' Clearing the back-reference also resets the detail's idColis to 0.
            entity.Coli = Nothing
        End Sub
    End Class

    ''' <summary>
    ''' Package detail row with a two-column primary key (idColis, idArt), so a package holds at
    ''' most one row per article.
    ''' </summary>
    <Global.System.Data.Linq.Mapping.TableAttribute(Name:="dbo.ColisDetail")> _
    Public Class ColisDetail
        Implements System.ComponentModel.INotifyPropertyChanging, System.ComponentModel.INotifyPropertyChanged

        Private Shared emptyChangingEventArgs As PropertyChangingEventArgs = New PropertyChangingEventArgs(String.Empty)

        Public Event PropertyChanging As PropertyChangingEventHandler Implements INotifyPropertyChanging.PropertyChanging
        Public Event PropertyChanged As PropertyChangedEventHandler Implements INotifyPropertyChanged.PropertyChanged

        ''' <summary>
        ''' Both part of the primary key and the foreign key to Coli.
        ''' </summary>
        Private _idColis As Long

        Private _idArt As Long

        Private _qtt As Decimal

        Private _Coli As EntityRef(Of Coli)

        Public Sub New()
            Me._Coli = New EntityRef(Of Coli)()
        End Sub

        <Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_idColis", DbType:="BigInt NOT NULL", IsPrimaryKey:=True)> _
        Public Property idColis() As Long
            Get
                Return Me._idColis
            End Get
            Set
                If ((Me._idColis = value) _
                            = False) Then
                    ' Same lock as LigneCom.idCom: once Coli has been loaded or assigned, the key
                    ' can only change through the Coli property.
                    If Me._Coli.HasLoadedOrAssignedValue Then
                        Throw New ForeignKeyReferenceAlreadyHasValueException
                    End If
                    Me.SendPropertyChanging()
                    Me._idColis = value
                    Me.SendPropertyChanged("idColis")
                End If
            End Set
        End Property

        ''' <summary>
        ''' Second half of the primary key; unlike idColis it has no linked reference, so it can be
        ''' set at any time.
        ''' </summary>
        <Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_idArt", DbType:="BigInt NOT NULL", IsPrimaryKey:=True)> _
        Public Property idArt() As Long
            Get
                Return Me._idArt
            End Get
            Set
                If ((Me._idArt = value) _
                            = False) Then
                    Me.SendPropertyChanging()
                    Me._idArt = value
                    Me.SendPropertyChanged("idArt")
                End If
            End Set
        End Property

        <Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_qtt", DbType:="Decimal(9,2) NOT NULL")> _
        Public Property qtt() As Decimal
            Get
                Return Me._qtt
            End Get
            Set
                ' Decimal comparison, so 2 and 2.00 count as equal and raise nothing.
                If ((Me._qtt = value) _
                            = False) Then
                    Me.SendPropertyChanging()
                    Me._qtt = value
                    Me.SendPropertyChanged("qtt")
                End If
            End Set
        End Property

        ''' <summary>
        ''' Child side of Coli_ColisDetail: idColis is matched against Coli.id.
        ''' </summary>
        <Global.System.Data.Linq.Mapping.AssociationAttribute(Name:="Coli_ColisDetail", Storage:="_Coli", ThisKey:="idColis", OtherKey:="id", IsForeignKey:=True)> _
        Public Property Coli() As Coli
            Get
                Return Me._Coli.Entity
            End Get
            Set
                Dim previousValue As Coli = Me._Coli.Entity
                If ((Object.Equals(previousValue, value) = False) _
                            OrElse (Me._Coli.HasLoadedOrAssignedValue = False)) Then
                    Me.SendPropertyChanging()
                    If (Not (previousValue) Is Nothing) Then
                        ' Cleared before Remove, because Remove runs detach_ColisDetails, which
                        ' assigns Nothing here; with the field already empty that inner call is a
                        ' no-op.
                        Me._Coli.Entity = Nothing
                        previousValue.ColisDetails.Remove(Me)
                    End If
                    ' Stored before Add for the same reason: Add runs attach_ColisDetails, which
                    ' assigns this same package back, and the equality check stops it.
                    Me._Coli.Entity = value
                    If (Not (value) Is Nothing) Then
                        value.ColisDetails.Add(Me)
                        ' The key is copied from the package at the moment of assignment, so a
                        ' package whose id is still 0 passes 0 on.
                        Me._idColis = value.id
                    Else
                        ' With no package, idColis becomes 0, the default Long value.
                        Me._idColis = CType(Nothing, Long)
                    End If
                    Me.SendPropertyChanged("Coli")
                End If
            End Set
        End Property

        Protected Overridable Sub SendPropertyChanging()
            ' Raises nothing when no handler is attached; the shared empty-name args are reused
            ' across all instances.
            If ((Me.PropertyChangingEvent _
                        Is Nothing) _
                        = False) Then
                RaiseEvent PropertyChanging(Me, emptyChangingEventArgs)
            End If
        End Sub

        Protected Overridable Sub SendPropertyChanged(ByVal propertyName As [String])
            If ((Me.PropertyChangedEvent _
                        Is Nothing) _
                        = False) Then
                ' A new args object is built per call so listeners receive the name of the changed
                ' property.
                RaiseEvent PropertyChanged(Me, New PropertyChangedEventArgs(propertyName))
            End If
        End Sub
    End Class

End Namespace
