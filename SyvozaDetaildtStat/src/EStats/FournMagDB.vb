Imports System.ComponentModel
Imports System.Data.Linq
Imports System.Data.Linq.Mapping

Namespace EStats

	''' <summary>
	''' Suppliers (type 1), stores and clients (type 3) share dbo.FournMag. The two sets
	''' hold the store's objectives and register days.
	''' </summary>
	<Global.System.Data.Linq.Mapping.TableAttribute(Name:="dbo.FournMag")>  _
	Public Class FournMag
		Implements INotifyPropertyChanging, INotifyPropertyChanged

		Public Event PropertyChanging As PropertyChangingEventHandler Implements INotifyPropertyChanging.PropertyChanging
		Public Event PropertyChanged As PropertyChangedEventHandler Implements INotifyPropertyChanged.PropertyChanged

		Private Shared emptyChangingEventArgs As PropertyChangingEventArgs = New PropertyChangingEventArgs(String.Empty)

		Private _id As Integer

		''' <summary>
		''' Suppliers, stores and clients share this table, so queries must filter on this column to
		''' tell them apart.
		''' </summary>
		Private _type As Integer

		''' <summary>
		''' The column is NOT NULL, so a row with Nothing here fails when it is written. Text longer
		''' than 32 characters does not fit the VarChar(32) column.
		''' </summary>
		Private _raison_sociale As String

		''' <summary>
		''' Unlike raison_sociale, this column accepts NULL, so Nothing is a valid value.
		''' </summary>
		Private _email As String

		Private _Objectifs As EntitySet(Of Objectif)

		Private _Caisses As EntitySet(Of Caisse)

		Public Sub New()
			' Both sets are created before any use. Each one has callbacks that set or clear the
			' child's FournMag reference.
			Me._Objectifs = New EntitySet(Of Objectif)(AddressOf Me.attach_Objectifs, AddressOf Me.detach_Objectifs)
			Me._Caisses = New EntitySet(Of Caisse)(AddressOf Me.attach_Caisses, AddressOf Me.detach_Caisses)
		End Sub

		''' <summary>
		''' Generated by the database and read back after insert through AutoSync.OnInsert. A new
		''' row reads 0 until it is submitted.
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

		<Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_raison_sociale", DbType:="VarChar(32) NOT NULL", CanBeNull:=false)>  _
		Public Property raison_sociale() As String
			Get
				Return Me._raison_sociale
			End Get
			Set
				' The shared String.Equals accepts Nothing on either side. Nothing and "" count as
				' different, so replacing one with the other raises both events.
				If (String.Equals(Me._raison_sociale, value) = false) Then
					Me.SendPropertyChanging
					Me._raison_sociale = value
					Me.SendPropertyChanged("raison_sociale")
				End If
			End Set
		End Property

		<Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_email", DbType:="VarChar(100)")>  _
		Public Property email() As String
			Get
				Return Me._email
			End Get
			Set
				If (String.Equals(Me._email, value) = false) Then
					Me.SendPropertyChanging
					Me._email = value
					Me.SendPropertyChanged("email")
				End If
			End Set
		End Property

		''' <summary>
		''' Matches this id to Objectif.idMag, so a store's objectives hang off its row.
		''' </summary>
		<Global.System.Data.Linq.Mapping.AssociationAttribute(Name:="FournMag_Objectif", Storage:="_Objectifs", ThisKey:="id", OtherKey:="idMag")>  _
		Public Property Objectifs() As EntitySet(Of Objectif)
			Get
				Return Me._Objectifs
			End Get
			Set
				Me._Objectifs.Assign(value)
			End Set
		End Property

		''' <summary>
		''' Register days match this id on Caisse.idMag in the same way.
		''' </summary>
		<Global.System.Data.Linq.Mapping.AssociationAttribute(Name:="FournMag_Caisse", Storage:="_Caisses", ThisKey:="id", OtherKey:="idMag")>  _
		Public Property Caisses() As EntitySet(Of Caisse)
			Get
				Return Me._Caisses
			End Get
			Set
				' Assign refills the existing set and keeps its callbacks.
				Me._Caisses.Assign(value)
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

		Private Sub attach_Objectifs(ByVal entity As Objectif)
			' Raised on the store before the objective's FournMag reference moves to it.
			Me.SendPropertyChanging
			entity.FournMag = Me
		End Sub

		Private Sub detach_Objectifs(ByVal entity As Objectif)
			Me.SendPropertyChanging
			entity.FournMag = Nothing
		End Sub

		Private Sub attach_Caisses(ByVal entity As Caisse)
			Me.SendPropertyChanging
			entity.FournMag = Me
		End Sub

		''' <summary>
		''' Detaching a register day clears its FournMag reference.
		''' </summary>
		Private Sub detach_Caisses(ByVal entity As Caisse)
			Me.SendPropertyChanging
			entity.FournMag = Nothing
		End Sub
	End Class

	''' <summary>
	''' Stores seen by a workstation (idMag, idPoste); read by raw SQL filters only.
	''' </summary>
	<Global.System.Data.Linq.Mapping.TableAttribute(Name:="dbo.magView")>  _
	Public Class magView
	End Class

End Namespace
