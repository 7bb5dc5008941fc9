Imports System.ComponentModel
Imports System.Data.Linq
Imports System.Data.Linq.Mapping

Namespace EFidel

	''' <summary>
	''' Loyalty data: SMS templates and sends.
	''' </summary>
	<Global.System.Data.Linq.Mapping.DatabaseAttribute(Name:="Detail")>  _
	Public Class dcRechFidelDataContext
		Inherits System.Data.Linq.DataContext

		''' <summary>
		''' Shared so the attribute-based mapping model is built once and reused by every context
		''' instance created below.
		''' </summary>
		Private Shared mappingSource As System.Data.Linq.Mapping.MappingSource = New AttributeMappingSource()

		''' <summary>
		''' The connection target comes entirely from this argument; the DatabaseAttribute name is
		''' only mapping metadata.
		''' </summary>
		Public Sub New(ByVal connection As String)
			MyBase.New(connection, mappingSource)
		End Sub

		''' <summary>
		''' Returns this context's table for SMSModele. New templates added through it are written
		''' on SubmitChanges of the same context.
		''' </summary>
		Public ReadOnly Property SMSModele() As System.Data.Linq.Table(Of SMSModele)
			Get
				Return Me.GetTable(Of SMSModele)
			End Get
		End Property

		''' <summary>
		''' SMSBatch rows are queried and inserted through this table. Each row refers to its
		''' template only by the integer idModele.
		''' </summary>
		Public ReadOnly Property SMSBatch() As System.Data.Linq.Table(Of SMSBatch)
			Get
				Return Me.GetTable(Of SMSBatch)
			End Get
		End Property
	End Class

	''' <summary>
	''' An SMS template; an inactive one is hidden unless asked for.
	''' </summary>
	<Global.System.Data.Linq.Mapping.TableAttribute(Name:="dbo.SMSModele")>  _
	Public Class SMSModele
		Implements INotifyPropertyChanging, INotifyPropertyChanged

		Public Event PropertyChanging As PropertyChangingEventHandler Implements INotifyPropertyChanging.PropertyChanging
		Public Event PropertyChanged As PropertyChangedEventHandler Implements INotifyPropertyChanged.PropertyChanged

		''' <summary>
		''' One shared instance with an empty name is passed for every changing notification, so
		''' handlers cannot tell which property is about to change.
		''' </summary>
		Private Shared emptyChangingEventArgs As PropertyChangingEventArgs = New PropertyChangingEventArgs(String.Empty)

		Private _id As Integer

		Private _nom As String

		Private _contenu As String

		Private _inactif As Boolean

		''' <summary>
		''' Identity column: the value is generated on insert and copied back by AutoSync.OnInsert,
		''' so a new template reads 0 until SubmitChanges.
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

		<Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_nom", DbType:="VarChar(50) NOT NULL", CanBeNull:=false)>  _
		Public Property nom() As String
			Get
				Return Me._nom
			End Get
			Set
				If (String.Equals(Me._nom, value) = false) Then
					Me.SendPropertyChanging
					Me._nom = value
					Me.SendPropertyChanged("nom")
				End If
			End Set
		End Property

		''' <summary>
		''' Required text of up to 1000 characters, stored as given with no processing here.
		''' </summary>
		<Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_contenu", DbType:="VarChar(1000) NOT NULL", CanBeNull:=false)>  _
		Public Property contenu() As String
			Get
				Return Me._contenu
			End Get
			Set
				If (String.Equals(Me._contenu, value) = false) Then
					Me.SendPropertyChanging
					Me._contenu = value
					Me.SendPropertyChanged("contenu")
				End If
			End Set
		End Property

		''' <summary>
		''' The mapping applies no filter. A query on SMSModele returns inactive rows too unless it
		''' tests this flag, which defaults to False for a new template.
		''' </summary>
		<Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_inactif", DbType:="Bit NOT NULL")>  _
		Public Property inactif() As Boolean
			Get
				Return Me._inactif
			End Get
			Set
				If ((Me._inactif = value)  _
							= false) Then
					Me.SendPropertyChanging
					Me._inactif = value
					Me.SendPropertyChanged("inactif")
				End If
			End Set
		End Property

		''' <summary>
		''' The changing notification lets the tracking context record original values before the
		''' field is overwritten.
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
	''' An SMS send made from a template; dateEnvoi is the scheduled time, Nothing to send at once.
	''' </summary>
	<Global.System.Data.Linq.Mapping.TableAttribute(Name:="dbo.SMSBatch")>  _
	Public Class SMSBatch
		Implements INotifyPropertyChanging, INotifyPropertyChanged

		Public Event PropertyChanging As PropertyChangingEventHandler Implements INotifyPropertyChanging.PropertyChanging
		Public Event PropertyChanged As PropertyChangedEventHandler Implements INotifyPropertyChanged.PropertyChanged

		Private Shared emptyChangingEventArgs As PropertyChangingEventArgs = New PropertyChangingEventArgs(String.Empty)

		Private _id As Integer

		''' <summary>
		''' A plain Int with no association to SMSModele, so the mapping does not check that the
		''' template exists.
		''' </summary>
		Private _idModele As Integer

		''' <summary>
		''' Required DateTime: a value left at its default lies outside the SQL Server datetime
		''' range, and the insert fails.
		''' </summary>
		Private _dateCreation As Date

		Private _nom As String

		''' <summary>
		''' A Nullable Date, so the column can hold NULL.
		''' </summary>
		Private _dateEnvoi As Date?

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

		<Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_idModele", DbType:="Int NOT NULL")>  _
		Public Property idModele() As Integer
			Get
				Return Me._idModele
			End Get
			Set
				If ((Me._idModele = value)  _
							= false) Then
					Me.SendPropertyChanging
					Me._idModele = value
					Me.SendPropertyChanged("idModele")
				End If
			End Set
		End Property

		<Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_dateCreation", DbType:="DateTime NOT NULL")>  _
		Public Property dateCreation() As Date
			Get
				Return Me._dateCreation
			End Get
			Set
				If ((Me._dateCreation = value)  _
							= false) Then
					Me.SendPropertyChanging
					Me._dateCreation = value
					Me.SendPropertyChanged("dateCreation")
				End If
			End Set
		End Property

		<Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_nom", DbType:="VarChar(50) NOT NULL", CanBeNull:=false)>  _
		Public Property nom() As String
			Get
				Return Me._nom
			End Get
			Set
				If (String.Equals(Me._nom, value) = false) Then
					Me.SendPropertyChanging
					Me._nom = value
					Me.SendPropertyChanged("nom")
				End If
			End Set
		End Property

		<Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_dateEnvoi", DbType:="DateTime")>  _
		Public Property dateEnvoi() As Date?
			Get
				Return Me._dateEnvoi
			End Get
			Set
				' An unset date (Date.MinValue) means an immediate send: it is stored as NULL.
				If value = Date.MinValue Then value = Nothing
				' When value arrives as Nothing, the lifted comparison above yields Nothing, which
				' If treats as False, so Nothing passes through unchanged. Nullable Equals treats
				' two Nothings as equal. For example, assigning Date.MinValue to a batch whose
				' date is already NULL turns it into Nothing, compares equal, and raises no event.
				If (Me._dateEnvoi.Equals(value) = false) Then
					Me.SendPropertyChanging
					Me._dateEnvoi = value
					Me.SendPropertyChanged("dateEnvoi")
				End If
			End Set
		End Property

		Protected Overridable Sub SendPropertyChanging()
			If (Not (Me.PropertyChangingEvent) Is Nothing) Then
				RaiseEvent PropertyChanging(Me, emptyChangingEventArgs)
			End If
		End Sub

		''' <summary>
		''' The changed notification names the property, so a bound control refreshes only that
		''' member.
		''' </summary>
		Protected Overridable Sub SendPropertyChanged(ByVal propertyName As String)
			If (Not (Me.PropertyChangedEvent) Is Nothing) Then
				RaiseEvent PropertyChanged(Me, New PropertyChangedEventArgs(propertyName))
			End If
		End Sub
	End Class

End Namespace
