Imports System.ComponentModel
Imports System.Data.Linq
Imports System.Data.Linq.Mapping

Namespace EStats

	''' <summary>
	''' Footfall counted on a register day (Caisse) for the hour starting at heure.
	''' </summary>
	<Global.System.Data.Linq.Mapping.TableAttribute(Name:="dbo.Passage")>  _
	Public Class Passage
		Implements INotifyPropertyChanging, INotifyPropertyChanged

		''' <summary>
		''' LINQ to SQL change tracking listens to these two events. PropertyChanging lets it take
		''' the original values before a field is written.
		''' </summary>
		Public Event PropertyChanging As PropertyChangingEventHandler Implements INotifyPropertyChanging.PropertyChanging
		Public Event PropertyChanged As PropertyChangedEventHandler Implements INotifyPropertyChanged.PropertyChanged

		''' <summary>
		''' One shared instance with an empty property name serves every PropertyChanging event.
		''' Listeners learn that the row is about to change, but not which column.
		''' </summary>
		Private Shared emptyChangingEventArgs As PropertyChangingEventArgs = New PropertyChangingEventArgs(String.Empty)

		Private _idCaisse As Integer

		Private _heure As Date

		Private _cnt As Integer

		''' <summary>
		''' Together with heure, this forms the composite key: one row per register day per hour.
		''' </summary>
		<Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_idCaisse", DbType:="Int NOT NULL", IsPrimaryKey:=true)>  _
		Public Property idCaisse() As Integer
			Get
				Return Me._idCaisse
			End Get
			Set
				' An equal value leaves the field untouched and raises no events, so assigning the
				' same number again does not mark the row as changed.
				If ((Me._idCaisse = value)  _
							= false) Then
					Me.SendPropertyChanging
					Me._idCaisse = value
					Me.SendPropertyChanged("idCaisse")
				End If
			End Set
		End Property

		''' <summary>
		''' Key matching uses exact DateTime equality, which compares ticks, so 10:00:00 and
		''' 10:00:01 are different rows.
		''' </summary>
		<Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_heure", DbType:="DateTime NOT NULL", IsPrimaryKey:=true)>  _
		Public Property heure() As Date
			Get
				Return Me._heure
			End Get
			Set
				If ((Me._heure = value)  _
							= false) Then
					Me.SendPropertyChanging
					Me._heure = value
					Me.SendPropertyChanged("heure")
				End If
			End Set
		End Property

		<Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_cnt", DbType:="Int NOT NULL")>  _
		Public Property cnt() As Integer
			Get
				Return Me._cnt
			End Get
			Set
				If ((Me._cnt = value)  _
							= false) Then
					Me.SendPropertyChanging
					Me._cnt = value
					Me.SendPropertyChanged("cnt")
				End If
			End Set
		End Property

		Protected Overridable Sub SendPropertyChanging()
			' PropertyChangingEvent is the hidden delegate that Visual Basic declares for the
			' event. It is Nothing until something subscribes, so the event is raised only when a
			' listener exists.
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
	''' Ticket line; declared by dcStatsDataContext, not read by any job.
	''' </summary>
	<Global.System.Data.Linq.Mapping.TableAttribute(Name:="dbo.TicketLigne")>  _
	Public Class TicketLigne
	End Class

	''' <summary>
	''' Ticket payment; declared by dcStatsDataContext, not read by any job.
	''' </summary>
	<Global.System.Data.Linq.Mapping.TableAttribute(Name:="dbo.TicketReglement")>  _
	Public Class TicketReglement
	End Class

End Namespace
