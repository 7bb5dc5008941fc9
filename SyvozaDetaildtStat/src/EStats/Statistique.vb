' Defines LINQ to SQL entity classes for the Objectif and Caisse tables, with each mapped property
' bound to a column through its private storage field. Every setter writes only when the value
' actually differs, and it raises PropertyChanging before the write and PropertyChanged after it,
' which is how a DataContext or a UI binding learns about edits. Both classes hold an idMag
' foreign key that is tied to a FournMag EntityRef, and assigning FournMag keeps the key and the
' other side's collection in step. Caisse also owns an EntitySet of Ticket whose attach and detach
' callbacks point each ticket back at it.
Imports System.ComponentModel
Imports System.Data.Linq
Imports System.Data.Linq.Mapping
Imports items = Syvoza.Detail.dtStat.EStats.Article
Imports item = Syvoza.Detail.dtStat.EStats.Article
Imports dcStat = Syvoza.Detail.dtStat.dcStatsDataContext

Namespace EStats
	<Global.System.Data.Linq.Mapping.TableAttribute(Name:="dbo.Objectif")>  _
	Public Class Objectif
		Implements INotifyPropertyChanging, INotifyPropertyChanged
		
		Public Event PropertyChanging As PropertyChangingEventHandler Implements INotifyPropertyChanging.PropertyChanging
		Public Event PropertyChanged As PropertyChangedEventHandler Implements INotifyPropertyChanged.PropertyChanged
		
		''' <summary>
		''' One shared argument instance with an empty property name is reused for every changing
		''' notification, so listeners learn only that some property is about to change, not which
		''' one.
		''' </summary>
		Private Shared emptyChangingEventArgs As PropertyChangingEventArgs = New PropertyChangingEventArgs(String.Empty)
		
		Private _id As Integer

		Private _idMag As Integer

		Private _date As Date

		Private _montant As Decimal
		
		Private _FournMag As EntityRef(Of FournMag)

		Public Sub New()
			' Leaves the reference in its default unloaded state, so HasLoadedOrAssignedValue
			' stays False until FournMag is assigned or loaded.
			Me._FournMag = CType(Nothing, EntityRef(Of FournMag))
		End Sub

		''' <summary>
		''' The database generates the value on insert, and AutoSync.OnInsert copies it back into
		''' _id after SubmitChanges, so a new entity reads 0 until then.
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
					' Once a FournMag is loaded or assigned, the key can only change through the
					' FournMag property, so a direct write here throws instead of letting key and
					' reference disagree.
					If Me._FournMag.HasLoadedOrAssignedValue Then
						Throw New System.Data.Linq.ForeignKeyReferenceAlreadyHasValueException
					End If
					Me.SendPropertyChanging
					Me._idMag = value
					Me.SendPropertyChanged("idMag")
				End If
			End Set
		End Property

		<Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_date", Name:="date", DbType:="DateTime NOT NULL")>  _
		Public Property [date]() As Date
			Get
				Return Me._date
			End Get
			Set
				If ((Me._date = value)  _
							= false) Then
					Me.SendPropertyChanging
					Me._date = value
					Me.SendPropertyChanged("[date]")
				End If
			End Set
		End Property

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

		<Global.System.Data.Linq.Mapping.AssociationAttribute(Name:="FournMag_Objectif", Storage:="_FournMag", ThisKey:="idMag", OtherKey:="id", IsForeignKey:=true)>  _
		Public Property FournMag() As FournMag
			Get
				Return Me._FournMag.Entity
			End Get
			Set
				' The setter also runs when the same value is assigned but nothing was loaded yet,
				' so the first assignment is always recorded.
				Dim previousValue As FournMag = Me._FournMag.Entity
				If ((Object.Equals(previousValue, value) = false)  _
							OrElse (Me._FournMag.HasLoadedOrAssignedValue = false)) Then
					Me.SendPropertyChanging
					' Entity is cleared before Remove so that, if the removal calls back into this
					' setter, that call sees Nothing on both sides with a loaded reference and
					' stops instead of recursing.
					If (Not (previousValue) Is Nothing) Then
						Me._FournMag.Entity = Nothing
						previousValue.Objectifs.Remove(Me)
					End If
					Me._FournMag.Entity = value
					If (Not (value) Is Nothing) Then
						' The key is written to the field directly rather than through idMag,
						' which would throw because the reference now has a value; for example,
						' assigning a FournMag with id 7 sets idMag to 7.
						value.Objectifs.Add(Me)
						Me._idMag = value.id
					Else
						' Nothing converts to 0 for an Integer, so clearing the reference leaves
						' idMag at 0 rather than an empty value.
						Me._idMag = Nothing
					End If
					Me.SendPropertyChanged("FournMag")
				End If
			End Set
		End Property

		Protected Overridable Sub SendPropertyChanging()
			' The changing event is raised only when a handler is attached.
			If (Not (Me.PropertyChangingEvent) Is Nothing) Then
				RaiseEvent PropertyChanging(Me, emptyChangingEventArgs)
			End If
		End Sub

		Protected Overridable Sub SendPropertyChanged(ByVal propertyName As String)
			If (Not (Me.PropertyChangedEvent) Is Nothing) Then
				' A new argument object is built only when someone is listening, and it carries
				' the property name given by the setter.
				RaiseEvent PropertyChanged(Me, New PropertyChangedEventArgs(propertyName))
			End If
		End Sub
	End Class
