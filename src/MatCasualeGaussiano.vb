Imports System

Public NotInheritable Class MatCasualeGaussiano
  ' Incapsula un generatore di numeri casuali gaussiani

  Private m_rnd As Random ' Generatore di numeri casuali

  Private m_med As Double ' Media dalla distribuzione gaussiana 
  Private m_sqm As Double ' Deviazione standard dalla distribuzione gaussiana

  Private m_m2_valesi As Boolean = False ' Variabile che indica se abbiamo valori dalla precedente esecuzione

  Private m_m2_valnum As Double = 0.0# ' Valore precedentemente calcolato

  ''' <summary>
  ''' The default mean and standard deviation are both 0, so every generated value is 0 until
  ''' Deviatorico is set.
  ''' </summary>
  Public Sub New()
    Me.new(0.0#, 0.0#)
  End Sub

  Public Sub New(ByVal med As Double, ByVal sqm As Double)
    m_rnd = new Random()
    m_med = med   
    m_sqm = sqm
    m_m2_valesi = false
    m_m2_valnum = 0.0#
  End Sub

  ''' <summary>
  ''' A fixed seed makes Random repeat the same sequence, so runs can be reproduced.
  ''' </summary>
  Public Sub New(ByVal med As Double, ByVal sqm As Double, ByVal rs As Integer)
    m_rnd = new random(rs)
    m_med = med
    m_sqm = sqm
    m_m2_valesi = false
    m_m2_valnum = 0.0#
  End Sub

  Public Property Media() As Double
    Get
      Return m_med
    End Get
    Set(ByVal v As Double)
      If m_med <> v Then
        m_med = v
        m_m2_valesi = false
        m_m2_valnum = 0.0#
      End If
    End Set
  End Property

  Public Property Deviatorico() As Double
    Get
      Return m_sqm
    End Get
    Set(ByVal v As Double)
      If m_sqm <> v Then
        m_sqm = v
        m_m2_valesi = false
        m_m2_valnum = 0.0#
      End If
    End Set
  End Property

  Public Function GeneraValore() As Double
    Return Metodo2()
  End Function

  Public Function GeneraValori(ByVal nv As Integer) As Double()
    Dim i As Integer
    ' nv = 0 gives an empty array.
    Dim v(nv - 1) As Double
    For i = 0 To nv - 1
      v(i) = GeneraValore()
    Next
    GeneraValori = v
  End Function


  ' Implementazione del metodo ACL
  Private Function Metodo1() as Double
    Dim p As Double
    p = m_rnd.NextDouble
    Dim q As Boolean : q = False    ' Bandiera posizione di p sulla distribuzione simmetrica

    ' La formula utilizzata approssima solo metà distribuzione
    ' traslo p nella metà inferiore e cambio di segno;
    ' sarà rimetterò il segno negativo aggiunto alla fine
    If p > 0.5 Then
      ' Mirror p into the lower half. The sign is flipped back at the end, so the result stays
      ' symmetric about the mean.
      p = 1.0# - p
      q = True
    End If

    ' Formula per l'approssimazione
    Dim t As Double : t = Math.SQRT( Math.LOG( 1.0# / (p * p) ) )
    Dim t2 As Double : t2 = t * t
    Dim t3 As Double : t3 = t2 * t
    Dim x As Double
    ' With t = sqrt(ln(1/p²)), p = 0.5 gives t ≈ 1.1774 and a ratio ≈ 1.1774, so x ≈ 0 and the
    ' result is the mean.
    x = t - (2.515517 + 0.802853 * t + 0.010328 * t2) / ( 1.0# + 1.432788 * t + 0.189269 * t2 + 0.001308 * t3 )
    if(q) Then
      x = -x
    End If

    Return m_med + x * m_sqm
  End Function

  ' Implementazione del metodo di Box-Muller
  Private Function Metodo2() As Double
    ' Each pair of uniform draws yields two independent normal values. The first call returns n2
    ' and keeps n1, and the next call returns n1 without drawing.
    If Not m_m2_valesi
      Dim v1 As Double = 1.0# - m_rnd.NextDouble()
      Dim v2 As Double = m_rnd.NextDouble()
      Dim r As Double = Math.Sqrt(-2.0# * Math.Log(v1))
      Dim theta As Double = 2 * Math.PI * v2
      Dim n1 As Double = r * Math.Cos(theta)
      Dim n2 As Double = r * Math.sin(theta)

      ' n1 is kept unscaled, so a change of Media or Deviatorico before the next call still
      ' applies to it.
      m_m2_valnum = n1
      m_m2_valesi = true

      Return n2 * m_sqm + m_med
    Else
      m_m2_valesi = false
      Return m_m2_valnum * m_sqm + m_med
    End If
  End Function

End Class
