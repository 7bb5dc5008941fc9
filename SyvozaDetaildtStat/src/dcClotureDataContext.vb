Imports System.ComponentModel
Imports System.Data.Linq
Imports System.Data.Linq.Mapping
Imports System.Reflection
Imports Syvoza.Detail.dtStat.EStats

''' <summary>
''' Fiscal closing: workstations, period totals, daily store totals, register days and tickets.
''' </summary>
<Global.System.Data.Linq.Mapping.DatabaseAttribute(Name:="Detail")>  _
Public Class dcClotureDataContext
	Inherits System.Data.Linq.DataContext

	''' <summary>
	''' One mapping source is shared by every instance, so the table, column and function attributes
	''' below are read into metadata only once.
	''' </summary>
	Private Shared mappingSource As System.Data.Linq.Mapping.MappingSource = New AttributeMappingSource()

	Public Sub New(ByVal connection As String)
		' The connection string is passed with the shared mapping, so each context maps its tables
		' and procedures the same way.
		MyBase.New(connection, mappingSource)
	End Sub

	Public ReadOnly Property Postes() As System.Data.Linq.Table(Of Poste)
		Get
			' Queries built on this table run against dbo.Poste only when they are enumerated, not
			' when the property is read.
			Return Me.GetTable(Of Poste)
		End Get
	End Property

	Public ReadOnly Property TotalPeriodes() As System.Data.Linq.Table(Of TotalPeriode)
		Get
			Return Me.GetTable(Of TotalPeriode)
		End Get
	End Property

	Public ReadOnly Property StatMags() As System.Data.Linq.Table(Of StatMag)
		Get
			Return Me.GetTable(Of StatMag)
		End Get
	End Property

	Public ReadOnly Property Caisses() As System.Data.Linq.Table(Of Caisse)
		Get
			Return Me.GetTable(Of Caisse)
		End Get
	End Property

	Public ReadOnly Property Tickets() As System.Data.Linq.Table(Of Ticket)
		Get
			Return Me.GetTable(Of Ticket)
		End Get
	End Property

	''' <summary>
	''' Adds a closing's amounts to the store's running totals of the fiscal year (typePeriode
	''' AnnCourant or AnnPrecedent) and to its Perpetuel totals.
	''' </summary>
	<Global.System.Data.Linq.Mapping.FunctionAttribute(Name:="dbo.UpdateTotaux")>  _
	Public Function UpdateTotaux(<Global.System.Data.Linq.Mapping.ParameterAttribute(DbType:="TinyInt")> ByVal typePeriode As System.Nullable(Of Byte), <Global.System.Data.Linq.Mapping.ParameterAttribute(DbType:="Int")> ByVal idMag As System.Nullable(Of Integer), <Global.System.Data.Linq.Mapping.ParameterAttribute(DbType:="Decimal(19,2)")> ByVal totVente As System.Nullable(Of Decimal), <Global.System.Data.Linq.Mapping.ParameterAttribute(DbType:="Decimal(19,2)")> ByVal montantTVA1 As System.Nullable(Of Decimal), <Global.System.Data.Linq.Mapping.ParameterAttribute(DbType:="Decimal(19,2)")> ByVal montantTVA2 As System.Nullable(Of Decimal), <Global.System.Data.Linq.Mapping.ParameterAttribute(DbType:="Decimal(19,2)")> ByVal montantTVA3 As System.Nullable(Of Decimal), <Global.System.Data.Linq.Mapping.ParameterAttribute(DbType:="Decimal(19,2)")> ByVal montantTVA4 As System.Nullable(Of Decimal), <Global.System.Data.Linq.Mapping.ParameterAttribute(DbType:="Decimal(19,2)")> ByVal montantTVA5 As System.Nullable(Of Decimal)) As Integer
		' The function attribute and parameter attributes of this method name the stored procedure
		' and the SQL types, and the arguments go in signature order. A Nothing argument is sent
		' as NULL.
		Dim result As IExecuteResult = Me.ExecuteMethodCall(Me, CType(MethodInfo.GetCurrentMethod,MethodInfo), typePeriode, idMag, totVente, montantTVA1, montantTVA2, montantTVA3, montantTVA4, montantTVA5)
		' The procedure's return value comes back as an Integer.
		Return CType(result.ReturnValue,Integer)
	End Function

	''' <summary>
	''' Once the current fiscal year has ended, its totals become the previous year's and a
	''' new current year starts at zero, for every store.
	''' </summary>
	<Global.System.Data.Linq.Mapping.FunctionAttribute(Name:="dbo.ChangeExerciceFiscal")>  _
	Public Function ChangeExerciceFiscal() As Integer
		' No arguments are passed, so the procedure works on every store at once.
		Dim result As IExecuteResult = Me.ExecuteMethodCall(Me, CType(MethodInfo.GetCurrentMethod,MethodInfo))
		Return CType(result.ReturnValue,Integer)
	End Function
End Class

''' <summary>
''' A workstation: the store it belongs to (Nothing if none) and whether it is closed.
''' </summary>
<Global.System.Data.Linq.Mapping.TableAttribute(Name:="dbo.Poste")>  _
Public Class Poste
	Implements INotifyPropertyChanging, INotifyPropertyChanged

	Public Event PropertyChanging As PropertyChangingEventHandler Implements INotifyPropertyChanging.PropertyChanging
	Public Event PropertyChanged As PropertyChangedEventHandler Implements INotifyPropertyChanged.PropertyChanged

	''' <summary>
	''' A single instance with an empty property name is reused for every PropertyChanging event, so
	''' no new object is made for each change.
	''' </summary>
	Private Shared emptyChangingEventArgs As PropertyChangingEventArgs = New PropertyChangingEventArgs(String.Empty)

	''' <summary>
	''' Nothing here maps to a NULL idMag column, meaning the workstation has no store.
	''' </summary>
	Private _idMag As Integer?

	Private _isClosed As Boolean

	<Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_idMag", DbType:="Int")>  _
	Public Property idMag() As Integer?
		Get
			Return Me._idMag
		End Get
		Set
			' Nullable Equals treats two Nothing values as equal, so setting Nothing again raises
			' no events and the row is not marked as changed.
			If (Me._idMag.Equals(value) = false) Then
				' Changing is raised before the field is written, so a change tracker can still
				' read the old value.
				Me.SendPropertyChanging
				Me._idMag = value
				Me.SendPropertyChanged("idMag")
			End If
		End Set
	End Property

	<Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_isClosed", DbType:="Bit NOT NULL")>  _
	Public Property isClosed() As Boolean
		Get
			Return Me._isClosed
		End Get
		Set
			' The same rule applies here: events fire only when the new value differs from the
			' stored one.
			If ((Me._isClosed = value)  _
						= false) Then
				Me.SendPropertyChanging
				Me._isClosed = value
				Me.SendPropertyChanged("isClosed")
			End If
		End Set
	End Property

	Protected Overridable Sub SendPropertyChanging()
		' PropertyChangingEvent is the backing delegate Visual Basic makes for the event. It is
		' Nothing while no handler is attached.
		If (Not (Me.PropertyChangingEvent) Is Nothing) Then
			RaiseEvent PropertyChanging(Me, emptyChangingEventArgs)
		End If
	End Sub

	Protected Overridable Sub SendPropertyChanged(ByVal propertyName As String)
		If (Not (Me.PropertyChangedEvent) Is Nothing) Then
			' Unlike PropertyChanging, each PropertyChanged event gets new arguments that carry
			' the property's name.
			RaiseEvent PropertyChanged(Me, New PropertyChangedEventArgs(propertyName))
		End If
	End Sub
End Class
