''' <summary>
''' Vettore dello spazio. E' una Structure: chi copia un vettore e cambia la copia non cambia l'originale.
''' </summary>
<Serializable()> _
Public Structure G3dVettore

#Region "Campi"
    Public u As Double
    Public v As Double
    Public w As Double
#End Region

#Region "Costruttori"
    ''' <summary>
    ''' Vettore di componenti (u, v, w)
    ''' </summary>
    Public Sub New(ByVal u As Double, ByVal v As Double, ByVal w As Double)
        Me.u = u
        Me.v = v
        Me.w = w
    End Sub
    ''' <summary>
    ''' Vettore da p0 a p1
    ''' </summary>
    Public Sub New(ByVal p0 As G3dPunto, ByVal p1 As G3dPunto)
        Me.u = p1.x - p0.x
        Me.v = p1.y - p0.y
        Me.w = p1.z - p0.z
    End Sub
#End Region

#Region "Valori notevoli"
    ''' <summary>
    ''' Vettore nullo
    ''' </summary>
    Public Shared ReadOnly Property Zero As G3dVettore
        Get
            Return New G3dVettore(0.0, 0.0, 0.0)
        End Get
    End Property
    ''' <summary>
    ''' Versore dell'asse z
    ''' </summary>
    Public Shared ReadOnly Property VersoreKz As G3dVettore
        Get
            Return New G3dVettore(0.0, 0.0, 1.0)
        End Get
    End Property
#End Region

#Region "Proprieta'"
    ''' <summary>
    ''' Lunghezza; assegnarla riscala il vettore mantenendo la direzione (un valore negativo ne inverte il verso)
    ''' </summary>
    Public Property Modulo As Double
        Get
            Return Math.Sqrt(u * u + v * v + w * w)
        End Get
        Set(ByVal value As Double)
            Dim m As Double = Math.Sqrt(u * u + v * v + w * w)
            If m = 0.0 Then Return
            u = u * value / m
            v = v * value / m
            w = w * value / m
        End Set
    End Property
    ''' <summary>
    ''' Quadrato della lunghezza
    ''' </summary>
    Public ReadOnly Property Modulo2 As Double
        Get
            Return u * u + v * v + w * w
        End Get
    End Property
#End Region

#Region "Metodi"
    ''' <summary>
    ''' Riduce il vettore a lunghezza unitaria
    ''' </summary>
    Public Sub Versore()
        Modulo = 1.0
    End Sub
    ''' <summary>
    ''' Prodotto vettoriale Me x b
    ''' </summary>
    Public Function ProdVett(ByVal b As G3dVettore) As G3dVettore
        Return New G3dVettore(v * b.w - w * b.v, w * b.u - u * b.w, u * b.v - v * b.u)
    End Function
#End Region

#Region "Operatori"
    Public Shared Operator *(ByVal a As G3dVettore, ByVal k As Double) As G3dVettore
        Return New G3dVettore(a.u * k, a.v * k, a.w * k)
    End Operator
    Public Shared Operator *(ByVal k As Double, ByVal a As G3dVettore) As G3dVettore
        Return New G3dVettore(a.u * k, a.v * k, a.w * k)
    End Operator
    ''' <summary>
    ''' Prodotto scalare
    ''' </summary>
    Public Shared Operator *(ByVal a As G3dVettore, ByVal b As G3dVettore) As Double
        Return a.u * b.u + a.v * b.v + a.w * b.w
    End Operator
    Public Shared Operator +(ByVal a As G3dVettore, ByVal b As G3dVettore) As G3dVettore
        Return New G3dVettore(a.u + b.u, a.v + b.v, a.w + b.w)
    End Operator
    Public Shared Operator -(ByVal a As G3dVettore, ByVal b As G3dVettore) As G3dVettore
        Return New G3dVettore(a.u - b.u, a.v - b.v, a.w - b.w)
    End Operator
#End Region

End Structure
