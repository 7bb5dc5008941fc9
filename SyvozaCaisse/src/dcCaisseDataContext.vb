Imports System.ComponentModel
Imports System.Data.Linq
Imports System.Data.Linq.Mapping

''' <summary>
''' Till data: town halls and associations (FournMag, Client), credit notes and town-hall vouchers.
''' </summary>
<Global.System.Data.Linq.Mapping.DatabaseAttribute(Name:="Detail")>  _
Public Class dcCaisseDataContext
	Inherits System.Data.Linq.DataContext

	''' <summary>
	''' Shared so that the attribute-based mapping model is built once from the entity classes.
	''' Every context created with the constructor below then reuses it instead of rebuilding it.
	''' </summary>
	Private Shared mappingSource As System.Data.Linq.Mapping.MappingSource = New AttributeMappingSource()

	''' <summary>
	''' The argument goes to DataContext unchanged and may be a connection string or a database file
	''' path. The server and database actually used come from it.
	''' </summary>
	Public Sub New(ByVal connection As String)
		MyBase.New(connection, mappingSource)
	End Sub

	''' <summary>
	''' Each table property returns this context's own Table for the entity. Queries on it are
	''' translated to SQL. Entities added through it with InsertOnSubmit are written only when
	''' SubmitChanges is called on this same context.
	''' </summary>
	Public ReadOnly Property FournMags() As System.Data.Linq.Table(Of FournMag)
		Get
			Return Me.GetTable(Of FournMag)
		End Get
	End Property

	''' <summary>
	''' A Client row shares its id with a FournMag row. When a new FournMag and a Client referencing
	''' it are submitted together, LINQ to SQL inserts the FournMag first.
	''' </summary>
	Public ReadOnly Property Clients() As System.Data.Linq.Table(Of Client)
		Get
			Return Me.GetTable(Of Client)
		End Get
	End Property

	Public ReadOnly Property AvAcs() As System.Data.Linq.Table(Of AvAc)
		Get
			Return Me.GetTable(Of AvAc)
		End Get
	End Property

	''' <summary>
	''' Vouchers are linked to their credit notes only through the text in BonMairie.avoirs. No
	''' association is mapped between BonMairie and AvAc, so there is none to navigate here.
	''' </summary>
	Public ReadOnly Property BonMairies() As System.Data.Linq.Table(Of BonMairie)
		Get
			Return Me.GetTable(Of BonMairie)
		End Get
	End Property
End Class

