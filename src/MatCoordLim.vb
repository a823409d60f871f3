' Represents a coordinate with a position flag that marks it as an exact value or as a limit
' approached from below or above, so that open interval bounds can be added, subtracted, negated,
' ordered and written to XML. Arithmetic works on the coordinate as a plain Double, while the flag
' is combined through the integer codes of TipoPosizione (-1, 0, 1) and clamped back into that
' range. Ordering compares coordinates first and breaks ties with the flag, putting LimiteInf
' before ValoreEsatto before LimiteSup. CompareTo, the relational operators and the two nested
' comparers all share that rule. XML conversion stores the coordinate and the flag's integer code
' as attributes of a single element.
Imports System
Imports System.Collections.Generic
Imports System.Xml


<Serializable()> _
  Public Structure MatCoordLim
  Implements ICloneable, IComparable, IEquatable(Of MatCoordLim), IComparable(Of MatCoordLim), IXmlConvertibile

    ''' <summary>
    ''' Both fields can be changed through the properties and through Somma, Sottrai and
    ''' InvertiPosizione, even though the type is a structure.
    ''' </summary>
    Private m_c As Double             ' Coordinata associata
    Private m_p As TipoPosizione      ' Posizione associata a coordinata

    Public  Shared ReadOnly Property Zero As MatCoordLim
      Get
        ' A new value is built on every read, so changing the returned copy does not affect later
        ' reads of Zero.
        Zero = new MatCoordLim(0.0#, TipoPosizione.ValoreEsatto)
      End Get
    End Property

    ' Ritorna la posizione associata all'opposto di una coordinata
    Private Shared Function InvertiPosizione(ByVal tp As TipoPosizione) As TipoPosizione
      ' Negating the integer code swaps LimiteInf (-1) and LimiteSup (1) and leaves ValoreEsatto
      ' (0) unchanged, which matches the coordinate's own sign flip in unary minus.
      InvertiPosizione=CType(0-CInt(tp), TipoPosizione)
    End Function

    ' Ritorna la posizione associate alla somma di due coordinate  
    Private Shared Function SommaPosizioni(ByVal ca As Double, ByVal pa As TipoPosizione, ByVal cb As Double, ByVal pb As TipoPosizione) As TipoPosizione
      Dim pai  As  integer = CInt(pa)
      Dim pbi  As  integer = CInt(pb)
      ' Example: 3 LimiteSup plus -2 LimiteSup gives 1 + 1 = 2, which is LimiteSup.
      Dim ris As Integer = pai + pbi
      ' The clamp keeps the result inside the enum range, and opposite limits cancel: LimiteInf
      ' plus LimiteSup gives -1 + 1 = 0, so the sum is treated as exact.
      If(ris <= -1) then
        SommaPosizioni = TipoPosizione.LimiteInf
      elseIf(ris >= 1) then
        SommaPosizioni = TipoPosizione.LimiteSup
      else
        SommaPosizioni = TipoPosizione.ValoreEsatto
      End if
    End Function

    ' Ritorna la posizione associata alla differenza di due coordinate  
    Private Shared Function SottraiPosizioni(ByVal ca As Double, ByVal pa As TipoPosizione, ByVal cb As Double, ByVal pb As TipoPosizione) As TipoPosizione
      Dim pai  As  integer = CInt(pa)
      Dim pbi  As  integer = CInt(pb)
      ' Subtracting inverts the second flag: LimiteSup minus LimiteInf gives 1 - (-1) = 2, clamped
      ' to LimiteSup, while two equal limits give 0 and yield ValoreEsatto.
      Dim ris As Integer = pai - pbi
      If(ris <= -1) then
        SottraiPosizioni = TipoPosizione.LimiteInf
      elseIf(ris >= 1) then
        SottraiPosizioni = TipoPosizione.LimiteSup
      else
        SottraiPosizioni = TipoPosizione.ValoreEsatto
      End if
    End Function

    ' Confronta le posizioni associate due valori estratti
    ' Ritorna -1 se pa < pb, 0 se sono uguali, 1 se pa > pb
    Private Shared Function ConfrontaPosizioni(ByVal pa As TipoPosizione, ByVal pb As TipoPosizione) As Integer
      ' Defines the tie-break order LimiteInf < ValoreEsatto < LimiteSup used when coordinates are
      ' equal; a code outside the three enum members falls through to the final Return 0 and ranks
      ' equal to any flag.
      Select Case pa
      Case TipoPosizione.ValoreEsatto
        Select Case pb
        Case TipoPosizione.ValoreEsatto
          Return 0
        Case TipoPosizione.LimiteInf
          Return 1
        Case TipoPosizione.LimiteSup
          Return -1
        End Select
        Exit Select
      Case TipoPosizione.LimiteInf
        Select Case pb
        Case TipoPosizione.ValoreEsatto
          Return -1
        Case TipoPosizione.LimiteInf
          Return 0
        Case TipoPosizione.LimiteSup
          Return -1
        End Select
        Exit Select
      Case TipoPosizione.LimiteSup
        Select Case pb
        Case TipoPosizione.ValoreEsatto
          Return 1
        Case TipoPosizione.LimiteInf
          Return 1
        Case TipoPosizione.LimiteSup
          Return 0
        End Select
        Exit Select
      End Select
      Return 0
    End Function

    ' Costruttore con solo coordinata; la posizione è "valore esatto"
    Public Sub New (ByVal c As Double)
      Me.new(c, TipoPosizione.ValoreEsatto)
    End Sub

    ' Costruttore completo
    Public Sub New (ByVal c As Double, ByVal p As TipoPosizione)
      m_c = c
      m_p = p
    End Sub

    ' Proprietà coordinate
    Public  Property Coordinata() As Double
      Get
        Return m_c
      End Get
      Set(ByVal v As Double)
        m_c = v
      End Set
    End Property

    ' Proprietà posizione
    Public  Property Posizione() As TipoPosizione
      Get
        Return m_p
      End Get
      Set(ByVal v As TipoPosizione)
        m_p = v
      End Set
    End Property

    ' Metodo valore, valore associato alle coordinate limite
    Public Function Valore() As Double
      ' Shifts the coordinate by Double.Epsilon toward the side of the limit; the narrowing
      ' conversion to Double goes through this method, so the flag only shows up in the returned
      ' number through this shift.
      Select Case m_p
      Case TipoPosizione.LimiteInf
        Valore = m_c - Double.Epsilon
      Case TipoPosizione.LimiteSup
        Valore = m_c + Double.Epsilon
      Case Else    ' TipoPosizione.ValoreEsatto, anche se mi è sfuggito
        Valore = m_c
      End Select
    End Function

    ' Metodo valore con intervallo di incertezza
    Public Function Valore(ByVal vi As Double) As Double
      ' Works like Valore() but the caller picks the offset: for example, coordinate 2 with
      ' LimiteInf and vi = 0.5 returns 1.5, and any flag other than the two limits returns the
      ' bare coordinate.
      Select Case m_p
      Case TipoPosizione.LimiteInf
        Valore = m_c - vi
      Case TipoPosizione.LimiteSup
        Valore = m_c + vi
      Case Else    ' TipoPosizione.ValoreEsatto, anche se mi è sfuggito

        Valore = m_c
      End Select
    End Function

    ''' <summary>
    ''' The new flag is computed from the old values before m_c is updated. Because MatCoordLim is a
    ''' structure, these mutating methods change only the variable they are called on; calling them
    ''' on a copy, such as a value returned by a property or a list indexer, leaves the stored value
    ''' unchanged.
    ''' </summary>
    Public Sub Somma(ByVal c As Double, ByVal p As TipoPosizione)
      m_p = SOmmaPosizioni(m_c, m_p, c, p)
      m_c = m_c + c
    End Sub
    Public Sub Somma(ByVal c As MatCoordLim)
      m_p = SommaPosizioni(m_c, m_p, c.m_c, c.m_p)
      m_c = m_c + c.m_c
    End Sub
    Public Sub Sottrai(ByVal c As Double, ByVal p As TipoPosizione)
      m_p = SOttraiPosizioni(m_c, m_p, c, p)
      m_c = m_c - c
    End Sub
    Public Sub Sottrai(ByVal c As MatCoordLim)
      m_p = SottraiPosizioni(m_c, m_p, c.m_c, c.m_p)
      m_c = m_c - c.m_c
    End Sub
    ''' <summary>
    ''' Flips only the flag and leaves the coordinate's sign alone, unlike unary minus, which flips
    ''' both.
    ''' </summary>
    Public Sub InvertiPosizione()
      m_p = InvertiPosizione(m_p)
    End Sub

    ' Meno unario
    Public Shared Operator - ( ByVal a As MatCoordLim) As MatCoordLim
      '  Inverto il segno e la posizione
      Dim x  As  New MatCoordLim(-a.m_c, InvertiPosizione(a.m_p))
      Return x
    End Operator

    ' Somma di due coordinate
    Public Shared Operator + ( ByVal a As MatCoordLim, ByVal b As MatCoordLim) As MatCoordLim
      '  Somma le due coordinate e determina la posizione risultante
      Dim x  As  New MatCoordLim(a.m_c + b.m_c, SommaPosizioni(a.m_c, a.m_p, b.m_c, b.m_p))
      Return x
    End Operator

    ' Sottrazione di due coordinate
    Public Shared Operator - ( ByVal a As MatCoordLim, ByVal b As MatCoordLim) As MatCoordLim
      '  Sottrae le due coordinate e determina la posizione risultante
      Dim x As New MatCoordLim(a.m_c - b.m_c, SottraiPosizioni(a.m_c, a.m_p, b.m_c, b.m_p))
      Return x
    End Operator

    ' Conversione a double (valore)
    Public Shared Narrowing Operator CType(ByVal c As MatCoordLim) As Double
      Return c.Valore()
    End Operator

    ' Conversione da double (TIpoPosizione.ValoreEsatto)
    Public Shared Widening Operator CType(ByVal d As Double) As MatCoordLim
      Dim c  As  New MatCoordLim(d, TipoPosizione.ValoreEsatto)
      Return c
    End Operator

#Region "Implementazione interfaccia ICloneable"
    ' Interfaccia ICloneable
    Private Function ICloneable_Clone() As Object  Implements ICloneable.Clone
      Return Clone()
    End Function

    ' Metodo Clone
    Public Function Clone() As MatCoordLim
      ' Tipo valore, è sufficiente un costruttore
      Dim c as New MatCoordLim(m_c, m_p)
      Return (c)
    End Function

#End Region

#Region "Implementazione interfaccia IEquatable"

    ' Reimplementazione del metodo Equals utilizzato per confronti
    Public Overrides Function Equals(obj as Object) As Boolean
      ' Only a boxed MatCoordLim can be equal; any other object, including Nothing or a Double
      ' with the same coordinate, returns False.
      If Not (TypeOf obj Is MatCoordLim) Then  Return(false)
      Return Equals(CType(obj, MatCoordLim))
    End Function
    ' Interfaccia IEquatable
    Public Overloads Function Equals(ByVal c As MatCoordLim) As boolean _
      Implements IEquatable(Of MatCoordLim).Equals

      ' Se la coordinata e la posizione sono uguali, allora gli oggetti sono uguali
      If (m_c <> c.m_c OrElse m_p <> c.m_p) Then  Return(false)
      Return(true)
    End Function

    ' Operatore uguaglianza
    Public Shared Operator =(ByVal a As MatCoordLim, ByVal b As MatCoordLim) As Boolean
      Return(a.Equals(b))
    End Operator
    ' Operatore disuguaglianza
    Public Shared Operator <>(ByVal a As MatCoordLim, ByVal b As MatCoordLim) As Boolean
      Return(Not(a = b))
    End Operator

#End Region ' Implementazione di IEquatable

#Region "Implementazione interfaccia IComparable"

    ' Interfaccia IComparable
    Public Overloads Function CompareTo(ByVal obj As Object) As Integer Implements IComparable.CompareTo
      ' A Nothing argument returns 1, so a value sorts after Nothing in non-generic comparisons;
      ' any other argument is cast to MatCoordLim before the typed comparison.
      If (obj Is Nothing)   Then  Return(1)
      dim c As MatCoordLim  =  CType(obj, MatCoordLim)
      Return(CompareTo(c))
    End Function

    ' Interfaccia IComparable<MatCoordLim>
    Public Overloads Function CompareTo(ByVal obj As MatCoordLim) As Integer _
      Implements IComparable(Of MatCoordLim).CompareTo
      ' Prima confronto le coordinate, come se fosse un normale double
      If (m_c < obj.m_c)  Then  Return(-1)
      If (m_c > obj.m_c)  Then  Return(1)
      ' Poi devo confrontare le posizioni
      Return(ConfrontaPosizioni(m_p, obj.m_p))
    End Function

    ''' <summary>
    ''' Each relational operator reduces to CompareTo, so equal coordinates are ordered by flag: 2
    ''' LimiteInf &lt; 2 exact &lt; 2 LimiteSup.
    ''' </summary>
    Public Shared Operator <(ByVal a As MatCoordLim, ByVal b As MatCoordLim) As Boolean
      If (a.CompareTo(b) < 0)   Then  Return(true)
      Return(False)
    End Operator
    Public Shared Operator <(ByVal a As MatCoordLim, ByVal b As Double) As Boolean
      If (a.CompareTo(b) < 0)   Then  Return(true)
      Return(False)
    End Operator
    ''' <summary>
    ''' With the Double on the left, the test is made from b's side with the sign reversed, so a
    ''' &lt; b becomes b.CompareTo(a) &gt; 0; the other mixed operators follow the same pattern.
    ''' </summary>
    Public Shared Operator <(ByVal a As Double, ByVal b As MatCoordLim) As Boolean
      If (b.CompareTo(a) > 0)   Then  Return(true)
      Return(False)
    End Operator
    Public Shared Operator >(ByVal a As MatCoordLim, ByVal b As MatCoordLim) As Boolean
      If (a.CompareTo(b) > 0)   Then  Return(true)
      Return(False)
    End Operator
    Public Shared Operator >(ByVal a As MatCoordLim, ByVal b As Double) As Boolean
      If (a.CompareTo(b) > 0)   Then  Return(true)
      Return(False)
    End Operator
    Public Shared Operator >(ByVal a As Double, ByVal b As MatCoordLim) As Boolean
      If (b.CompareTo(a) < 0)   Then  Return(true)
      Return(False)
    End Operator
    Public Shared Operator <=(ByVal a As MatCoordLim, ByVal b As MatCoordLim) As Boolean
      If (a.CompareTo(b) <= 0)   Then  Return(true)
      Return(False)
    End Operator
    Public Shared Operator <=(ByVal a As MatCoordLim, ByVal b As Double) As Boolean
      If (a.CompareTo(b) <= 0)   Then  Return(true)
      Return(False)
    End Operator
    Public Shared Operator <=(ByVal a As Double, ByVal b As MatCoordLim) As Boolean
      If (b.CompareTo(a) >= 0)   Then  Return(true)
      Return(False)
    End Operator
    Public Shared Operator >=(ByVal a As MatCoordLim, ByVal b As MatCoordLim) As Boolean
      If (a.CompareTo(b) >= 0)   Then  Return(true)
      Return(False)
    End Operator
    Public Shared Operator >=(ByVal a As MatCoordLim, ByVal b As Double) As Boolean
      If (a.CompareTo(b) >= 0)   Then  Return(true)
      Return(False)
    End Operator
    Public Shared Operator >=(ByVal a As Double, ByVal b As MatCoordLim) As Boolean
      If (b.CompareTo(a) <= 0)   Then  Return(true)
      Return(False)
    End Operator

#End Region

#Region "Implementazione del tipo enumerato"
    ' Per valori <0 abbiamo un limite inferiore (superiore non compreso)
    ' per valori >0 abbiamo un limite superiore (inferiore non compreso)
    ' per =0 valore c è da considerarsi esatto
    <Serializable()> Public Enum TipoPosizione 
      ValoreEsatto = 0
      LimiteInf = -1
      LimiteSup = 1
  End Enum
#End Region

#Region "Conversione da/a Xml"
    ''' <summary>
    ''' Writes one element with three attributes in the given namespace: the format version, the
    ''' coordinate as XmlConvert invariant text, and the flag as its integer code.
    ''' </summary>
    Public Sub ConvertiInXml(ByVal wrt as XmlWriter, ByVal ns_uri as string) implements IXmlConvertibile.ConvertiinXml
      wrt.WriteStartElement("MatCoordPos", ns_uri)
      wrt.WriteAttributeString("versione", ns_uri, "1.0")
      wrt.WriteAttributeString("c", ns_uri, XmlConvert.ToString(m_c))
      wrt.WriteAttributeString("p", ns_uri, XmlConvert.ToString(CInt(m_p)))
      wrt.WriteEndElement()
    End Sub

    ''' <summary>
    ''' Expects the reader on a MatCoordPos element, matched by local name only, whose first
    ''' attribute is versione with value 1.0. The other attributes may come in any order, unknown
    ''' ones are ignored, and a missing c or p leaves the current field value in place.
    ''' </summary>
    Public Sub ConvertiDaXml(ByVal rdr As XmlReader, ByVal ns_uri As String) implements IXmlConvertibile.ConvertiDaXml
      if (rdr.NodeType <> XmlNodeType.Element OrElse rdr.LocalName <> "MatCoordPos") Then
        Throw (New ErrXmlConvNomeElementoException("MatCoordPos", rdr.LocalName))
      End If
      If Not (rdr.MoveToFirstAttribute AndAlso rdr.LocalName = "versione") Then
        Throw (New ErrXmlConvAttributoMancanteException("MatCoordPos", "versione"))
      End If
      if (rdr.Value <> "1.0") Then
        Throw (New ErrXmlConvVersioneException("MatCoordPos", rdr.Value))
      End If
      do while rdr.MoveToNextAttribute()
        Select Case rdr.LocalName
          case "c"
            m_c = XmlConvert.ToDouble(rdr.Value)
          case "p"
            ' The integer is cast without a range check, so a code other than -1, 0 or 1 is stored
            ' as it is; Valore then treats it like ValoreEsatto, and ConfrontaPosizioni ranks it
            ' equal to any flag.
            m_p = CType(XmlConvert.ToInt32(rdr.Value), TipoPosizione)
        End Select
      Loop
      rdr.Skip
    End Sub

    ''' <summary>
    ''' Builds the qualified element name for a prefix; for example, "m" gives "m:MatCoordPos", and
    ''' a null or empty prefix gives the bare name.
    ''' </summary>
    Public Shared Function NomeElementoXml(ByVal ns_prefix As String) As String  
      If(String.IsNullOrEmpty(ns_prefix)) then
        return "MatCoordPos"
      else
        return ns_prefix & ":" & "MatCoordPos"
      end if
    End Function

    ' Classe interna per confronto con coordinate crescenti
    Public Class ConfrontaCres
      Implements Collections.IComparer
      Implements Collections.Generic.IComparer(Of MatCoordLim)

      ''' <summary>
      ''' Nothing arguments sort first and two Nothings are equal; other arguments are cast to
      ''' MatCoordLim and passed to the typed overload.
      ''' </summary>
      Public Function Compare(ByVal a As Object, ByVal b As Object) _
         As Integer Implements Collections.IComparer.Compare
        ' Controllo preliminare che almeno uno degli oggetti non sia nothing
        If(a Is Nothing AndAlso b Is Nothing) Then Return(0)
        If(a Is Nothing) Then Return(-1)
        If(b Is Nothing) Then return(1)
        Dim x as MatCoordLim = CType(a, MatCoordLim)
        Dim y as MatCoordLim = CType(b, MatCoordLim)
        Return Compare(x, y)
      End Function

      ''' <summary>
      ''' Same ordering as CompareTo: ascending coordinate, then the flag order from
      ''' ConfrontaPosizioni.
      ''' </summary>
      Public Function Compare(ByVal a As MatCoordLim, ByVal b As MatCoordLim) _
         As Integer Implements Collections.Generic.IComparer(Of MatCoordLim).Compare
        If(a.m_c < b.m_c) Then
          Compare = -1 : Exit Function
        ElseIf (a.m_c > b.m_c) Then
          Compare = 1 : Exit Function
        End If
        Return ConfrontaPosizioni(a.m_p, b.m_p)
      End Function
    End Class

    ' Classe interna per confronto con coordinate decrescenti
    Public Class ConfrontaDecr
      Implements Collections.IComparer
      Implements Collections.Generic.IComparer(Of MatCoordLim)

      ''' <summary>
      ''' As in ConfrontaCres, Nothing still sorts first here; the reversal applies only to non-null
      ''' values.
      ''' </summary>
      Public Function Compare(ByVal a As Object, ByVal b As Object) _
         As Integer Implements Collections.IComparer.Compare
        ' Controllo preliminare che almeno uno degli oggetti non sia nothing
        If(a Is Nothing AndAlso b Is Nothing) Then Return(0)
        If(a Is Nothing) Then Return(-1)
        If(b Is Nothing) Then return(1)
        Dim x as MatCoordLim = CType(a, MatCoordLim)
        Dim y as MatCoordLim = CType(b, MatCoordLim)
        Return Compare(x, y)
      End Function

      ''' <summary>
      ''' Reverses both keys: larger coordinates come first, and for equal coordinates the negated
      ''' flag order puts LimiteSup before ValoreEsatto before LimiteInf.
      ''' </summary>
      Public Function Compare(ByVal a As MatCoordLim, ByVal b As MatCoordLim) _
         As Integer Implements Collections.Generic.IComparer(Of MatCoordLim).Compare
        If(a.m_c > b.m_c) Then
          Compare = -1 : Exit Function
        ElseIf (a.m_c < b.m_c) Then
          Compare = 1 : Exit Function
        End If
        Return -ConfrontaPosizioni(a.m_p, b.m_p)
      End Function

    End Class

#End Region

  End Structure
