''' <summary>
''' Coppia di valori (struttura: si copia e si confronta per valore).
''' </summary>
''' <typeparam name="T1">Tipo del primo elemento</typeparam>
''' <typeparam name="T2">Tipo del secondo elemento</typeparam>
<Serializable()>
Public Structure GenCoppiaStr(Of T1, T2)

    Private m_e1 As T1
    Private m_e2 As T2

#Region " Costruttori "

    ''' <summary>
    ''' Crea la coppia dai due elementi.
    ''' </summary>
    Public Sub New(ByVal e1 As T1, ByVal e2 As T2)
        m_e1 = e1
        m_e2 = e2
    End Sub

    ''' <summary>
    ''' Crea la coppia copiando un'altra coppia.
    ''' </summary>
    Public Sub New(ByVal p As GenCoppiaStr(Of T1, T2))
        m_e1 = p.m_e1
        m_e2 = p.m_e2
    End Sub

#End Region

#Region " Proprietà "

    ''' <summary>
    ''' Primo elemento.
    ''' </summary>
    Public ReadOnly Property Ele1() As T1
        Get
            Return m_e1
        End Get
    End Property

    ''' <summary>
    ''' Secondo elemento.
    ''' </summary>
    Public ReadOnly Property Ele2() As T2
        Get
            Return m_e2
        End Get
    End Property

#End Region

#Region " Confronti "

    ''' <summary>
    ''' Vero se obj è una coppia con entrambi gli elementi uguali.
    ''' </summary>
    Public Overrides Function Equals(ByVal obj As Object) As Boolean
        If Not TypeOf obj Is GenCoppiaStr(Of T1, T2) Then Return False
        Dim p As GenCoppiaStr(Of T1, T2) = DirectCast(obj, GenCoppiaStr(Of T1, T2))
        Return EqualityComparer(Of T1).Default.Equals(m_e1, p.m_e1) AndAlso EqualityComparer(Of T2).Default.Equals(m_e2, p.m_e2)
    End Function

    ''' <summary>
    ''' Codice hash coerente con Equals.
    ''' </summary>
    Public Overrides Function GetHashCode() As Integer
        Return EqualityComparer(Of T1).Default.GetHashCode(m_e1) Xor (EqualityComparer(Of T2).Default.GetHashCode(m_e2) * 31)
    End Function

    ''' <summary>
    ''' Ordina le coppie per primo elemento crescente.
    ''' </summary>
    <Serializable()>
    Public Class ConfrontaPerEle1Cres
        Implements IComparer(Of GenCoppiaStr(Of T1, T2))

        Public Function Compare(ByVal a As GenCoppiaStr(Of T1, T2), ByVal b As GenCoppiaStr(Of T1, T2)) As Integer Implements IComparer(Of GenCoppiaStr(Of T1, T2)).Compare
            Return Comparer(Of T1).Default.Compare(a.m_e1, b.m_e1)
        End Function

    End Class

#End Region

End Structure
