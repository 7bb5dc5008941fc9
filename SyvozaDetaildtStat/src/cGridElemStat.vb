' Holds one grid element keyed by the constructor's five ids, with three separate blocks of
' figures: stock, SA and SV. Each block is filled by its own Set method, which also raises a flag.
' The flag lets readers tell a supplied zero from a block that was never set. The SA and SV
' setters take totals and store per-unit averages.
Imports Syvoza.slStVt
Friend Class cGridElemStat : Inherits gridElem
    Public idCoul As Integer
    Public idTail As Integer
    Public idLong As Integer
    Public idMag As Integer
    Public idArt As Long
    Public pam As Double
    Public pa As Double
    Public pv As Double
    Public stockIdArt As Long

    Public saQtt As Decimal
    Public saPAM As Double
    Public saPVM As Double
    ''' <summary>
    ''' Only SetSAData turns this on. The Private setter stops outside code from changing it.
    ''' </summary>
    Private saQttSet As Boolean = False

    Public svQtt As Decimal = 0
    Public svPAM As Double
    Public svPVM As Double
    Private svQttSet As Boolean = False

    Public Property hasSaQtt() As Boolean
        Get
            Return saQttSet
        End Get
        Private Set(ByVal v As Boolean)
            saQttSet = v
        End Set
    End Property

    Public Property hasSvQtt() As Boolean
        Get
            Return svQttSet
        End Get
        Private Set(ByVal v As Boolean)
            svQttSet = v
        End Set
    End Property

    ''' <summary>
    ''' Only the keys are set here. All figures keep their defaults until a Set method runs.
    ''' </summary>
    Public Sub New(ByVal idmag As Integer, _
                   ByVal idArt As Long, _
                   ByVal idCoul As Integer, _
                   ByVal idTail As Integer,
                   ByVal idLong As Integer)

        Me.idArt = idArt
        Me.idMag = idmag
        Me.idCoul = idCoul
        Me.idLong = idLong
        Me.idTail = idTail
    End Sub

    Public Sub SetStockData(ByVal qtt As Decimal, _
                            ByVal stockIdArt As Long, _
                            ByVal pam As Double, _
                            ByVal pa As Double, _
                            ByVal pv As Double)
        ' qtt and hasQtt are inherited from gridElem. Unlike in the SA and SV setters, prices here
        ' are stored as given, not divided.
        Me.qtt = qtt
        Me.stockIdArt = stockIdArt
        Me.pam = pam
        Me.pa = pa
        Me.pv = pv
        Me.hasQtt = True
    End Sub

    Public Sub SetSAData(ByVal qtt As Decimal, _
                         ByVal pa As Double,
                         ByVal pv As Double)
        Me.saQtt = qtt
        ' Converts totals to per-unit averages: qtt 4 and pa 100 give saPAM 25. A zero quantity
        ' yields 0 instead of the Infinity or NaN that Double division would give.
        Me.saPAM = If(qtt = 0, 0, pa / qtt)
        Me.saPVM = If(qtt = 0, 0, pv / qtt)
        ' Set even when qtt is 0, so the flag means data was supplied, not that it is non-zero.
        Me.hasSaQtt = True
    End Sub

    Public Sub SetSVData(ByVal qtt As Decimal, _
                         ByVal pa As Double,
                         ByVal pv As Double)

        Me.svQtt = qtt
        ' Same per-unit averaging and zero guard as SetSAData.
        Me.svPAM = If(qtt = 0, 0, pa / qtt)
        Me.svPVM = If(qtt = 0, 0, pv / qtt)
        Me.hasSvQtt = True

    End Sub

End Class
