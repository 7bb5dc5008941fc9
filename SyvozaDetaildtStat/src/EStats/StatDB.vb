Imports System.ComponentModel
Imports System.Data.Linq
Imports System.Data.Linq.Mapping

Namespace EStats

	''' <summary>
	''' One sale line: unit prices, quantity, day and hour ("HHmm"). idVendeur is Nothing
	''' when no seller is recorded. Read only, so no key is mapped.
	''' </summary>
	<Global.System.Data.Linq.Mapping.TableAttribute(Name:="dbo.StatVente")>  _
	Public Class StatVente
		Implements INotifyPropertyChanging, INotifyPropertyChanged

		''' <summary>
		''' Change events are still raised here. However, with no key mapped, LINQ to SQL refuses to
		''' insert, update or delete rows of this type through SubmitChanges, so the events only
		''' serve listeners.
		''' </summary>
		Public Event PropertyChanging As PropertyChangingEventHandler Implements INotifyPropertyChanging.PropertyChanging
		Public Event PropertyChanged As PropertyChangedEventHandler Implements INotifyPropertyChanged.PropertyChanged

		''' <summary>
		''' One shared args object with an empty name is used for every PropertyChanging call on
		''' every sale line.
		''' </summary>
		Private Shared emptyChangingEventArgs As PropertyChangingEventArgs = New PropertyChangingEventArgs(String.Empty)

		''' <summary>
		''' The store where the sale was made. No association is mapped, so a join to FournMag must
		''' match on this value.
		''' </summary>
		Private _idMag As Integer

		''' <summary>
		''' A BigInt like Article.id, hence Long. It is compared by value, with no mapped link to
		''' Article.
		''' </summary>
		Private _idArt As Long

		''' <summary>
		''' The model is stored on the line as well, so grouping sales by model needs no join
		''' through Article.
		''' </summary>
		Private _idMod As Integer

		''' <summary>
		''' The day of the sale. The time is kept separately as text in _heure.
		''' </summary>
		Private _date As Date

		''' <summary>
		''' Four characters, hours then minutes: 14:05 is stored as "1405". The fixed width makes
		''' text order match time order, so "0930" sorts before "1405".
		''' </summary>
		Private _heure As String

		''' <summary>
		''' Decimal(9,2), so fractional quantities such as 1.5 fit.
		''' </summary>
		Private _quantite As Decimal

		''' <summary>
		''' The unit purchase price for this line. The line's cost is quantite times this value: 2
		''' pieces at 10.00 cost 20.00.
		''' </summary>
		Private _prixAchat As Decimal

		''' <summary>
		''' The unit sale price: 2 pieces at 19.90 make 39.80 for the line.
		''' </summary>
		Private _prixVente As Decimal

		''' <summary>
		''' Integer? maps the nullable Int column.
		''' </summary>
		Private _idVendeur As Integer?

		''' <summary>
		''' Every setter in this class follows one pattern: compare, raise PropertyChanging, write,
		''' then raise PropertyChanged with the property's name.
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

		<Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_idMod", DbType:="Int NOT NULL")>  _
		Public Property idMod() As Integer
			Get
				Return Me._idMod
			End Get
			Set
				If ((Me._idMod = value)  _
							= false) Then
					Me.SendPropertyChanging
					Me._idMod = value
					Me.SendPropertyChanged("idMod")
				End If
			End Set
		End Property

		''' <summary>
		''' Name:="date" maps the column explicitly. The property is written [date] because Date is
		''' a Visual Basic keyword.
		''' </summary>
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
					Me.SendPropertyChanged("date")
				End If
			End Set
		End Property

		<Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_heure", DbType:="VarChar(4) NOT NULL", CanBeNull:=false)>  _
		Public Property heure() As String
			Get
				Return Me._heure
			End Get
			Set
				' String.Equals is ordinal and case-sensitive, so only an exact match skips the
				' events.
				If (String.Equals(Me._heure, value) = false) Then
					Me.SendPropertyChanging
					Me._heure = value
					Me.SendPropertyChanged("heure")
				End If
			End Set
		End Property

		<Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_quantite", DbType:="Decimal(9,2) NOT NULL")>  _
		Public Property quantite() As Decimal
			Get
				Return Me._quantite
			End Get
			Set
				' Decimal comparison is by value: 1.0 and 1.00 are equal and raise nothing.
				If ((Me._quantite = value)  _
							= false) Then
					Me.SendPropertyChanging
					Me._quantite = value
					Me.SendPropertyChanged("quantite")
				End If
			End Set
		End Property

		<Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_prixAchat", DbType:="Decimal(19,2) NOT NULL")>  _
		Public Property prixAchat() As Decimal
			Get
				Return Me._prixAchat
			End Get
			Set
				If ((Me._prixAchat = value)  _
							= false) Then
					Me.SendPropertyChanging
					Me._prixAchat = value
					Me.SendPropertyChanged("prixAchat")
				End If
			End Set
		End Property

		<Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_prixVente", DbType:="Decimal(19,2) NOT NULL")>  _
		Public Property prixVente() As Decimal
			Get
				Return Me._prixVente
			End Get
			Set
				If ((Me._prixVente = value)  _
							= false) Then
					Me.SendPropertyChanging
					Me._prixVente = value
					Me.SendPropertyChanged("prixVente")
				End If
			End Set
		End Property

		<Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_idVendeur", DbType:="Int")>  _
		Public Property idVendeur() As Integer?
			Get
				Return Me._idVendeur
			End Get
			Set
				' Nullable Equals treats Nothing against Nothing as equal, so no event is raised.
				' Nothing against 7 differs and raises both events.
				If (Me._idVendeur.Equals(value) = false) Then
					Me.SendPropertyChanging
					Me._idVendeur = value
					Me.SendPropertyChanged("idVendeur")
				End If
			End Set
		End Property

		''' <summary>
		''' Raised only when a listener is attached. PropertyChangingEvent is the hidden delegate
		''' for the event.
		''' </summary>
		Protected Overridable Sub SendPropertyChanging()
			If (Not (Me.PropertyChangingEvent) Is Nothing) Then
				RaiseEvent PropertyChanging(Me, emptyChangingEventArgs)
			End If
		End Sub

		''' <summary>
		''' Each call builds new args carrying the changed property's name.
		''' </summary>
		Protected Overridable Sub SendPropertyChanged(ByVal propertyName As String)
			If (Not (Me.PropertyChangedEvent) Is Nothing) Then
				RaiseEvent PropertyChanged(Me, New PropertyChangedEventArgs(propertyName))
			End If
		End Sub
	End Class

	''' <summary>
	''' One purchase (reception) line with unit prices. Read only, so no key is mapped.
	''' </summary>
	<Global.System.Data.Linq.Mapping.TableAttribute(Name:="dbo.StatAchat")>  _
	Public Class StatAchat
		Implements INotifyPropertyChanging, INotifyPropertyChanged

		''' <summary>
		''' As for StatVente, change events exist, but without a key SubmitChanges cannot write
		''' these rows.
		''' </summary>
		Public Event PropertyChanging As PropertyChangingEventHandler Implements INotifyPropertyChanging.PropertyChanging
		Public Event PropertyChanged As PropertyChangedEventHandler Implements INotifyPropertyChanged.PropertyChanged

		Private Shared emptyChangingEventArgs As PropertyChangingEventArgs = New PropertyChangingEventArgs(String.Empty)

		''' <summary>
		''' The store of the purchase line. It is matched by value, with no mapped association.
		''' </summary>
		Private _idMag As Integer

		''' <summary>
		''' A BigInt, hence Long, matching Article.id and StatVente.idArt.
		''' </summary>
		Private _idArt As Long

		''' <summary>
		''' The model is kept on the line, as in StatVente, so totals by model need no join.
		''' </summary>
		Private _idMod As Integer

		''' <summary>
		''' Unlike StatVente, this table has no hour column, so purchases carry only a date.
		''' </summary>
		Private _date As Date

		''' <summary>
		''' Uses the same Decimal(9,2) scale as StatVente.quantite, so purchase and sale quantities
		''' add up directly.
		''' </summary>
		Private _quantite As Decimal

		''' <summary>
		''' The unit purchase price: 3 pieces at 8.00 cost 24.00.
		''' </summary>
		Private _prixAchat As Decimal

		''' <summary>
		''' The sale price is carried on the purchase line too, so one row holds both prices of the
		''' reception.
		''' </summary>
		Private _prixVente As Decimal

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

		<Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_idMod", DbType:="Int NOT NULL")>  _
		Public Property idMod() As Integer
			Get
				Return Me._idMod
			End Get
			Set
				If ((Me._idMod = value)  _
							= false) Then
					Me.SendPropertyChanging
					Me._idMod = value
					Me.SendPropertyChanged("idMod")
				End If
			End Set
		End Property

		''' <summary>
		''' Bracketed because Date is a keyword, and mapped by name to the column "date".
		''' </summary>
		<Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_date", Name:="date", DbType:="DateTime NOT NULL")>  _
		Public Property [date]() As Date
			Get
				Return Me._date
			End Get
			Set
				' Date comparison is exact, so the same day at a different hour counts as a
				' change.
				If ((Me._date = value)  _
							= false) Then
					Me.SendPropertyChanging
					Me._date = value
					Me.SendPropertyChanged("date")
				End If
			End Set
		End Property

		<Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_quantite", DbType:="Decimal(9,2) NOT NULL")>  _
		Public Property quantite() As Decimal
			Get
				Return Me._quantite
			End Get
			Set
				If ((Me._quantite = value)  _
							= false) Then
					Me.SendPropertyChanging
					Me._quantite = value
					Me.SendPropertyChanged("quantite")
				End If
			End Set
		End Property

		<Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_prixAchat", DbType:="Decimal(19,2) NOT NULL")>  _
		Public Property prixAchat() As Decimal
			Get
				Return Me._prixAchat
			End Get
			Set
				If ((Me._prixAchat = value)  _
							= false) Then
					Me.SendPropertyChanging
					Me._prixAchat = value
					Me.SendPropertyChanged("prixAchat")
				End If
			End Set
		End Property

		<Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_prixVente", DbType:="Decimal(19,2) NOT NULL")>  _
		Public Property prixVente() As Decimal
			Get
				Return Me._prixVente
			End Get
			Set
				If ((Me._prixVente = value)  _
							= false) Then
					Me.SendPropertyChanging
					Me._prixVente = value
					Me.SendPropertyChanged("prixVente")
				End If
			End Set
		End Property

		''' <summary>
		''' The same shared empty-named args as in StatVente, so the changing column is not
		''' identified.
		''' </summary>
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
	''' Daily totals of a store: sales incl. and excl. VAT, purchases, pieces, sales, passages
	''' and the five VAT amounts.
	''' </summary>
	<Global.System.Data.Linq.Mapping.TableAttribute(Name:="dbo.StatMag")>  _
	Public Class StatMag
		Implements INotifyPropertyChanging, INotifyPropertyChanged

		''' <summary>
		''' Unlike the line tables, this class maps a key, so its rows can be tracked and written
		''' back.
		''' </summary>
		Public Event PropertyChanging As PropertyChangingEventHandler Implements INotifyPropertyChanging.PropertyChanging
		Public Event PropertyChanged As PropertyChangedEventHandler Implements INotifyPropertyChanged.PropertyChanged

		Private Shared emptyChangingEventArgs As PropertyChangingEventArgs = New PropertyChangingEventArgs(String.Empty)

		''' <summary>
		''' Spelled idmag in lower case, unlike idMag elsewhere. Queries must use this exact
		''' spelling.
		''' </summary>
		Private _idmag As Integer

		''' <summary>
		''' Together with idmag, this forms the key. The match is on the exact DateTime, so 00:00
		''' and 12:00 on the same day are different rows.
		''' </summary>
		Private _date As Date

		''' <summary>
		''' The total including VAT. totVenteHT holds the same sales without VAT, so the difference
		''' is the VAT: 120.00 and 100.00 leave 20.00.
		''' </summary>
		Private _totVente As Decimal

		Private _totVenteHT As Decimal

		''' <summary>
		''' The purchase total for the day, in Decimal(19,2).
		''' </summary>
		Private _totAchat As Decimal

		''' <summary>
		''' A Decimal, so fractional pieces count, for example 2.5. nbrVente, next to it, is a whole
		''' count of sales.
		''' </summary>
		Private _nbrArticle As Decimal

		Private _nbrVente As Integer

		''' <summary>
		''' Footfall as a whole count, kept alongside the sales so both can be read from one row.
		''' </summary>
		Private _nbrPassage As Integer

		''' <summary>
		''' The first of five separate VAT amount columns, montantTVA1 to montantTVA5, each
		''' Decimal(19,2). Which rate each one holds is not set in this class.
		''' </summary>
		Private _montantTVA1 As Decimal

		Private _montantTVA2 As Decimal

		Private _montantTVA3 As Decimal

		Private _montantTVA4 As Decimal

		Private _montantTVA5 As Decimal

		''' <summary>
		''' A key column: with date, it gives one row per store per day.
		''' </summary>
		<Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_idmag", DbType:="Int NOT NULL", IsPrimaryKey:=true)>  _
		Public Property idmag() As Integer
			Get
				Return Me._idmag
			End Get
			Set
				If ((Me._idmag = value)  _
							= false) Then
					Me.SendPropertyChanging
					Me._idmag = value
					Me.SendPropertyChanged("idmag")
				End If
			End Set
		End Property

		''' <summary>
		''' Part of the key, mapped by name to the column "date".
		''' </summary>
		<Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_date", Name:="date", DbType:="DateTime NOT NULL", IsPrimaryKey:=true)>  _
		Public Property [date]() As Date
			Get
				Return Me._date
			End Get
			Set
				If ((Me._date = value)  _
							= false) Then
					Me.SendPropertyChanging
					Me._date = value
					Me.SendPropertyChanged("date")
				End If
			End Set
		End Property

		<Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_totVente", DbType:="Decimal(19,2) NOT NULL")>  _
		Public Property totVente() As Decimal
			Get
				Return Me._totVente
			End Get
			Set
				' Decimal comparison is by value, so assigning 100.0 over 100.00 raises nothing.
				If ((Me._totVente = value)  _
							= false) Then
					Me.SendPropertyChanging
					Me._totVente = value
					Me.SendPropertyChanged("totVente")
				End If
			End Set
		End Property

		''' <summary>
		''' Sales without VAT, compared by value in the same way.
		''' </summary>
		<Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_totVenteHT", DbType:="Decimal(19,2) NOT NULL")>  _
		Public Property totVenteHT() As Decimal
			Get
				Return Me._totVenteHT
			End Get
			Set
				If ((Me._totVenteHT = value)  _
							= false) Then
					Me.SendPropertyChanging
					Me._totVenteHT = value
					Me.SendPropertyChanged("totVenteHT")
				End If
			End Set
		End Property

		<Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_totAchat", DbType:="Decimal(19,2) NOT NULL")>  _
		Public Property totAchat() As Decimal
			Get
				Return Me._totAchat
			End Get
			Set
				If ((Me._totAchat = value)  _
							= false) Then
					Me.SendPropertyChanging
					Me._totAchat = value
					Me.SendPropertyChanged("totAchat")
				End If
			End Set
		End Property

		<Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_nbrArticle", DbType:="Decimal(9,2) NOT NULL")>  _
		Public Property nbrArticle() As Decimal
			Get
				Return Me._nbrArticle
			End Get
			Set
				If ((Me._nbrArticle = value)  _
							= false) Then
					Me.SendPropertyChanging
					Me._nbrArticle = value
					Me.SendPropertyChanged("nbrArticle")
				End If
			End Set
		End Property

		<Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_nbrVente", DbType:="Int NOT NULL")>  _
		Public Property nbrVente() As Integer
			Get
				Return Me._nbrVente
			End Get
			Set
				If ((Me._nbrVente = value)  _
							= false) Then
					Me.SendPropertyChanging
					Me._nbrVente = value
					Me.SendPropertyChanged("nbrVente")
				End If
			End Set
		End Property

		''' <summary>
		''' A whole number, so a change of even one passage raises both events.
		''' </summary>
		<Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_nbrPassage", DbType:="Int NOT NULL")>  _
		Public Property nbrPassage() As Integer
			Get
				Return Me._nbrPassage
			End Get
			Set
				If ((Me._nbrPassage = value)  _
							= false) Then
					Me.SendPropertyChanging
					Me._nbrPassage = value
					Me.SendPropertyChanged("nbrPassage")
				End If
			End Set
		End Property

		<Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_montantTVA1", DbType:="Decimal(19,2) NOT NULL")>  _
		Public Property montantTVA1() As Decimal
			Get
				Return Me._montantTVA1
			End Get
			Set
				If ((Me._montantTVA1 = value)  _
							= false) Then
					Me.SendPropertyChanging
					Me._montantTVA1 = value
					Me.SendPropertyChanged("montantTVA1")
				End If
			End Set
		End Property

		<Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_montantTVA2", DbType:="Decimal(19,2) NOT NULL")>  _
		Public Property montantTVA2() As Decimal
			Get
				Return Me._montantTVA2
			End Get
			Set
				If ((Me._montantTVA2 = value)  _
							= false) Then
					Me.SendPropertyChanging
					Me._montantTVA2 = value
					Me.SendPropertyChanged("montantTVA2")
				End If
			End Set
		End Property

		<Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_montantTVA3", DbType:="Decimal(19,2) NOT NULL")>  _
		Public Property montantTVA3() As Decimal
			Get
				Return Me._montantTVA3
			End Get
			Set
				If ((Me._montantTVA3 = value)  _
							= false) Then
					Me.SendPropertyChanging
					Me._montantTVA3 = value
					Me.SendPropertyChanged("montantTVA3")
				End If
			End Set
		End Property

		<Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_montantTVA4", DbType:="Decimal(19,2) NOT NULL")>  _
		Public Property montantTVA4() As Decimal
			Get
				Return Me._montantTVA4
			End Get
			Set
				If ((Me._montantTVA4 = value)  _
							= false) Then
					Me.SendPropertyChanging
					Me._montantTVA4 = value
					Me.SendPropertyChanged("montantTVA4")
				End If
			End Set
		End Property

		<Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_montantTVA5", DbType:="Decimal(19,2) NOT NULL")>  _
		Public Property montantTVA5() As Decimal
			Get
				Return Me._montantTVA5
			End Get
			Set
				If ((Me._montantTVA5 = value)  _
							= false) Then
					Me.SendPropertyChanging
					Me._montantTVA5 = value
					Me.SendPropertyChanged("montantTVA5")
				End If
			End Set
		End Property

		''' <summary>
		''' PropertyChanging goes out before the write, so change tracking sees the old totals.
		''' </summary>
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
	''' Daily totals of a client (FournMag of type 3).
	''' </summary>
	<Global.System.Data.Linq.Mapping.TableAttribute(Name:="dbo.StatClient")>  _
	Public Class StatClient
		Implements INotifyPropertyChanging, INotifyPropertyChanged

		Public Event PropertyChanging As PropertyChangingEventHandler Implements INotifyPropertyChanging.PropertyChanging
		Public Event PropertyChanged As PropertyChangedEventHandler Implements INotifyPropertyChanged.PropertyChanged

		Private Shared emptyChangingEventArgs As PropertyChangingEventArgs = New PropertyChangingEventArgs(String.Empty)

		''' <summary>
		''' Forms the key together with date. Unlike StatMag, this class has no passage or VAT
		''' columns.
		''' </summary>
		Private _idClient As Integer

		Private _date As Date

		Private _totVente As Decimal

		Private _totVenteHT As Decimal

		Private _totAchat As Decimal

		''' <summary>
		''' Decimal(9,2), like StatMag.nbrArticle.
		''' </summary>
		Private _nbrArticle As Decimal

		Private _nbrVente As Integer

		<Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_idClient", DbType:="Int NOT NULL", IsPrimaryKey:=true)>  _
		Public Property idClient() As Integer
			Get
				Return Me._idClient
			End Get
			Set
				If ((Me._idClient = value)  _
							= false) Then
					Me.SendPropertyChanging
					Me._idClient = value
					Me.SendPropertyChanged("idClient")
				End If
			End Set
		End Property

		''' <summary>
		''' An exact DateTime key, as in StatMag.
		''' </summary>
		<Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_date", Name:="date", DbType:="DateTime NOT NULL", IsPrimaryKey:=true)>  _
		Public Property [date]() As Date
			Get
				Return Me._date
			End Get
			Set
				If ((Me._date = value)  _
							= false) Then
					Me.SendPropertyChanging
					Me._date = value
					Me.SendPropertyChanged("date")
				End If
			End Set
		End Property

		''' <summary>
		''' The total including VAT; totVenteHT below holds the same sales without VAT.
		''' </summary>
		<Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_totVente", DbType:="Decimal(19,2) NOT NULL")>  _
		Public Property totVente() As Decimal
			Get
				Return Me._totVente
			End Get
			Set
				If ((Me._totVente = value)  _
							= false) Then
					Me.SendPropertyChanging
					Me._totVente = value
					Me.SendPropertyChanged("totVente")
				End If
			End Set
		End Property

		<Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_totVenteHT", DbType:="Decimal(19,2) NOT NULL")>  _
		Public Property totVenteHT() As Decimal
			Get
				Return Me._totVenteHT
			End Get
			Set
				If ((Me._totVenteHT = value)  _
							= false) Then
					Me.SendPropertyChanging
					Me._totVenteHT = value
					Me.SendPropertyChanged("totVenteHT")
				End If
			End Set
		End Property

		<Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_totAchat", DbType:="Decimal(19,2) NOT NULL")>  _
		Public Property totAchat() As Decimal
			Get
				Return Me._totAchat
			End Get
			Set
				If ((Me._totAchat = value)  _
							= false) Then
					Me.SendPropertyChanging
					Me._totAchat = value
					Me.SendPropertyChanged("totAchat")
				End If
			End Set
		End Property

		<Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_nbrArticle", DbType:="Decimal(9,2) NOT NULL")>  _
		Public Property nbrArticle() As Decimal
			Get
				Return Me._nbrArticle
			End Get
			Set
				If ((Me._nbrArticle = value)  _
							= false) Then
					Me.SendPropertyChanging
					Me._nbrArticle = value
					Me.SendPropertyChanged("nbrArticle")
				End If
			End Set
		End Property

		<Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_nbrVente", DbType:="Int NOT NULL")>  _
		Public Property nbrVente() As Integer
			Get
				Return Me._nbrVente
			End Get
			Set
				If ((Me._nbrVente = value)  _
							= false) Then
					Me.SendPropertyChanging
					Me._nbrVente = value
					Me.SendPropertyChanged("nbrVente")
				End If
			End Set
		End Property

		''' <summary>
		''' Uses shared empty-named args, as the other entities do.
		''' </summary>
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
	''' Stock of an article in a store, with its average purchase price and sale price.
	''' </summary>
	<Global.System.Data.Linq.Mapping.TableAttribute(Name:="dbo.StockMag")>  _
	Public Class StockMag
		Implements INotifyPropertyChanging, INotifyPropertyChanged

		Public Event PropertyChanging As PropertyChangingEventHandler Implements INotifyPropertyChanging.PropertyChanging
		Public Event PropertyChanged As PropertyChangedEventHandler Implements INotifyPropertyChanged.PropertyChanged

		Private Shared emptyChangingEventArgs As PropertyChangingEventArgs = New PropertyChangingEventArgs(String.Empty)

		''' <summary>
		''' Together with idArt, this forms the key: one row per article per store.
		''' </summary>
		Private _idMag As Integer

		Private _idArt As Long

		''' <summary>
		''' Decimal(9,2), so partial quantities such as 0.5 fit.
		''' </summary>
		Private _quantite As Decimal

		''' <summary>
		''' The average purchase price, unlike Article.dernierPA, which is the last purchase price.
		''' </summary>
		Private _prixAchatMoy As Decimal

		''' <summary>
		''' A per-unit price. Valuing the row at sale price means quantite × prixVente: 4 × 25.00 =
		''' 100.00.
		''' </summary>
		Private _prixVente As Decimal

		<Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_idMag", DbType:="Int NOT NULL", IsPrimaryKey:=true)>  _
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
		''' A BigInt key part, matching Article.id.
		''' </summary>
		<Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_idArt", DbType:="BigInt NOT NULL", IsPrimaryKey:=true)>  _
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

		<Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_quantite", DbType:="Decimal(9,2) NOT NULL")>  _
		Public Property quantite() As Decimal
			Get
				Return Me._quantite
			End Get
			Set
				' Decimal comparison means equal values skip the events whatever their scale.
				If ((Me._quantite = value)  _
							= false) Then
					Me.SendPropertyChanging
					Me._quantite = value
					Me.SendPropertyChanged("quantite")
				End If
			End Set
		End Property

		<Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_prixAchatMoy", DbType:="Decimal(19,2) NOT NULL")>  _
		Public Property prixAchatMoy() As Decimal
			Get
				Return Me._prixAchatMoy
			End Get
			Set
				If ((Me._prixAchatMoy = value)  _
							= false) Then
					Me.SendPropertyChanging
					Me._prixAchatMoy = value
					Me.SendPropertyChanged("prixAchatMoy")
				End If
			End Set
		End Property

		<Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_prixVente", DbType:="Decimal(19,2) NOT NULL")>  _
		Public Property prixVente() As Decimal
			Get
				Return Me._prixVente
			End Get
			Set
				If ((Me._prixVente = value)  _
							= false) Then
					Me.SendPropertyChanging
					Me._prixVente = value
					Me.SendPropertyChanged("prixVente")
				End If
			End Set
		End Property

		''' <summary>
		''' Uses shared empty-named args, so listeners cannot tell which column is changing.
		''' </summary>
		Protected Overridable Sub SendPropertyChanging()
			If (Not (Me.PropertyChangingEvent) Is Nothing) Then
				RaiseEvent PropertyChanging(Me, emptyChangingEventArgs)
			End If
		End Sub

		''' <summary>
		''' Each call carries the changed property's name, for example "quantite".
		''' </summary>
		Protected Overridable Sub SendPropertyChanged(ByVal propertyName As String)
			If (Not (Me.PropertyChangedEvent) Is Nothing) Then
				RaiseEvent PropertyChanged(Me, New PropertyChangedEventArgs(propertyName))
			End If
		End Sub
	End Class

End Namespace
