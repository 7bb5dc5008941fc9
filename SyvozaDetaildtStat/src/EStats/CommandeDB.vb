Imports System.ComponentModel
Imports System.Data.Linq
Imports System.Data.Linq.Mapping

Namespace EStats

	''' <summary>
	''' An order from store idMag to supplier idFourn, with its lines.
	''' </summary>
	<Global.System.Data.Linq.Mapping.TableAttribute(Name:="dbo.Commande")>  _
	Public Class Commande
		Implements INotifyPropertyChanging, INotifyPropertyChanged

		Public Event PropertyChanging As PropertyChangingEventHandler Implements INotifyPropertyChanging.PropertyChanging
		Public Event PropertyChanged As PropertyChangedEventHandler Implements INotifyPropertyChanged.PropertyChanged

		''' <summary>
		''' Shared across all orders. Its empty name tells listeners that a change is coming without
		''' naming the column.
		''' </summary>
		Private Shared emptyChangingEventArgs As PropertyChangingEventArgs = New PropertyChangingEventArgs(String.Empty)

		Private _id As Integer

		Private _idFourn As Integer

		Private _idMag As Integer

		Private _dateCom As Date

		''' <summary>
		''' Holds the lines of this order, filled through the Commande_LigneCom association.
		''' </summary>
		Private _LigneComs As EntitySet(Of LigneCom)

		Public Sub New()
			' The callbacks keep both sides in step: adding a LigneCom to the set runs
			' attach_LigneComs, and removing one runs detach_LigneComs.
			Me._LigneComs = New EntitySet(Of LigneCom)(AddressOf Me.attach_LigneComs, AddressOf Me.detach_LigneComs)
		End Sub

		''' <summary>
		''' Filled by the database. AutoSync.OnInsert reads the IDENTITY value back into _id after
		''' the insert is submitted, so a new order reads 0 until then.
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

		<Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_idFourn", DbType:="Int NOT NULL")>  _
		Public Property idFourn() As Integer
			Get
				Return Me._idFourn
			End Get
			Set
				If ((Me._idFourn = value)  _
							= false) Then
					Me.SendPropertyChanging
					Me._idFourn = value
					Me.SendPropertyChanged("idFourn")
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

		<Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_dateCom", DbType:="DateTime NOT NULL")>  _
		Public Property dateCom() As Date
			Get
				Return Me._dateCom
			End Get
			Set
				If ((Me._dateCom = value)  _
							= false) Then
					Me.SendPropertyChanging
					Me._dateCom = value
					Me.SendPropertyChanged("dateCom")
				End If
			End Set
		End Property

		''' <summary>
		''' Joins this order's id to LigneCom.idCom.
		''' </summary>
		<Global.System.Data.Linq.Mapping.AssociationAttribute(Name:="Commande_LigneCom", Storage:="_LigneComs", ThisKey:="id", OtherKey:="idCom")>  _
		Public Property LigneComs() As EntitySet(Of LigneCom)
			Get
				Return Me._LigneComs
			End Get
			Set
				' Assign replaces the contents of the existing set rather than the set itself, so
				' the attach and detach callbacks stay wired.
				Me._LigneComs.Assign(value)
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

		Private Sub attach_LigneComs(ByVal entity As LigneCom)
			' The order is flagged as changing before the line's back-reference moves to it.
			Me.SendPropertyChanging
			' Setting Commande on the line is what ties the line to this order.
			entity.Commande = Me
		End Sub

		Private Sub detach_LigneComs(ByVal entity As LigneCom)
			Me.SendPropertyChanging
			' Clearing the back-reference detaches the line from this order.
			entity.Commande = Nothing
		End Sub
	End Class

	''' <summary>
	''' Row of dbo.LastLivrArt: date and quantity of the last delivery of an article to a store.
	''' </summary>
	Public Class LastLivrArtResult

		''' <summary>
		''' A result row with no key and no change events. Both fields are nullable, so a NULL from
		''' the database reads as Nothing.
		''' </summary>
		Private _LastDateLivr As Date?

		Private _LastQttLivr As Decimal?

		<Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_LastDateLivr", DbType:="DateTime")>  _
		Public Property LastDateLivr() As Date?
			Get
				Return Me._LastDateLivr
			End Get
			Set
				' Nullable Equals treats two Nothing values as equal and Nothing against a date as
				' different, so this comparison needs no null check.
				If (Me._LastDateLivr.Equals(value) = false) Then
					Me._LastDateLivr = value
				End If
			End Set
		End Property

		''' <summary>
		''' Decimal(9,2) holds at most seven digits before the decimal point and two after it.
		''' </summary>
		<Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_LastQttLivr", DbType:="Decimal(9,2)")>  _
		Public Property LastQttLivr() As Decimal?
			Get
				Return Me._LastQttLivr
			End Get
			Set
				If (Me._LastQttLivr.Equals(value) = false) Then
					Me._LastQttLivr = value
				End If
			End Set
		End Property
	End Class

	''' <summary>
	''' Row of dbo.LastComArt: date and quantity of the last order of an article for a store.
	''' </summary>
	Public Class LastComArtResult

		''' <summary>
		''' Same shape as LastLivrArtResult, but for orders instead of deliveries. Both fields are
		''' nullable for the same reason.
		''' </summary>
		Private _LastDateCom As Date?

		Private _LastQttCom As Decimal?

		<Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_LastDateCom", DbType:="DateTime")>  _
		Public Property LastDateCom() As Date?
			Get
				Return Me._LastDateCom
			End Get
			Set
				If (Me._LastDateCom.Equals(value) = false) Then
					Me._LastDateCom = value
				End If
			End Set
		End Property

		<Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_LastQttCom", DbType:="Decimal(9,2)")>  _
		Public Property LastQttCom() As Decimal?
			Get
				Return Me._LastQttCom
			End Get
			Set
				' As with the date, Nullable Equals lets Nothing be compared without a check.
				If (Me._LastQttCom.Equals(value) = false) Then
					Me._LastQttCom = value
				End If
			End Set
		End Property
	End Class

End Namespace
