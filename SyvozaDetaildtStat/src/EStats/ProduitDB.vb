Imports System.ComponentModel
Imports System.Data.Linq
Imports System.Data.Linq.Mapping

Namespace EStats

	''' <summary>
	''' An article: one colour, size and length of a model. dernierPA is the last purchase price.
	''' </summary>
	<Global.System.Data.Linq.Mapping.TableAttribute(Name:="dbo.Article")>  _
	Public Class Article
		Implements INotifyPropertyChanging, INotifyPropertyChanged

		Public Event PropertyChanging As PropertyChangingEventHandler Implements INotifyPropertyChanging.PropertyChanging
		Public Event PropertyChanged As PropertyChangedEventHandler Implements INotifyPropertyChanged.PropertyChanged

		Private Shared emptyChangingEventArgs As PropertyChangingEventArgs = New PropertyChangingEventArgs(String.Empty)

		''' <summary>
		''' A BigInt identity, hence Long. StatVente.idArt and StockMag.idArt use the same type.
		''' </summary>
		Private _id As Long

		''' <summary>
		''' Holds the Model.id value, but no association is mapped here. A query that needs the
		''' model must join on this value explicitly.
		''' </summary>
		Private _idMod As Integer

		''' <summary>
		''' Kept with two decimals in a Decimal(19,2) column.
		''' </summary>
		Private _dernierPA As Decimal

		''' <summary>
		''' AutoSync.OnInsert copies the generated id back after the insert, so a new article reads
		''' 0 until SubmitChanges.
		''' </summary>
		<Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_id", AutoSync:=AutoSync.OnInsert, DbType:="BigInt NOT NULL IDENTITY", IsPrimaryKey:=true, IsDbGenerated:=true)>  _
		Public Property id() As Long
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

		<Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_idMod", DbType:="Int NOT NULL")>  _
		Public Property idMod() As Integer
			Get
				Return Me._idMod
			End Get
			Set
				' An unchanged idMod raises nothing. A new value fires PropertyChanging before the
				' write and PropertyChanged after it.
				If ((Me._idMod = value)  _
							= false) Then
					Me.SendPropertyChanging
					Me._idMod = value
					Me.SendPropertyChanged("idMod")
				End If
			End Set
		End Property

		<Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_dernierPA", DbType:="Decimal(19,2) NOT NULL")>  _
		Public Property dernierPA() As Decimal
			Get
				Return Me._dernierPA
			End Get
			Set
				' Decimal equality compares values, so 12.5 and 12.50 count as equal and raise no
				' events.
				If ((Me._dernierPA = value)  _
							= false) Then
					Me.SendPropertyChanging
					Me._dernierPA = value
					Me.SendPropertyChanged("dernierPA")
				End If
			End Set
		End Property

		''' <summary>
		''' Raised before each field write, so change tracking can record the original value.
		''' </summary>
		Protected Overridable Sub SendPropertyChanging()
			If (Not (Me.PropertyChangingEvent) Is Nothing) Then
				RaiseEvent PropertyChanging(Me, emptyChangingEventArgs)
			End If
		End Sub

		''' <summary>
		''' Listeners receive the property's name, for example "dernierPA" after a price update.
		''' </summary>
		Protected Overridable Sub SendPropertyChanged(ByVal propertyName As String)
			If (Not (Me.PropertyChangedEvent) Is Nothing) Then
				RaiseEvent PropertyChanged(Me, New PropertyChangedEventArgs(propertyName))
			End If
		End Sub
	End Class

	''' <summary>
	''' A model; imageFile is a file name under the image directory.
	''' </summary>
	<Global.System.Data.Linq.Mapping.TableAttribute(Name:="dbo.Model")>  _
	Public Class Model
		Implements INotifyPropertyChanging, INotifyPropertyChanged

		Public Event PropertyChanging As PropertyChangingEventHandler Implements INotifyPropertyChanging.PropertyChanging
		Public Event PropertyChanged As PropertyChangedEventHandler Implements INotifyPropertyChanged.PropertyChanged

		Private Shared emptyChangingEventArgs As PropertyChangingEventArgs = New PropertyChangingEventArgs(String.Empty)

		''' <summary>
		''' An Int, unlike Article.id, which is a BigInt.
		''' </summary>
		Private _id As Integer

		''' <summary>
		''' Nullable, up to 50 characters.
		''' </summary>
		Private _reference As String

		Private _observations As String

		Private _imageFile As String

		''' <summary>
		''' Generated by the database, in the same way as Article.id.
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

		<Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_reference", DbType:="VarChar(50)")>  _
		Public Property reference() As String
			Get
				Return Me._reference
			End Get
			Set
				' String.Equals is ordinal and case-sensitive, so replacing "abc" with "ABC"
				' raises both events.
				If (String.Equals(Me._reference, value) = false) Then
					Me.SendPropertyChanging
					Me._reference = value
					Me.SendPropertyChanged("reference")
				End If
			End Set
		End Property

		<Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_observations", DbType:="VarChar(255)")>  _
		Public Property observations() As String
			Get
				Return Me._observations
			End Get
			Set
				' observations also accepts NULL and holds up to 255 characters.
				If (String.Equals(Me._observations, value) = false) Then
					Me.SendPropertyChanging
					Me._observations = value
					Me.SendPropertyChanged("observations")
				End If
			End Set
		End Property

		''' <summary>
		''' Holds only a file name of up to 255 characters. The column accepts NULL.
		''' </summary>
		<Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_imageFile", DbType:="VarChar(255)")>  _
		Public Property imageFile() As String
			Get
				Return Me._imageFile
			End Get
			Set
				If (String.Equals(Me._imageFile, value) = false) Then
					Me.SendPropertyChanging
					Me._imageFile = value
					Me.SendPropertyChanged("imageFile")
				End If
			End Set
		End Property

		''' <summary>
		''' The empty-named args are shared by all models, so listeners cannot tell which column is
		''' about to change.
		''' </summary>
		Protected Overridable Sub SendPropertyChanging()
			If (Not (Me.PropertyChangingEvent) Is Nothing) Then
				RaiseEvent PropertyChanging(Me, emptyChangingEventArgs)
			End If
		End Sub

		''' <summary>
		''' A new PropertyChangedEventArgs is built on each call, carrying the property's name.
		''' </summary>
		Protected Overridable Sub SendPropertyChanged(ByVal propertyName As String)
			If (Not (Me.PropertyChangedEvent) Is Nothing) Then
				RaiseEvent PropertyChanged(Me, New PropertyChangedEventArgs(propertyName))
			End If
		End Sub
	End Class

	''' <summary>
	''' Product category; no member is read through LINQ.
	''' </summary>
	<Global.System.Data.Linq.Mapping.TableAttribute(Name:="dbo.Categorie")>  _
	Public Class Categorie
	End Class

	''' <summary>
	''' Product sub-category; no member is read through LINQ.
	''' </summary>
	<Global.System.Data.Linq.Mapping.TableAttribute(Name:="dbo.SousCategorie")>  _
	Public Class SousCategorie
	End Class

	''' <summary>
	''' Colour; no member is read through LINQ.
	''' </summary>
	<Global.System.Data.Linq.Mapping.TableAttribute(Name:="dbo.couleur")>  _
	Public Class couleur
	End Class

	''' <summary>
	''' Size; no member is read through LINQ.
	''' </summary>
	<Global.System.Data.Linq.Mapping.TableAttribute(Name:="dbo.Taille")>  _
	Public Class Taille
	End Class

	''' <summary>
	''' Criteria of a model (idMod, idCrit); read by raw SQL filters only.
	''' </summary>
	<Global.System.Data.Linq.Mapping.TableAttribute(Name:="dbo.Mod_Crit")>  _
	Public Class Mod_Crit
	End Class

End Namespace