End Namespace

Namespace EStats
	<Global.System.Data.Linq.Mapping.TableAttribute(Name:="dbo.Caisse")>  _
	Public Class Caisse
		Implements INotifyPropertyChanging, INotifyPropertyChanged

		Public Event PropertyChanging As PropertyChangingEventHandler Implements INotifyPropertyChanging.PropertyChanging
		Public Event PropertyChanged As PropertyChangedEventHandler Implements INotifyPropertyChanged.PropertyChanged
		
		Private Shared emptyChangingEventArgs As PropertyChangingEventArgs = New PropertyChangingEventArgs(String.Empty)
		
		Private _id As Integer

		Private _idMag As Integer

		Private _date As Date

		Private _montantInitial? As Decimal

		Private _closed As Boolean

		Private _closedTime? As Date

		Private _commentaire As String

		Private _fondCaisse As Decimal

		Private _empreinte As String

		Private _remiseEspecesBanque As Decimal

		Private _Tickets As EntitySet(Of Ticket)

		Private _FournMag As EntityRef(Of FournMag)

		Public Sub New()
			' The callbacks run whenever a ticket is added to or removed from the set, including
			' through Assign, so each ticket's back-reference follows the membership.
			Me._Tickets = New EntitySet(Of Ticket)(AddressOf Me.attach_Tickets, AddressOf Me.detach_Tickets)
			Me._FournMag = CType(Nothing, EntityRef(Of FournMag))
		End Sub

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
					' As in Objectif, once the reference is set, the store is changed only through
					' FournMag.
					If Me._FournMag.HasLoadedOrAssignedValue Then
						Throw New System.Data.Linq.ForeignKeyReferenceAlreadyHasValueException
					End If
					Me.SendPropertyChanging
					Me._idMag = value
					Me.SendPropertyChanged("idMag")
				End If
			End Set
		End Property

		<Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_date", Name:="date", DbType:="DateTime NOT NULL")>  _
		Public Property [date]() As Date
			Get
				Return Me._date
			End Get
			Set
				If ((Me._date = value)  _
							= false) Then
					Me.SendPropertyChanging
					Me._date = value
					Me.SendPropertyChanged("[date]")
				End If
			End Set
		End Property

		<Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_montantInitial", DbType:="Decimal(19,2)")>  _
		Public Property montantInitial() As Decimal?
			Get
				Return Me._montantInitial
			End Get
			Set
				' Equals is used instead of = because a lifted comparison with a Nothing operand
				' yields Nothing rather than False. Nothing against 5 counts as a change, and
				' Nothing against Nothing does not.
				If (Me._montantInitial.Equals(value) = false) Then
					Me.SendPropertyChanging
					Me._montantInitial = value
					Me.SendPropertyChanged("montantInitial")
				End If
			End Set
		End Property

		<Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_closed", DbType:="Bit NOT NULL")>  _
		Public Property closed() As Boolean
			Get
				Return Me._closed
			End Get
			Set
				If ((Me._closed = value)  _
							= false) Then
					Me.SendPropertyChanging
					Me._closed = value
					Me.SendPropertyChanged("closed")
				End If
			End Set
		End Property

		<Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_closedTime", DbType:="DateTime")>  _
		Public Property closedTime() As Date?
			Get
				Return Me._closedTime
			End Get
			Set
				' This uses the same nullable Equals check as montantInitial, so setting Nothing
				' over an existing time is detected as a change.
				If (Me._closedTime.Equals(value) = false) Then
					Me.SendPropertyChanging
					Me._closedTime = value
					Me.SendPropertyChanged("closedTime")
				End If
			End Set
		End Property

		<Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_commentaire", DbType:="VarChar(250)")>  _
		Public Property commentaire() As String
			Get
				Return Me._commentaire
			End Get
			Set
				' The shared String.Equals accepts Nothing on either side and compares ordinally,
				' so "abc" replacing "ABC" counts as a change.
				If (String.Equals(Me._commentaire, value) = false) Then
					Me.SendPropertyChanging
					Me._commentaire = value
					Me.SendPropertyChanged("commentaire")
				End If
			End Set
		End Property

		<Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_fondCaisse", DbType:="Decimal(19,2) NOT NULL")>  _
		Public Property fondCaisse() As Decimal
			Get
				Return Me._fondCaisse
			End Get
			Set
				If ((Me._fondCaisse = value)  _
							= false) Then
					Me.SendPropertyChanging
					Me._fondCaisse = value
					Me.SendPropertyChanged("fondCaisse")
				End If
			End Set
		End Property

		''' <summary>
		''' The column is mapped as required with CanBeNull false, although this setter itself
		''' accepts Nothing.
		''' </summary>
		<Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_empreinte", DbType:="NVarChar(256) NOT NULL", CanBeNull:=false)>  _
		Public Property empreinte() As String
			Get
				Return Me._empreinte
			End Get
			Set
				If (String.Equals(Me._empreinte, value) = false) Then
					Me.SendPropertyChanging
					Me._empreinte = value
					Me.SendPropertyChanged("empreinte")
				End If
			End Set
		End Property

		<Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_remiseEspecesBanque", DbType:="Decimal(19,2) NOT NULL")>  _
		Public Property remiseEspecesBanque() As Decimal
			Get
				Return Me._remiseEspecesBanque
			End Get
			Set
				If ((Me._remiseEspecesBanque = value)  _
							= false) Then
					Me.SendPropertyChanging
					Me._remiseEspecesBanque = value
					Me.SendPropertyChanged("remiseEspecesBanque")
				End If
			End Set
		End Property

		<Global.System.Data.Linq.Mapping.AssociationAttribute(Name:="Caisse_Ticket", Storage:="_Tickets", ThisKey:="id", OtherKey:="idCaisse")>  _
		Public Property Tickets() As EntitySet(Of Ticket)
			Get
				Return Me._Tickets
			End Get
			Set
				' Assign replaces the set's contents, and every ticket added or removed passes
				' through attach_Tickets or detach_Tickets.
				Me._Tickets.Assign(value)
			End Set
		End Property

		<Global.System.Data.Linq.Mapping.AssociationAttribute(Name:="FournMag_Caisse", Storage:="_FournMag", ThisKey:="idMag", OtherKey:="id", IsForeignKey:=true)>  _
		Public Property FournMag() As FournMag
			Get
				Return Me._FournMag.Entity
			End Get
			Set
				Dim previousValue As FournMag = Me._FournMag.Entity
				If ((Object.Equals(previousValue, value) = false)  _
							OrElse (Me._FournMag.HasLoadedOrAssignedValue = false)) Then
					Me.SendPropertyChanging
					If (Not (previousValue) Is Nothing) Then
						Me._FournMag.Entity = Nothing
						' The reference is cleared before the collection is updated, in the same
						' order as in Objectif, so any callback from the removal ends at the
						' equality check.
						previousValue.Caisses.Remove(Me)
					End If
					Me._FournMag.Entity = value
					If (Not (value) Is Nothing) Then
						value.Caisses.Add(Me)
						' The foreign key is taken from the new store's id, so it matches the
						' reference without going through the throwing idMag setter.
						Me._idMag = value.id
					Else
						Me._idMag = Nothing
					End If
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

		Private Sub attach_Tickets(ByVal entity As Ticket)
			' The Caisse announces a change before the ticket's reference is rewritten, so a
			' tracking DataContext sees this side as modified too.
			Me.SendPropertyChanging
			entity.Caisse = Me
		End Sub

		Private Sub detach_Tickets(ByVal entity As Ticket)
			Me.SendPropertyChanging
			' Removing a ticket from the set clears its Caisse reference, which keeps both sides
			' of the Caisse_Ticket association consistent.
			entity.Caisse = Nothing
		End Sub
	End Class
End Namespace
