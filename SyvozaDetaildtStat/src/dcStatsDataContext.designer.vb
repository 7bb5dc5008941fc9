Option Strict Off
Option Explicit On

Imports System
Imports System.ComponentModel
Imports System.Data
Imports System.Data.Linq
Imports System.Data.Linq.Mapping
Imports System.Linq
Imports System.Linq.Expressions
Imports System.Reflection
Imports Syvoza.Detail.dtStat.EStats


<System.Data.Linq.Mapping.DatabaseAttribute(Name:="Detail")>  _
Public Class dcStatsDataContext
	Inherits System.Data.Linq.DataContext
	
	Private Shared mappingSource As System.Data.Linq.Mapping.MappingSource = New AttributeMappingSource()
	
	Public Sub New()
		MyBase.New(My.MySettings.Default.DetailConnectionString1, mappingSource)
	End Sub
	
	Public Sub New(ByVal connection As String)
		MyBase.New(connection, mappingSource)
	End Sub
	
	Public Sub New(ByVal connection As System.Data.IDbConnection)
		MyBase.New(connection, mappingSource)
	End Sub
	
	Public Sub New(ByVal connection As String, ByVal mappingSource As System.Data.Linq.Mapping.MappingSource)
		MyBase.New(connection, mappingSource)
	End Sub
	
	Public Sub New(ByVal connection As System.Data.IDbConnection, ByVal mappingSource As System.Data.Linq.Mapping.MappingSource)
		MyBase.New(connection, mappingSource)
	End Sub
	
	Public ReadOnly Property Objectifs() As System.Data.Linq.Table(Of Objectif)
		Get
			Return Me.GetTable(Of Objectif)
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
	
	Public ReadOnly Property TicketLignes() As System.Data.Linq.Table(Of TicketLigne)
		Get
			Return Me.GetTable(Of TicketLigne)
		End Get
	End Property
	
	Public ReadOnly Property TicketReglements() As System.Data.Linq.Table(Of TicketReglement)
		Get
			Return Me.GetTable(Of TicketReglement)
		End Get
	End Property
	
	Public ReadOnly Property Passage() As System.Data.Linq.Table(Of Passage)
		Get
			Return Me.GetTable(Of Passage)
		End Get
	End Property
	
	Public ReadOnly Property Categorie() As System.Data.Linq.Table(Of Categorie)
		Get
			Return Me.GetTable(Of Categorie)
		End Get
	End Property
	
	Public ReadOnly Property StatVentes() As System.Data.Linq.Table(Of StatVente)
		Get
			Return Me.GetTable(Of StatVente)
		End Get
	End Property
	
	Public ReadOnly Property StockMags() As System.Data.Linq.Table(Of StockMag)
		Get
			Return Me.GetTable(Of StockMag)
		End Get
	End Property
	
	Public ReadOnly Property Articles() As System.Data.Linq.Table(Of Article)
		Get
			Return Me.GetTable(Of Article)
		End Get
	End Property
	
	Public ReadOnly Property StatMags() As System.Data.Linq.Table(Of StatMag)
		Get
			Return Me.GetTable(Of StatMag)
		End Get
	End Property
	
	Public ReadOnly Property StatAchats() As System.Data.Linq.Table(Of StatAchat)
		Get
			Return Me.GetTable(Of StatAchat)
		End Get
	End Property
	
	Public ReadOnly Property StatClients() As System.Data.Linq.Table(Of StatClient)
		Get
			Return Me.GetTable(Of StatClient)
		End Get
	End Property
	
	Public ReadOnly Property magViews() As System.Data.Linq.Table(Of magView)
		Get
			Return Me.GetTable(Of magView)
		End Get
	End Property
	
	Public ReadOnly Property Commandes() As System.Data.Linq.Table(Of Commande)
		Get
			Return Me.GetTable(Of Commande)
		End Get
	End Property
	
	Public ReadOnly Property LigneComs() As System.Data.Linq.Table(Of LigneCom)
		Get
			Return Me.GetTable(Of LigneCom)
		End Get
	End Property
	
	Public ReadOnly Property Colis() As System.Data.Linq.Table(Of Coli)
		Get
			Return Me.GetTable(Of Coli)
		End Get
	End Property
	
	Public ReadOnly Property ColisDetails() As System.Data.Linq.Table(Of ColisDetail)
		Get
			Return Me.GetTable(Of ColisDetail)
		End Get
	End Property
	
	Public ReadOnly Property FournMags() As System.Data.Linq.Table(Of FournMag)
		Get
			Return Me.GetTable(Of FournMag)
		End Get
	End Property
	
	Public ReadOnly Property SousCategorie() As System.Data.Linq.Table(Of SousCategorie)
		Get
			Return Me.GetTable(Of SousCategorie)
		End Get
	End Property
	
	Public ReadOnly Property couleur() As System.Data.Linq.Table(Of couleur)
		Get
			Return Me.GetTable(Of couleur)
		End Get
	End Property
	
	Public ReadOnly Property Taille() As System.Data.Linq.Table(Of Taille)
		Get
			Return Me.GetTable(Of Taille)
		End Get
	End Property
	
	Public ReadOnly Property Model() As System.Data.Linq.Table(Of Model)
		Get
			Return Me.GetTable(Of Model)
		End Get
	End Property
	
	Public ReadOnly Property Mod_Crit() As System.Data.Linq.Table(Of Mod_Crit)
		Get
			Return Me.GetTable(Of Mod_Crit)
		End Get
	End Property
	
	<System.Data.Linq.Mapping.FunctionAttribute(Name:="dbo.GetStockArt")>  _
	Public Function GetStockArt(<System.Data.Linq.Mapping.ParameterAttribute(DbType:="BigInt")> ByVal idArt As System.Nullable(Of Long), <System.Data.Linq.Mapping.ParameterAttribute(DbType:="Int")> ByVal idMag As System.Nullable(Of Integer), <System.Data.Linq.Mapping.ParameterAttribute(DbType:="Decimal(19,2)")> ByRef qtt As System.Nullable(Of Decimal), <System.Data.Linq.Mapping.ParameterAttribute(Name:="PA", DbType:="Decimal(19,2)")> ByRef pA As System.Nullable(Of Decimal), <System.Data.Linq.Mapping.ParameterAttribute(Name:="PV", DbType:="Decimal(19,2)")> ByRef pV As System.Nullable(Of Decimal)) As Integer
		Dim result As IExecuteResult = Me.ExecuteMethodCall(Me, CType(MethodInfo.GetCurrentMethod,MethodInfo), idArt, idMag, qtt, pA, pV)
		qtt = CType(result.GetParameterValue(2),System.Nullable(Of Decimal))
		pA = CType(result.GetParameterValue(3),System.Nullable(Of Decimal))
		pV = CType(result.GetParameterValue(4),System.Nullable(Of Decimal))
		Return CType(result.ReturnValue,Integer)
	End Function
	
	<System.Data.Linq.Mapping.FunctionAttribute(Name:="dbo.GetArtGeneralInfo")>  _
	Public Function GetArtGeneralInfo(<System.Data.Linq.Mapping.ParameterAttribute(DbType:="BigInt")> ByRef idArt As System.Nullable(Of Long), <System.Data.Linq.Mapping.ParameterAttribute(DbType:="VarChar(15)")> ByRef codeEAN As String, <System.Data.Linq.Mapping.ParameterAttribute(DbType:="VarChar(32)")> ByRef nomFourn As String, <System.Data.Linq.Mapping.ParameterAttribute(DbType:="VarChar(50)")> ByRef nomMod As String, <System.Data.Linq.Mapping.ParameterAttribute(DbType:="VarChar(50)")> ByRef nomSCat As String, <System.Data.Linq.Mapping.ParameterAttribute(DbType:="VarChar(50)")> ByRef nomCat As String, <System.Data.Linq.Mapping.ParameterAttribute(DbType:="VarChar(25)")> ByRef couleur As String, <System.Data.Linq.Mapping.ParameterAttribute(DbType:="VarChar(10)")> ByRef taille As String, <System.Data.Linq.Mapping.ParameterAttribute(DbType:="VarChar(10)")> ByRef longueur As String) As Integer
		Dim result As IExecuteResult = Me.ExecuteMethodCall(Me, CType(MethodInfo.GetCurrentMethod,MethodInfo), idArt, codeEAN, nomFourn, nomMod, nomSCat, nomCat, couleur, taille, longueur)
		idArt = CType(result.GetParameterValue(0),System.Nullable(Of Long))
		codeEAN = CType(result.GetParameterValue(1),String)
		nomFourn = CType(result.GetParameterValue(2),String)
		nomMod = CType(result.GetParameterValue(3),String)
		nomSCat = CType(result.GetParameterValue(4),String)
		nomCat = CType(result.GetParameterValue(5),String)
		couleur = CType(result.GetParameterValue(6),String)
		taille = CType(result.GetParameterValue(7),String)
		longueur = CType(result.GetParameterValue(8),String)
		Return CType(result.ReturnValue,Integer)
	End Function
	
	<System.Data.Linq.Mapping.FunctionAttribute(Name:="dbo.GetModCritNoms", IsComposable:=true)>  _
	Public Function GetModCritNoms(<System.Data.Linq.Mapping.ParameterAttribute(DbType:="Int")> ByVal idMod As System.Nullable(Of Integer)) As String
		Return CType(Me.ExecuteMethodCall(Me, CType(MethodInfo.GetCurrentMethod,MethodInfo), idMod).ReturnValue,String)
	End Function
	
	<System.Data.Linq.Mapping.FunctionAttribute(Name:="dbo.LastLivrArt", IsComposable:=true)>  _
	Public Function LastLivrArt(<System.Data.Linq.Mapping.ParameterAttribute(DbType:="BigInt")> ByVal idArt As System.Nullable(Of Long), <System.Data.Linq.Mapping.ParameterAttribute(DbType:="Int")> ByVal idMag As System.Nullable(Of Integer)) As IQueryable(Of LastLivrArtResult)
		Return Me.CreateMethodCallQuery(Of LastLivrArtResult)(Me, CType(MethodInfo.GetCurrentMethod,MethodInfo), idArt, idMag)
	End Function
	
	<System.Data.Linq.Mapping.FunctionAttribute(Name:="dbo.LastComArt", IsComposable:=true)>  _
	Public Function LastComArt(<System.Data.Linq.Mapping.ParameterAttribute(DbType:="BigInt")> ByVal idArt As System.Nullable(Of Long), <System.Data.Linq.Mapping.ParameterAttribute(DbType:="Int")> ByVal idMag As System.Nullable(Of Integer)) As IQueryable(Of LastComArtResult)
		Return Me.CreateMethodCallQuery(Of LastComArtResult)(Me, CType(MethodInfo.GetCurrentMethod,MethodInfo), idArt, idMag)
	End Function
End Class
