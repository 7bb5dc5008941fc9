' Maps two SQL Server tables to LINQ to SQL entity classes, Ticket for dbo.Ticket and TotalPeriode
' for dbo.TotalPeriode, using Table, Column and Association attributes. Each mapped property
' setter follows the same sequence: compare the new value with the backing field, raise
' PropertyChanging, store the value, then raise PropertyChanged with the property name. A
' DataContext that tracks these objects listens to PropertyChanging to snapshot an entity before
' its first edit, so it can work out which columns to write on SubmitChanges. Ticket also holds an
' EntityRef to EStats.Caisse, linked through idCaisse.
Imports System.ComponentModel
Imports System.Data.Linq
Imports System.Data.Linq.Mapping
Imports slConnect.Comn
Imports slStVt.detail
Imports slCommun.detailCommun

#Region "-------------------------------------------------------------- Mapping"
#Region "------------------------------------------------------ mapping : Table"

''' <summary>
''' Entity for dbo.Ticket. A new instance keeps the default field values (zero, Nothing, empty
''' nullables, Date.MinValue) until its properties are set.
''' </summary>
<Table(Name:="dbo.Ticket")> _
Public Class Ticket
    Implements System.ComponentModel.INotifyPropertyChanging, System.ComponentModel.INotifyPropertyChanged

    ''' <summary>
    ''' One shared instance serves every PropertyChanging notification. The property name is empty
    ''' because listeners only need to know that the object is about to change, not which member.
    ''' </summary>
    Private Shared emptyChangingEventArgs As PropertyChangingEventArgs = New PropertyChangingEventArgs(String.Empty)

    Private _id As Integer

    Private _idCaisse As Integer

    Private _idVendeur As Integer

    Private _montant As Decimal

    Private _nomClient As String

    ''' <summary>
    ''' Nullable fields map the columns declared without NOT NULL. An unset value is stored as SQL
    ''' NULL.
    ''' </summary>
    Private _optionTicket As System.Nullable(Of Integer)

    ''' <summary>
    ''' Starts at Date.MinValue, which is below the smallest value SQL DateTime accepts. heure
    ''' therefore has to be set before a new row is inserted.
    ''' </summary>
    Private _heure As Date

    Private _idFidel As System.Nullable(Of Integer)

    Private _obs As String

    Private _detaxeInfo As String

    Private _idPreviousTicket As System.Nullable(Of Integer)

    Private _dateChange As System.Nullable(Of Date)

    ''' <summary>
    ''' Takes no arguments and sets no field, so the mapped values and the Caisse reference start
    ''' empty.
    ''' </summary>
    Public Sub New()
        MyBase.New()
    End Sub

    ''' <summary>
    ''' The database assigns this value as an IDENTITY. AutoSync.OnInsert copies it back into _id
    ''' after the insert, so a value set here on a new object is replaced by the generated one.
    ''' </summary>
    <Column(Storage:="_id", AutoSync:=AutoSync.OnInsert, DbType:="Int NOT NULL IDENTITY", IsPrimaryKey:=True, IsDbGenerated:=True)> _
    Public Property id() As Integer
        Get
            Return Me._id
        End Get
        Set(ByVal value As Integer)
            ' The setter exits early when the value is unchanged, so assigning the same id raises
            ' no events and does not mark the entity as modified.
            If ((Me._id = value) _
                        = False) Then
                Me.SendPropertyChanging()
                Me._id = value
                Me.SendPropertyChanged("id")
            End If
        End Set
    End Property

    <Column(Storage:="_idCaisse", DbType:="Int NOT NULL")> _
    Public Property idCaisse() As Integer
        Get
            Return Me._idCaisse
        End Get
        Set(ByVal value As Integer)
            If ((Me._idCaisse = value) _
                        = False) Then
                Me.SendPropertyChanging()
                Me._idCaisse = value
                Me.SendPropertyChanged("idCaisse")
            End If
        End Set
    End Property

    <Column(Storage:="_idVendeur", DbType:="Int NOT NULL")> _
    Public Property idVendeur() As Integer
        Get
            Return Me._idVendeur
        End Get
        Set(ByVal value As Integer)
            If ((Me._idVendeur = value) _
                        = False) Then
                Me.SendPropertyChanging()
                Me._idVendeur = value
                Me.SendPropertyChanged("idVendeur")
            End If
        End Set
    End Property

    ''' <summary>
    ''' The column keeps two decimal places, while a .NET Decimal can hold more. Extra digits are
    ''' lost when the value is written.
    ''' </summary>
    <Column(Storage:="_montant", DbType:="Decimal(19,2) NOT NULL")> _
    Public Property montant() As Decimal
        Get
            Return Me._montant
        End Get
        Set(ByVal value As Decimal)
            If ((Me._montant = value) _
                        = False) Then
                Me.SendPropertyChanging()
                Me._montant = value
                Me.SendPropertyChanged("montant")
            End If
        End Set
    End Property

    ''' <summary>
    ''' The column holds at most 30 characters. The setter does not check the length, so a longer
    ''' string is only rejected by the database when changes are submitted.
    ''' </summary>
    <Column(Storage:="_nomClient", DbType:="VarChar(30)")> _
    Public Property nomClient() As String
        Get
            Return Me._nomClient
        End Get
        Set(ByVal value As String)
            ' Shared String.Equals accepts Nothing on either side. Replacing Nothing with Nothing
            ' counts as no change, while Nothing and an empty string count as different.
            If (String.Equals(Me._nomClient, value) = False) Then
                Me.SendPropertyChanging()
                Me._nomClient = value
                Me.SendPropertyChanged("nomClient")
            End If
        End Set
    End Property

    <Column(Storage:="_optionTicket", DbType:="Int")> _
    Public Property optionTicket() As System.Nullable(Of Integer)
        Get
            Return Me._optionTicket
        End Get
        Set(ByVal value As System.Nullable(Of Integer))
            ' Nullable Equals treats two empty values as equal and an empty value as unequal to
            ' any number. Clearing a field that is already empty therefore raises nothing.
            If (Me._optionTicket.Equals(value) = False) Then
                Me.SendPropertyChanging()
                Me._optionTicket = value
                Me.SendPropertyChanged("optionTicket")
            End If
        End Set
    End Property

    ''' <summary>
    ''' The DateTime column keeps the time of day along with the date, unlike the SmallDateTime
    ''' columns, which are rounded to the minute.
    ''' </summary>
    <Column(Storage:="_heure", DbType:="DateTime NOT NULL")> _
    Public Property heure() As Date
        Get
            Return Me._heure
        End Get
        Set(ByVal value As Date)
            ' The comparison uses the full Date value including its ticks. A value that differs
            ' only below the database's precision still counts as a change.
            If ((Me._heure = value) = False) Then
                Me.SendPropertyChanging()
                Me._heure = value
                Me.SendPropertyChanged("heure")
            End If
        End Set
    End Property

    <Column(Storage:="_idFidel", DbType:="Int")> _
    Public Property idFidel() As System.Nullable(Of Integer)
        Get
            Return Me._idFidel
        End Get
        Set(ByVal value As System.Nullable(Of Integer))
            If (Me._idFidel.Equals(value) = False) Then
                Me.SendPropertyChanging()
                Me._idFidel = value
                Me.SendPropertyChanged("idFidel")
            End If
        End Set
    End Property

    <Column(Storage:="_obs", DbType:="VarChar(255)")> _
    Public Property obs() As String
        Get
            Return Me._obs
        End Get
        Set(ByVal value As String)
            If (String.Equals(Me._obs, value) = False) Then
                Me.SendPropertyChanging()
                Me._obs = value
                Me.SendPropertyChanged("obs")
            End If
        End Set
    End Property

    <Column(Storage:="_detaxeInfo", DbType:="VarChar(255)")> _
    Public Property detaxeInfo() As String
        Get
            Return Me._detaxeInfo
        End Get
        Set(ByVal value As String)
            If (String.Equals(Me._detaxeInfo, value) = False) Then
                Me.SendPropertyChanging()
                Me._detaxeInfo = value
                Me.SendPropertyChanged("detaxeInfo")
            End If
        End Set
    End Property

    <Column(Storage:="_idPreviousTicket", DbType:="Int")> _
    Public Property idPreviousTicket() As System.Nullable(Of Integer)
        Get
            Return Me._idPreviousTicket
        End Get
        Set(ByVal value As System.Nullable(Of Integer))
            If (Me._idPreviousTicket.Equals(value) = False) Then
                Me.SendPropertyChanging()
                Me._idPreviousTicket = value
                Me.SendPropertyChanged("idPreviousTicket")
            End If
        End Set
    End Property

    ''' <summary>
    ''' SmallDateTime stores values to the minute. A value with seconds, for example 10:15:40, comes
    ''' back rounded to the nearest minute, 10:16.
    ''' </summary>
    <Column(Storage:="_dateChange", DbType:="SmallDateTime")> _
    Public Property dateChange() As System.Nullable(Of Date)
        Get
            Return Me._dateChange
        End Get
        Set(ByVal value As System.Nullable(Of Date))
            If (Me._dateChange.Equals(value) = False) Then
                Me.SendPropertyChanging()
                Me._dateChange = value
                Me.SendPropertyChanged("dateChange")
            End If
        End Set
    End Property

    ''' <summary>
    ''' Holds the associated Caisse. It is read and written only through the Caisse property.
    ''' </summary>
    Private _Caisse As EntityRef(Of EStats.Caisse)

    ''' <summary>
    ''' The association links idCaisse on this row to id on Caisse. IsForeignKey marks Ticket as the
    ''' side that stores the key.
    ''' </summary>
    <Association(Name:="Caisse_Ticket", Storage:="_Caisse", ThisKey:="idCaisse", OtherKey:="id", IsForeignKey:=True)> _
    Public Property Caisse() As EStats.Caisse
        Get
            Return Me._Caisse.Entity
        End Get
        Set(ByVal value As EStats.Caisse)
            ' Unlike the column setters, this one has no equality check. Assigning the same Caisse
            ' again still raises both events.
            Me.SendPropertyChanging()
            Me._Caisse.Entity = value
            ' The key is written straight to _idCaisse, bypassing the idCaisse property, so no
            ' separate idCaisse notification is sent. Assigning Nothing leaves the old idCaisse in
            ' place.
            If (Not (value) Is Nothing) Then Me._idCaisse = value.id
            Me.SendPropertyChanged("Caisse")
        End Set
    End Property

    ''' <summary>
    ''' A DataContext that tracks this entity subscribes here so it can save the original values
    ''' before an edit.
    ''' </summary>
    Public Event PropertyChanging As PropertyChangingEventHandler Implements System.ComponentModel.INotifyPropertyChanging.PropertyChanging

    Public Event PropertyChanged As PropertyChangedEventHandler Implements System.ComponentModel.INotifyPropertyChanged.PropertyChanged

    ''' <summary>
    ''' Raises PropertyChanging only when a handler is attached. Untracked instances change
    ''' silently. Overridable lets a derived class add behaviour around the notification.
    ''' </summary>
    Protected Overridable Sub SendPropertyChanging()
        If (Not (Me.PropertyChangingEvent) Is Nothing) Then
            RaiseEvent PropertyChanging(Me, emptyChangingEventArgs)
        End If
    End Sub

    ''' <summary>
    ''' Creates new event arguments on every call, carrying the name given by the setter. That name
    ''' must match the property's own name for bound listeners to react.
    ''' </summary>
    Protected Overridable Sub SendPropertyChanged(ByVal propertyName As [String])
        If (Not (Me.PropertyChangedEvent) Is Nothing) Then
            RaiseEvent PropertyChanged(Me, New PropertyChangedEventArgs(propertyName))
        End If
    End Sub
End Class

''' <summary>
''' Entity for dbo.TotalPeriode. It has no association members, so idMag is a plain integer column
''' and does not load any related object.
''' </summary>
<Table(Name:="dbo.TotalPeriode")> _
Public Class TotalPeriode
    Implements System.ComponentModel.INotifyPropertyChanging, System.ComponentModel.INotifyPropertyChanged

    ''' <summary>
    ''' Plays the same role as the shared arguments in Ticket, with one instance per class reused
    ''' for every PropertyChanging event.
    ''' </summary>
    Private Shared emptyChangingEventArgs As PropertyChangingEventArgs = New PropertyChangingEventArgs(String.Empty)

    Private _Id As Integer

    ''' <summary>
    ''' TinyInt maps to Byte, so only values from 0 to 255 can be assigned. The property adds no
    ''' further range check.
    ''' </summary>
    Private _typePeriode As Byte

    Private _dateOperation As Date

    Private _dateDebut As Date

    Private _dateFin As Date

    Private _idMag As Integer

    Private _totalVenteTTC As Decimal

    Private _MontantTVA1 As Decimal

    Private _MontantTVA2 As Decimal

    Private _MontantTVA3 As Decimal

    Private _MontantTVA4 As Decimal

    Private _MontantTVA5 As Decimal

    ''' <summary>
    ''' The dates start at Date.MinValue and the amounts at zero. All three dates are NOT NULL
    ''' SmallDateTime columns, so they must be set before an insert.
    ''' </summary>
    Public Sub New()
        MyBase.New()
    End Sub

    ''' <summary>
    ''' Database-generated key, filled back from the IDENTITY column after insert, with the same
    ''' behaviour as Ticket.id.
    ''' </summary>
    <Column(Storage:="_Id", AutoSync:=AutoSync.OnInsert, DbType:="Int NOT NULL IDENTITY", IsPrimaryKey:=True, IsDbGenerated:=True)> _
    Public Property Id() As Integer
        Get
            Return Me._Id
        End Get
        Set(ByVal value As Integer)
            If ((Me._Id = value) _
                        = False) Then
                Me.SendPropertyChanging()
                Me._Id = value
                Me.SendPropertyChanged("Id")
            End If
        End Set
    End Property

    <Column(Storage:="_typePeriode", DbType:="TinyInt NOT NULL")> _
    Public Property typePeriode() As Byte
        Get
            Return Me._typePeriode
        End Get
        Set(ByVal value As Byte)
            If ((Me._typePeriode = value) _
                        = False) Then
                Me.SendPropertyChanging()
                Me._typePeriode = value
                Me.SendPropertyChanged("typePeriode")
            End If
        End Set
    End Property

    ''' <summary>
    ''' Like the other SmallDateTime columns here, dateOperation is rounded to the minute when
    ''' stored.
    ''' </summary>
    <Column(Storage:="_dateOperation", DbType:="SmallDateTime NOT NULL")> _
    Public Property dateOperation() As Date
        Get
            Return Me._dateOperation
        End Get
        Set(ByVal value As Date)
            If ((Me._dateOperation = value) _
                        = False) Then
                Me.SendPropertyChanging()
                Me._dateOperation = value
                Me.SendPropertyChanged("dateOperation")
            End If
        End Set
    End Property

    ''' <summary>
    ''' dateDebut and dateFin are independent columns. Nothing in this class checks that dateDebut
    ''' comes before dateFin.
    ''' </summary>
    <Column(Storage:="_dateDebut", DbType:="SmallDateTime NOT NULL")> _
    Public Property dateDebut() As Date
        Get
            Return Me._dateDebut
        End Get
        Set(ByVal value As Date)
            If ((Me._dateDebut = value) _
                        = False) Then
                Me.SendPropertyChanging()
                Me._dateDebut = value
                Me.SendPropertyChanged("dateDebut")
            End If
        End Set
    End Property

    <Column(Storage:="_dateFin", DbType:="SmallDateTime NOT NULL")> _
    Public Property dateFin() As Date
        Get
            Return Me._dateFin
        End Get
        Set(ByVal value As Date)
            If ((Me._dateFin = value) _
                        = False) Then
                Me.SendPropertyChanging()
                Me._dateFin = value
                Me.SendPropertyChanged("dateFin")
            End If
        End Set
    End Property

    ''' <summary>
    ''' Stored as a plain integer. No reference here checks that the value exists in another table.
    ''' </summary>
    <Column(Storage:="_idMag", DbType:="Int NOT NULL")> _
    Public Property idMag() As Integer
        Get
            Return Me._idMag
        End Get
        Set(ByVal value As Integer)
            If ((Me._idMag = value) _
                        = False) Then
                Me.SendPropertyChanging()
                Me._idMag = value
                Me.SendPropertyChanged("idMag")
            End If
        End Set
    End Property

    ''' <summary>
    ''' Like the five MontantTVA columns that follow, it is NOT NULL with two decimal places, so a
    ''' new row sends 0 for any amount that is left unset.
    ''' </summary>
    <Column(Storage:="_totalVenteTTC", DbType:="Decimal(19,2) NOT NULL")> _
    Public Property totalVenteTTC() As Decimal
        Get
            Return Me._totalVenteTTC
        End Get
        Set(ByVal value As Decimal)
            If ((Me._totalVenteTTC = value) _
                        = False) Then
                Me.SendPropertyChanging()
                Me._totalVenteTTC = value
                Me.SendPropertyChanged("totalVenteTTC")
            End If
        End Set
    End Property

    ''' <summary>
    ''' MontantTVA1 to MontantTVA5 are five separate columns with identical setters. The class does
    ''' not relate their sum to totalVenteTTC.
    ''' </summary>
    <Column(Storage:="_MontantTVA1", DbType:="Decimal(19,2) NOT NULL")> _
    Public Property MontantTVA1() As Decimal
        Get
            Return Me._MontantTVA1
        End Get
        Set(ByVal value As Decimal)
            If ((Me._MontantTVA1 = value) _
                        = False) Then
                Me.SendPropertyChanging()
                Me._MontantTVA1 = value
                Me.SendPropertyChanged("MontantTVA1")
            End If
        End Set
    End Property

    <Column(Storage:="_MontantTVA2", DbType:="Decimal(19,2) NOT NULL")> _
    Public Property MontantTVA2() As Decimal
        Get
            Return Me._MontantTVA2
        End Get
        Set(ByVal value As Decimal)
            If ((Me._MontantTVA2 = value) _
                        = False) Then
                Me.SendPropertyChanging()
                Me._MontantTVA2 = value
                Me.SendPropertyChanged("MontantTVA2")
            End If
        End Set
    End Property

    <Column(Storage:="_MontantTVA3", DbType:="Decimal(19,2) NOT NULL")> _
    Public Property MontantTVA3() As Decimal
        Get
            Return Me._MontantTVA3
        End Get
        Set(ByVal value As Decimal)
            If ((Me._MontantTVA3 = value) _
                        = False) Then
                Me.SendPropertyChanging()
                Me._MontantTVA3 = value
                Me.SendPropertyChanged("MontantTVA3")
            End If
        End Set
    End Property

    <Column(Storage:="_MontantTVA4", DbType:="Decimal(19,2) NOT NULL")> _
    Public Property MontantTVA4() As Decimal
        Get
            Return Me._MontantTVA4
        End Get
        Set(ByVal value As Decimal)
            If ((Me._MontantTVA4 = value) _
                        = False) Then
                Me.SendPropertyChanging()
                Me._MontantTVA4 = value
                Me.SendPropertyChanged("MontantTVA4")
            End If
        End Set
    End Property

    <Column(Storage:="_MontantTVA5", DbType:="Decimal(19,2) NOT NULL")> _
    Public Property MontantTVA5() As Decimal
        Get
            Return Me._MontantTVA5
        End Get
        Set(ByVal value As Decimal)
            If ((Me._MontantTVA5 = value) _
                        = False) Then
                Me.SendPropertyChanging()
                Me._MontantTVA5 = value
                Me.SendPropertyChanged("MontantTVA5")
            End If
        End Set
    End Property

    ''' <summary>
    ''' Same change-tracking hook as in Ticket. The DataContext uses it to detect which TotalPeriode
    ''' rows need an update.
    ''' </summary>
    Public Event PropertyChanging As PropertyChangingEventHandler Implements System.ComponentModel.INotifyPropertyChanging.PropertyChanging

    Public Event PropertyChanged As PropertyChangedEventHandler Implements System.ComponentModel.INotifyPropertyChanged.PropertyChanged

    ''' <summary>
    ''' When no handler is attached, nothing is raised and the change is not recorded anywhere.
    ''' </summary>
    Protected Overridable Sub SendPropertyChanging()
        If (Not (Me.PropertyChangingEvent) Is Nothing) Then
            RaiseEvent PropertyChanging(Me, emptyChangingEventArgs)
        End If
    End Sub

    ''' <summary>
    ''' The setters pass their own property names, and each change is announced only after the
    ''' backing field already holds the new value.
    ''' </summary>
    Protected Overridable Sub SendPropertyChanged(ByVal propertyName As [String])
        If (Not (Me.PropertyChangedEvent) Is Nothing) Then
            RaiseEvent PropertyChanged(Me, New PropertyChangedEventArgs(propertyName))
        End If
    End Sub
End Class
#End Region

#End Region