''' <summary>
''' Suppliers, stores and clients; a town hall or association is a client of type 3.
''' </summary>
<Global.System.Data.Linq.Mapping.TableAttribute(Name:="dbo.FournMag")>  _
Public Class FournMag
	Implements INotifyPropertyChanging, INotifyPropertyChanged

	''' <summary>
	''' These two events let the owning DataContext track edits without copying every loaded entity
	''' up front. PropertyChanging is its cue to record original values before the first change.
	''' </summary>
	Public Event PropertyChanging As PropertyChangingEventHandler Implements INotifyPropertyChanging.PropertyChanging
	Public Event PropertyChanged As PropertyChangedEventHandler Implements INotifyPropertyChanged.PropertyChanged

	''' <summary>
	''' One shared instance with an empty property name is passed for every changing notification. A
	''' PropertyChanging handler therefore cannot tell which property is about to change; only
	''' PropertyChanged carries the name.
	''' </summary>
	Private Shared emptyChangingEventArgs As PropertyChangingEventArgs = New PropertyChangingEventArgs(String.Empty)

	''' <summary>
	''' The fields are the Storage targets of the column attributes. LINQ to SQL fills them directly
	''' when it materializes a row, bypassing the setters and raising no notifications.
	''' </summary>
	Private _id As Integer

	Private _type As Integer

	Private _raison_sociale As String

	Private _adresse As String

	Private _adresse2 As String

	Private _code_postal As String

	Private _ville As String

	Private _telephone1 As String

	Private _responsable As String

	Private _type_arrondi As Integer

	Private _formule_arrondi As Integer

	Private _unite_arrondi As Decimal

	Private _marge As Decimal

	Private _remise As Decimal

	Private _taxe_parafiscale As Decimal

	Private _codeRevente As Integer

	Private _pEscompte As Decimal

	Private _typeTVA As Integer

	Private _transportMontant As Decimal

	Private _transportPTotal As Decimal

	Private _transportMontantPiece As Decimal

	Private _transportTVA As Decimal

	Private _tauxChange As Decimal

	Private _idMentionFacture As Integer

	''' <summary>
	''' Identity column: the database assigns the value on insert, and it is left out of the INSERT.
	''' AutoSync.OnInsert copies the generated value back into _id after SubmitChanges, so a new
	''' FournMag reads 0 until then.
	''' </summary>
	<Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_id", AutoSync:=AutoSync.OnInsert, DbType:="Int NOT NULL IDENTITY", IsPrimaryKey:=true, IsDbGenerated:=true)>  _
	Public Property id() As Integer
		Get
			Return Me._id
		End Get
		Set
			' Every setter in these classes follows the same pattern. Assigning the current value
			' returns without events and does not mark the entity modified. Otherwise the changing
			' notification goes out before the field is written and the changed notification after
			' it.
			If ((Me._id = value)  _
						= false) Then
				' This must come before the write. The change tracker records the original on
				' PropertyChanging, and if the field already held the new value, that recorded
				' original would hold the new value too.
				Me.SendPropertyChanging
				Me._id = value
				Me.SendPropertyChanged("id")
			End If
		End Set
	End Property

	<Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_type", DbType:="Int NOT NULL")>  _
	Public Property type() As Integer
		Get
			Return Me._type
		End Get
		Set
			If ((Me._type = value)  _
						= false) Then
				Me.SendPropertyChanging
				Me._type = value
				Me.SendPropertyChanged("type")
			End If
		End Set
	End Property

	''' <summary>
	''' CanBeNull false and NOT NULL: neither Nothing nor text longer than 32 characters is checked
	''' in this setter. The database rejects such a value when changes are submitted.
	''' </summary>
	<Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_raison_sociale", DbType:="VarChar(32) NOT NULL", CanBeNull:=false)>  _
	Public Property raison_sociale() As String
		Get
			Return Me._raison_sociale
		End Get
		Set
			' String.Equals is ordinal and case-sensitive, so changing "mairie" to "Mairie" counts
			' as a change. Nothing versus "" also counts, because the shared Equals returns False
			' when only one side is Nothing.
			If (String.Equals(Me._raison_sociale, value) = false) Then
				Me.SendPropertyChanging
				Me._raison_sociale = value
				Me.SendPropertyChanged("raison_sociale")
			End If
		End Set
	End Property

	''' <summary>
	''' Nullable VarChar columns store Nothing as NULL, unlike raison_sociale above.
	''' </summary>
	<Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_adresse", DbType:="VarChar(50)")>  _
	Public Property adresse() As String
		Get
			Return Me._adresse
		End Get
		Set
			If (String.Equals(Me._adresse, value) = false) Then
				Me.SendPropertyChanging
				Me._adresse = value
				Me.SendPropertyChanged("adresse")
			End If
		End Set
	End Property

	<Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_adresse2", DbType:="VarChar(50)")>  _
	Public Property adresse2() As String
		Get
			Return Me._adresse2
		End Get
		Set
			If (String.Equals(Me._adresse2, value) = false) Then
				Me.SendPropertyChanging
				Me._adresse2 = value
				Me.SendPropertyChanged("adresse2")
			End If
		End Set
	End Property

	''' <summary>
	''' Kept as text, so a value such as "01000" keeps its leading zero. No format check is made
	''' here.
	''' </summary>
	<Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_code_postal", DbType:="VarChar(10)")>  _
	Public Property code_postal() As String
		Get
			Return Me._code_postal
		End Get
		Set
			If (String.Equals(Me._code_postal, value) = false) Then
				Me.SendPropertyChanging
				Me._code_postal = value
				Me.SendPropertyChanged("code_postal")
			End If
		End Set
	End Property

	<Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_ville", DbType:="VarChar(32)")>  _
	Public Property ville() As String
		Get
			Return Me._ville
		End Get
		Set
			If (String.Equals(Me._ville, value) = false) Then
				Me.SendPropertyChanging
				Me._ville = value
				Me.SendPropertyChanged("ville")
			End If
		End Set
	End Property

	''' <summary>
	''' telephone1 and responsable are limited to 20 characters by their column type, and nothing in
	''' their setters shortens longer input.
	''' </summary>
	<Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_telephone1", DbType:="VarChar(20)")>  _
	Public Property telephone1() As String
		Get
			Return Me._telephone1
		End Get
		Set
			If (String.Equals(Me._telephone1, value) = false) Then
				Me.SendPropertyChanging
				Me._telephone1 = value
				Me.SendPropertyChanged("telephone1")
			End If
		End Set
	End Property

	<Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_responsable", DbType:="VarChar(20)")>  _
	Public Property responsable() As String
		Get
			Return Me._responsable
		End Get
		Set
			If (String.Equals(Me._responsable, value) = false) Then
				Me.SendPropertyChanging
				Me._responsable = value
				Me.SendPropertyChanged("responsable")
			End If
		End Set
	End Property

	''' <summary>
	''' The three rounding settings are stored exactly as assigned; no rounding is computed anywhere
	''' in this class.
	''' </summary>
	<Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_type_arrondi", DbType:="Int NOT NULL")>  _
	Public Property type_arrondi() As Integer
		Get
			Return Me._type_arrondi
		End Get
		Set
			If ((Me._type_arrondi = value)  _
						= false) Then
				Me.SendPropertyChanging
				Me._type_arrondi = value
				Me.SendPropertyChanged("type_arrondi")
			End If
		End Set
	End Property

	<Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_formule_arrondi", DbType:="Int NOT NULL")>  _
	Public Property formule_arrondi() As Integer
		Get
			Return Me._formule_arrondi
		End Get
		Set
			If ((Me._formule_arrondi = value)  _
						= false) Then
				Me.SendPropertyChanging
				Me._formule_arrondi = value
				Me.SendPropertyChanged("formule_arrondi")
			End If
		End Set
	End Property

	''' <summary>
	''' Decimal(19,2) keeps two decimal places. Every Decimal column of this class has that type
	''' except tauxChange.
	''' </summary>
	<Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_unite_arrondi", DbType:="Decimal(19,2) NOT NULL")>  _
	Public Property unite_arrondi() As Decimal
		Get
			Return Me._unite_arrondi
		End Get
		Set
			If ((Me._unite_arrondi = value)  _
						= false) Then
				Me.SendPropertyChanging
				Me._unite_arrondi = value
				Me.SendPropertyChanged("unite_arrondi")
			End If
		End Set
	End Property

	<Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_marge", DbType:="Decimal(19,2) NOT NULL")>  _
	Public Property marge() As Decimal
		Get
			Return Me._marge
		End Get
		Set
			If ((Me._marge = value)  _
						= false) Then
				Me.SendPropertyChanging
				Me._marge = value
				Me.SendPropertyChanged("marge")
			End If
		End Set
	End Property

	<Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_remise", DbType:="Decimal(19,2) NOT NULL")>  _
	Public Property remise() As Decimal
		Get
			Return Me._remise
		End Get
		Set
			If ((Me._remise = value)  _
						= false) Then
				Me.SendPropertyChanging
				Me._remise = value
				Me.SendPropertyChanged("remise")
			End If
		End Set
	End Property

	<Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_taxe_parafiscale", DbType:="Decimal(19,2) NOT NULL")>  _
	Public Property taxe_parafiscale() As Decimal
		Get
			Return Me._taxe_parafiscale
		End Get
		Set
			If ((Me._taxe_parafiscale = value)  _
						= false) Then
				Me.SendPropertyChanging
				Me._taxe_parafiscale = value
				Me.SendPropertyChanged("taxe_parafiscale")
			End If
		End Set
	End Property

	''' <summary>
	''' codeRevente and typeTVA are plain integers with no range check; any Int value is accepted.
	''' </summary>
	<Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_codeRevente", DbType:="Int NOT NULL")>  _
	Public Property codeRevente() As Integer
		Get
			Return Me._codeRevente
		End Get
		Set
			If ((Me._codeRevente = value)  _
						= false) Then
				Me.SendPropertyChanging
				Me._codeRevente = value
				Me.SendPropertyChanged("codeRevente")
			End If
		End Set
	End Property

	<Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_pEscompte", DbType:="Decimal(19,2) NOT NULL")>  _
	Public Property pEscompte() As Decimal
		Get
			Return Me._pEscompte
		End Get
		Set
			If ((Me._pEscompte = value)  _
						= false) Then
				Me.SendPropertyChanging
				Me._pEscompte = value
				Me.SendPropertyChanged("pEscompte")
			End If
		End Set
	End Property

	<Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_typeTVA", DbType:="Int NOT NULL")>  _
	Public Property typeTVA() As Integer
		Get
			Return Me._typeTVA
		End Get
		Set
			If ((Me._typeTVA = value)  _
						= false) Then
				Me.SendPropertyChanging
				Me._typeTVA = value
				Me.SendPropertyChanged("typeTVA")
			End If
		End Set
	End Property

	''' <summary>
	''' The four transport fields are independent columns. Each setter writes only its own field and
	''' derives none of the others.
	''' </summary>
	<Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_transportMontant", DbType:="Decimal(19,2) NOT NULL")>  _
	Public Property transportMontant() As Decimal
		Get
			Return Me._transportMontant
		End Get
		Set
			If ((Me._transportMontant = value)  _
						= false) Then
				Me.SendPropertyChanging
				Me._transportMontant = value
				Me.SendPropertyChanged("transportMontant")
			End If
		End Set
	End Property

	<Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_transportPTotal", DbType:="Decimal(19,2) NOT NULL")>  _
	Public Property transportPTotal() As Decimal
		Get
			Return Me._transportPTotal
		End Get
		Set
			If ((Me._transportPTotal = value)  _
						= false) Then
				Me.SendPropertyChanging
				Me._transportPTotal = value
				Me.SendPropertyChanged("transportPTotal")
			End If
		End Set
	End Property

	<Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_transportMontantPiece", DbType:="Decimal(19,2) NOT NULL")>  _
	Public Property transportMontantPiece() As Decimal
		Get
			Return Me._transportMontantPiece
		End Get
		Set
			If ((Me._transportMontantPiece = value)  _
						= false) Then
				Me.SendPropertyChanging
				Me._transportMontantPiece = value
				Me.SendPropertyChanged("transportMontantPiece")
			End If
		End Set
	End Property

	<Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_transportTVA", DbType:="Decimal(19,2) NOT NULL")>  _
	Public Property transportTVA() As Decimal
		Get
			Return Me._transportTVA
		End Get
		Set
			If ((Me._transportTVA = value)  _
						= false) Then
				Me.SendPropertyChanging
				Me._transportTVA = value
				Me.SendPropertyChanged("transportTVA")
			End If
		End Set
	End Property

	''' <summary>
	''' Decimal(19,4) keeps four decimal places, so a rate such as 1.0825 keeps all its digits,
	''' where the other decimal columns keep two.
	''' </summary>
	<Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_tauxChange", DbType:="Decimal(19,4) NOT NULL")>  _
	Public Property tauxChange() As Decimal
		Get
			Return Me._tauxChange
		End Get
		Set
			If ((Me._tauxChange = value)  _
						= false) Then
				Me.SendPropertyChanging
				Me._tauxChange = value
				Me.SendPropertyChanged("tauxChange")
			End If
		End Set
	End Property

	''' <summary>
	''' A plain Int with no association mapped, so nothing in the mapping ties it to another table.
	''' </summary>
	<Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_idMentionFacture", DbType:="Int NOT NULL")>  _
	Public Property idMentionFacture() As Integer
		Get
			Return Me._idMentionFacture
		End Get
		Set
			If ((Me._idMentionFacture = value)  _
						= false) Then
				Me.SendPropertyChanging
				Me._idMentionFacture = value
				Me.SendPropertyChanged("idMentionFacture")
			End If
		End Set
	End Property

	''' <summary>
	''' Overridable so that a subclass can extend the notifications. The Nothing check skips raising
	''' when no handler is attached, as for an entity that no context tracks.
	''' </summary>
	Protected Overridable Sub SendPropertyChanging()
		If (Not (Me.PropertyChangingEvent) Is Nothing) Then
			RaiseEvent PropertyChanging(Me, emptyChangingEventArgs)
		End If
	End Sub

	''' <summary>
	''' A new PropertyChangedEventArgs carries the property name, which lets data binding refresh
	''' only that member.
	''' </summary>
	Protected Overridable Sub SendPropertyChanged(ByVal propertyName As String)
		If (Not (Me.PropertyChangedEvent) Is Nothing) Then
			RaiseEvent PropertyChanged(Me, New PropertyChangedEventArgs(propertyName))
		End If
	End Sub
End Class

''' <summary>
''' Client record of a FournMag; its id is the FournMag's, set from the FournMag reference on insert.
''' </summary>
<Global.System.Data.Linq.Mapping.TableAttribute(Name:="dbo.Client")>  _
Public Class Client
	Implements INotifyPropertyChanging, INotifyPropertyChanged

	Public Event PropertyChanging As PropertyChangingEventHandler Implements INotifyPropertyChanging.PropertyChanging
	Public Event PropertyChanged As PropertyChangedEventHandler Implements INotifyPropertyChanged.PropertyChanged

	Private Shared emptyChangingEventArgs As PropertyChangingEventArgs = New PropertyChangingEventArgs(String.Empty)

	''' <summary>
	''' Holds the FournMag id. ThisKey and OtherKey are both id, so the value is primary key and
	''' foreign key at once, and a FournMag has at most one Client row.
	''' </summary>
	Private _id As Integer

	''' <summary>
	''' The EntityRef holds the associated FournMag. For a Client read from a query with deferred
	''' loading, the FournMag is fetched on the first read of the FournMag property.
	''' </summary>
	Private _FournMag As EntityRef(Of FournMag)

	''' <summary>
	''' Resets the reference to an empty EntityRef with nothing loaded or assigned, so
	''' HasLoadedOrAssignedValue starts False for a new Client.
	''' </summary>
	Public Sub New()
		Me._FournMag = CType(Nothing, EntityRef(Of FournMag))
	End Sub

	''' <summary>
	''' Not database-generated: the insert writes whatever _id holds, whether it was set directly or
	''' copied by the FournMag setter.
	''' </summary>
	<Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_id", DbType:="Int NOT NULL", IsPrimaryKey:=true)>  _
	Public Property id() As Integer
		Get
			Return Me._id
		End Get
		Set
			If ((Me._id = value)  _
						= false) Then
				' Once a FournMag has been loaded or assigned, the id must follow it, so a direct
				' change throws instead of letting the two disagree. Setting id to its current
				' value returns earlier and never reaches this check.
				If Me._FournMag.HasLoadedOrAssignedValue Then
					Throw New System.Data.Linq.ForeignKeyReferenceAlreadyHasValueException
				End If
				Me.SendPropertyChanging
				Me._id = value
				Me.SendPropertyChanged("id")
			End If
		End Set
	End Property

	''' <summary>
	''' Client is the dependent side of the association. FournMag declares no member for it, so the
	''' link is navigated from Client only.
	''' </summary>
	<Global.System.Data.Linq.Mapping.AssociationAttribute(Name:="FournMag_Client", Storage:="_FournMag", ThisKey:="id", OtherKey:="id", IsForeignKey:=true)>  _
	Public Property FournMag() As FournMag
		Get
			' Reading Entity performs the deferred load if the reference is not loaded yet. That
			' load needs the context the Client came from.
			Return Me._FournMag.Entity
		End Get
		Set
			Dim previousValue As FournMag = Me._FournMag.Entity
			' The OrElse part lets one assignment equal to the current value through on a fresh
			' Client, for example Nothing, and that marks the reference as assigned. After that,
			' same-value assignments are ignored.
			If ((Object.Equals(previousValue, value) = false)  _
						OrElse (Me._FournMag.HasLoadedOrAssignedValue = false)) Then
				Me.SendPropertyChanging
				Me._FournMag.Entity = value
				' The key is copied at assignment time. A FournMag read from the database passes
				' its real id, while one not yet inserted still passes 0.
				If (Not (value) Is Nothing) Then
					Me._id = value.id
				Else
					' Nothing assigned to an Integer gives 0, so clearing the reference sets id to
					' 0.
					Me._id = Nothing
				End If
				' Only "FournMag" is announced as changed, although _id was written as well.
				Me.SendPropertyChanged("FournMag")
			End If
		End Set
	End Property

	Protected Overridable Sub SendPropertyChanging()
		If (Not (Me.PropertyChangingEvent) Is Nothing) Then
			RaiseEvent PropertyChanging(Me, emptyChangingEventArgs)
		End If
	End Sub

	Protected Overridable Sub SendPropertyChanged(ByVal propertyName As String)
		If (Not (Me.PropertyChangedEvent) Is Nothing) Then
			RaiseEvent PropertyChanged(Me, New PropertyChangedEventArgs(propertyName))
		End If
	End Sub
End Class

''' <summary>
''' A credit note (avoir) of the till; idArt -1 when it is not tied to an article.
''' </summary>
<Global.System.Data.Linq.Mapping.TableAttribute(Name:="dbo.AvAc")>  _
Public Class AvAc
	Implements INotifyPropertyChanging, INotifyPropertyChanged

	Public Event PropertyChanging As PropertyChangingEventHandler Implements INotifyPropertyChanging.PropertyChanging
	Public Event PropertyChanged As PropertyChangedEventHandler Implements INotifyPropertyChanged.PropertyChanged

	Private Shared emptyChangingEventArgs As PropertyChangingEventArgs = New PropertyChangingEventArgs(String.Empty)

	Private _id As Integer

	Private _idMag As Integer

	Private _montant As Decimal

	Private _client As String

	Private _dateAvAc As Date

	Private _idTicket As Integer

	''' <summary>
	''' Long mapped to BigInt, wider than the Int ids used elsewhere in this file.
	''' </summary>
	Private _idArt As Long

	Private _obs As String

	Private _isBonMairie As Boolean

	<Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_id", AutoSync:=AutoSync.OnInsert, DbType:="Int NOT NULL IDENTITY", IsPrimaryKey:=true, IsDbGenerated:=true)>  _
	Public Property id() As Integer
		Get
			Return Me._id
		End Get
		Set
			If ((Me._id = value)  _
						= false) Then
				Me.SendPropertyChanging
				Me._id = value
				Me.SendPropertyChanged("id")
			End If
		End Set
	End Property

	''' <summary>
	''' idMag is a plain Int with no association mapped.
	''' </summary>
	<Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_idMag", DbType:="Int NOT NULL")>  _
	Public Property idMag() As Integer
		Get
			Return Me._idMag
		End Get
		Set
			If ((Me._idMag = value)  _
						= false) Then
				Me.SendPropertyChanging
				Me._idMag = value
				Me.SendPropertyChanged("idMag")
			End If
		End Set
	End Property

	''' <summary>
	''' No sign or range check is made here; any Decimal is accepted, and the column keeps two
	''' decimal places.
	''' </summary>
	<Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_montant", DbType:="Decimal(19,2) NOT NULL")>  _
	Public Property montant() As Decimal
		Get
			Return Me._montant
		End Get
		Set
			If ((Me._montant = value)  _
						= false) Then
				Me.SendPropertyChanging
				Me._montant = value
				Me.SendPropertyChanged("montant")
			End If
		End Set
	End Property

	''' <summary>
	''' Free text of up to 50 characters. No mapping links it to Client or FournMag.
	''' </summary>
	<Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_client", DbType:="VarChar(50)")>  _
	Public Property client() As String
		Get
			Return Me._client
		End Get
		Set
			If (String.Equals(Me._client, value) = false) Then
				Me.SendPropertyChanging
				Me._client = value
				Me.SendPropertyChanged("client")
			End If
		End Set
	End Property

	''' <summary>
	''' Must be set before an insert. A Date left at its default, year 1, is outside the SQL Server
	''' datetime range, which starts in 1753, so SubmitChanges fails. Equality here compares ticks
	''' only and ignores DateTimeKind.
	''' </summary>
	<Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_dateAvAc", DbType:="DateTime NOT NULL")>  _
	Public Property dateAvAc() As Date
		Get
			Return Me._dateAvAc
		End Get
		Set
			If ((Me._dateAvAc = value)  _
						= false) Then
				Me.SendPropertyChanging
				Me._dateAvAc = value
				Me.SendPropertyChanged("dateAvAc")
			End If
		End Set
	End Property

	''' <summary>
	''' An Int NOT NULL column, so a ticket id never assigned is stored as 0.
	''' </summary>
	<Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_idTicket", DbType:="Int NOT NULL")>  _
	Public Property idTicket() As Integer
		Get
			Return Me._idTicket
		End Get
		Set
			If ((Me._idTicket = value)  _
						= false) Then
				Me.SendPropertyChanging
				Me._idTicket = value
				Me.SendPropertyChanged("idTicket")
			End If
		End Set
	End Property

	<Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_idArt", DbType:="BigInt NOT NULL")>  _
	Public Property idArt() As Long
		Get
			Return Me._idArt
		End Get
		Set
			If ((Me._idArt = value)  _
						= false) Then
				Me.SendPropertyChanging
				Me._idArt = value
				Me.SendPropertyChanged("idArt")
			End If
		End Set
	End Property

	''' <summary>
	''' Free text of up to 500 characters, nullable.
	''' </summary>
	<Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_obs", DbType:="VarChar(500)")>  _
	Public Property obs() As String
		Get
			Return Me._obs
		End Get
		Set
			If (String.Equals(Me._obs, value) = false) Then
				Me.SendPropertyChanging
				Me._obs = value
				Me.SendPropertyChanged("obs")
			End If
		End Set
	End Property

	''' <summary>
	''' A Bit NOT NULL column, so a new credit note is stored with False unless the flag is set.
	''' </summary>
	<Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_isBonMairie", DbType:="Bit NOT NULL")>  _
	Public Property isBonMairie() As Boolean
		Get
			Return Me._isBonMairie
		End Get
		Set
			If ((Me._isBonMairie = value)  _
						= false) Then
				Me.SendPropertyChanging
				Me._isBonMairie = value
				Me.SendPropertyChanged("isBonMairie")
			End If
		End Set
	End Property

	Protected Overridable Sub SendPropertyChanging()
		If (Not (Me.PropertyChangingEvent) Is Nothing) Then
			RaiseEvent PropertyChanging(Me, emptyChangingEventArgs)
		End If
	End Sub

	Protected Overridable Sub SendPropertyChanged(ByVal propertyName As String)
		If (Not (Me.PropertyChangedEvent) Is Nothing) Then
			RaiseEvent PropertyChanged(Me, New PropertyChangedEventArgs(propertyName))
		End If
	End Sub
End Class

''' <summary>
''' A town-hall voucher; avoirs lists the ids of its credit notes as "_id_".
''' </summary>
<Global.System.Data.Linq.Mapping.TableAttribute(Name:="dbo.BonMairie")>  _
Public Class BonMairie
	Implements INotifyPropertyChanging, INotifyPropertyChanged

	Public Event PropertyChanging As PropertyChangingEventHandler Implements INotifyPropertyChanging.PropertyChanging
	Public Event PropertyChanged As PropertyChangedEventHandler Implements INotifyPropertyChanged.PropertyChanged

	Private Shared emptyChangingEventArgs As PropertyChangingEventArgs = New PropertyChangingEventArgs(String.Empty)

	Private _id As Integer

	Private _idMag As Integer

	Private _numero As String

	Private _montantInitial As Decimal

	Private _montantRestant As Decimal

	Private _montantFacture As Decimal

	Private _IdClientMairie As Integer

	Private _nomClient As String

	Private _telClient As String

	Private _dateSaisie As Date

	Private _avoirs As String

	''' <summary>
	''' Identity column, filled back after insert as for FournMag.id, so a new voucher reads 0 until
	''' SubmitChanges.
	''' </summary>
	<Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_id", AutoSync:=AutoSync.OnInsert, DbType:="Int NOT NULL IDENTITY", IsPrimaryKey:=true, IsDbGenerated:=true)>  _
	Public Property id() As Integer
		Get
			Return Me._id
		End Get
		Set
			If ((Me._id = value)  _
						= false) Then
				Me.SendPropertyChanging
				Me._id = value
				Me.SendPropertyChanged("id")
			End If
		End Set
	End Property

	<Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_idMag", DbType:="Int NOT NULL")>  _
	Public Property idMag() As Integer
		Get
			Return Me._idMag
		End Get
		Set
			If ((Me._idMag = value)  _
						= false) Then
				Me.SendPropertyChanging
				Me._idMag = value
				Me.SendPropertyChanged("idMag")
			End If
		End Set
	End Property

	''' <summary>
	''' Required text of up to 50 characters. The mapping declares no uniqueness, so duplicate
	''' numbers are not caught here.
	''' </summary>
	<Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_numero", DbType:="VarChar(50) NOT NULL", CanBeNull:=false)>  _
	Public Property numero() As String
		Get
			Return Me._numero
		End Get
		Set
			If (String.Equals(Me._numero, value) = false) Then
				Me.SendPropertyChanging
				Me._numero = value
				Me.SendPropertyChanged("numero")
			End If
		End Set
	End Property

	''' <summary>
	''' montantInitial, montantRestant and montantFacture are three independent columns. Each setter
	''' writes only its own field, and no setter adjusts another amount.
	''' </summary>
	<Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_montantInitial", DbType:="Decimal(19,2) NOT NULL")>  _
	Public Property montantInitial() As Decimal
		Get
			Return Me._montantInitial
		End Get
		Set
			If ((Me._montantInitial = value)  _
						= false) Then
				Me.SendPropertyChanging
				Me._montantInitial = value
				Me.SendPropertyChanged("montantInitial")
			End If
		End Set
	End Property

	<Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_montantRestant", DbType:="Decimal(19,2) NOT NULL")>  _
	Public Property montantRestant() As Decimal
		Get
			Return Me._montantRestant
		End Get
		Set
			If ((Me._montantRestant = value)  _
						= false) Then
				Me.SendPropertyChanging
				Me._montantRestant = value
				Me.SendPropertyChanged("montantRestant")
			End If
		End Set
	End Property

	<Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_montantFacture", DbType:="Decimal(19,2) NOT NULL")>  _
	Public Property montantFacture() As Decimal
		Get
			Return Me._montantFacture
		End Get
		Set
			If ((Me._montantFacture = value)  _
						= false) Then
				Me.SendPropertyChanging
				Me._montantFacture = value
				Me.SendPropertyChanged("montantFacture")
			End If
		End Set
	End Property

	''' <summary>
	''' A plain Int with no association mapped, so the mapping does not check it against FournMag or
	''' Client.
	''' </summary>
	<Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_IdClientMairie", DbType:="Int NOT NULL")>  _
	Public Property IdClientMairie() As Integer
		Get
			Return Me._IdClientMairie
		End Get
		Set
			If ((Me._IdClientMairie = value)  _
						= false) Then
				Me.SendPropertyChanging
				Me._IdClientMairie = value
				Me.SendPropertyChanged("IdClientMairie")
			End If
		End Set
	End Property

	''' <summary>
	''' Limited to 25 characters, shorter than telClient.
	''' </summary>
	<Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_nomClient", DbType:="VarChar(25)")>  _
	Public Property nomClient() As String
		Get
			Return Me._nomClient
		End Get
		Set
			If (String.Equals(Me._nomClient, value) = false) Then
				Me.SendPropertyChanging
				Me._nomClient = value
				Me.SendPropertyChanged("nomClient")
			End If
		End Set
	End Property

	<Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_telClient", DbType:="VarChar(50)")>  _
	Public Property telClient() As String
		Get
			Return Me._telClient
		End Get
		Set
			If (String.Equals(Me._telClient, value) = false) Then
				Me.SendPropertyChanging
				Me._telClient = value
				Me.SendPropertyChanged("telClient")
			End If
		End Set
	End Property

	''' <summary>
	''' Same range rule as AvAc.dateAvAc: a default Date fails the insert.
	''' </summary>
	<Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_dateSaisie", DbType:="DateTime NOT NULL")>  _
	Public Property dateSaisie() As Date
		Get
			Return Me._dateSaisie
		End Get
		Set
			If ((Me._dateSaisie = value)  _
						= false) Then
				Me.SendPropertyChanging
				Me._dateSaisie = value
				Me.SendPropertyChanged("dateSaisie")
			End If
		End Set
	End Property

	''' <summary>
	''' Stored as one string of at most 255 characters. Finding the voucher for a given credit note
	''' means text matching on this column, since there is no key to join on.
	''' </summary>
	<Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_avoirs", DbType:="VarChar(255)")>  _
	Public Property avoirs() As String
		Get
			Return Me._avoirs
		End Get
		Set
			If (String.Equals(Me._avoirs, value) = false) Then
				Me.SendPropertyChanging
				Me._avoirs = value
				Me.SendPropertyChanged("avoirs")
			End If
		End Set
	End Property

	Protected Overridable Sub SendPropertyChanging()
		If (Not (Me.PropertyChangingEvent) Is Nothing) Then
			RaiseEvent PropertyChanging(Me, emptyChangingEventArgs)
		End If
	End Sub

	Protected Overridable Sub SendPropertyChanged(ByVal propertyName As String)
		If (Not (Me.PropertyChangedEvent) Is Nothing) Then
			RaiseEvent PropertyChanged(Me, New PropertyChangedEventArgs(propertyName))
		End If
	End Sub
End Class
