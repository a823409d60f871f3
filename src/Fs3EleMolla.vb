Option Explicit On
Option Strict On
Option Infer Off

Imports System.Xml
Imports System.Xml.Schema

''' <summary>
''' Classe dell'elemento Molla.
''' </summary>
<Serializable()> _
Public NotInheritable Class Fs3EleMolla
  Inherits Fs3EleMollaBase

  ''' <summary>
  ''' Crea una nuova istanza della classe.
  ''' </summary>
  Public Sub New()
    ' Zero stiffness in all six directions, no name and no node.
    Me.New(0R, 0R, 0R, 0R, 0R, 0R)
  End Sub

  ''' <summary>
  ''' Crea una nuova istanza della classe.
  ''' </summary>
  ''' <param name="ktx">Rigidezza di traslazione x.</param>
  ''' <param name="kty">Rigidezza di traslazione y.</param>
  ''' <param name="ktz">Rigidezza di traslazione z.</param>
  ''' <param name="krx">Rigidezza di rotazione x.</param>
  ''' <param name="kry">Rigidezza di rotazione y.</param>
  ''' <param name="krz">Rigidezza di rotazione z.</param>
  Public Sub New(ktx As Double, kty As Double, ktz As Double,
                 krx As Double, kry As Double, krz As Double)
    Me.New(ktx, kty, ktz, krx, kry, krz, String.Empty)
  End Sub

  ''' <summary>
  ''' Crea una nuova istanza della classe.
  ''' </summary>
  ''' <param name="ktx">Rigidezza di traslazione x.</param>
  ''' <param name="kty">Rigidezza di traslazione y.</param>
  ''' <param name="ktz">Rigidezza di traslazione z.</param>
  ''' <param name="krx">Rigidezza di rotazione x.</param>
  ''' <param name="kry">Rigidezza di rotazione y.</param>
  ''' <param name="krz">Rigidezza di rotazione z.</param>
  ''' <param name="n">Nome dell'elemento</param>
  Public Sub New(ktx As Double, kty As Double, ktz As Double,
                 krx As Double, kry As Double, krz As Double,
                 n As String)
    Me.New(ktx, kty, ktz, krx, kry, krz, n, Nothing)
  End Sub

  ''' <summary>
  ''' Crea una nuova istanza della classe.
  ''' </summary>
  ''' <param name="ktx">Rigidezza di traslazione x.</param>
  ''' <param name="kty">Rigidezza di traslazione y.</param>
  ''' <param name="ktz">Rigidezza di traslazione z.</param>
  ''' <param name="krx">Rigidezza di rotazione x.</param>
  ''' <param name="kry">Rigidezza di rotazione y.</param>
  ''' <param name="krz">Rigidezza di rotazione z.</param>
  ''' <param name="n">Nome dell'elemento</param>
  ''' <param name="nod">Nodo dell'elemento</param>
  Public Sub New(ktx As Double, kty As Double, ktz As Double,
                 krx As Double, kry As Double, krz As Double,
                 n As String, nod As Fs3Nodo)
    ' A spring takes a single node, which is passed to the base.
    MyBase.New(ktx, kty, ktz, krx, kry, krz, n, nod)
  End Sub

  ''' <summary>
  ''' Crea una nuova istanza della classe.
  ''' </summary>
  ''' <param name="m">Elemento d'origine.</param>
  Public Sub New(m As Fs3EleMolla)
    MyBase.New(m)
  End Sub

  ''' <summary>
  ''' Ritorna o imposta la rigidezza traslazionale X.
  ''' </summary>
  Public Property RigidezzaKtX() As Double
    Get
      ' The stiffness setters write the base fields directly with no range check, so zero or
      ' negative values are stored as given.
      Return m_ktx
    End Get
    Set(value As Double)
      m_ktx = value
    End Set
  End Property
  ''' <summary>
  ''' Ritorna o imposta la rigidezza traslazionale Y.
  ''' </summary>
  Public Property RigidezzaKtY() As Double
    Get
      Return m_kty
    End Get
    Set(value As Double)
      m_kty = value
    End Set
  End Property
  ''' <summary>
  ''' Ritorna o imposta la rigidezza traslazionale Z.
  ''' </summary>
  Public Property RigidezzaKtZ() As Double
    Get
      Return m_ktz
    End Get
    Set(value As Double)
      m_ktz = value
    End Set
  End Property
  ''' <summary>
  ''' Ritorna o imposta la rigidezza rotazionale X.
  ''' </summary>
  Public Property RigidezzaKrX() As Double
    Get
      Return m_krx
    End Get
    Set(value As Double)
      m_krx = value
    End Set
  End Property
  ''' <summary>
  ''' Ritorna o imposta la rigidezza rotazionale Y.
  ''' </summary>
  Public Property RigidezzaKrY() As Double
    Get
      Return m_kry
    End Get
    Set(value As Double)
      m_kry = value
    End Set
  End Property
  ''' <summary>
  ''' Ritorna o imposta la rigidezza rotazionale Z.
  ''' </summary>
  Public Property RigidezzaKrZ() As Double
    Get
      Return m_krz
    End Get
    Set(value As Double)
      m_krz = value
    End Set
  End Property

  ''' <summary>
  ''' Ritorna o imposta lo spostamento impresso traslazionale X.
  ''' </summary>
  Public Property SpostImpDtX() As Double
    Get
      ' None of the constructors shown here takes an imposed displacement; these properties are
      ' the way to set one.
      Return m_dtx
    End Get
    Set(value As Double)
      m_dtx = value
    End Set
  End Property
  ''' <summary>
  ''' Ritorna o imposta lo spostamento impresso traslazionale Y.
  ''' </summary>
  Public Property SpostImpDtY() As Double
    Get
      Return m_dty
    End Get
    Set(value As Double)
      m_dty = value
    End Set
  End Property
  ''' <summary>
  ''' Ritorna o imposta lo spostamento impresso traslazionale Z.
  ''' </summary>
  Public Property SpostImpDtZ() As Double
    Get
      Return m_dtz
    End Get
    Set(value As Double)
      m_dtz = value
    End Set
  End Property
  ''' <summary>
  ''' Ritorna o imposta lo spostamento impresso rotazionale X.
  ''' </summary>
  Public Property SpostImpDrX() As Double
    Get
      Return m_drx
    End Get
    Set(value As Double)
      m_drx = value
    End Set
  End Property
  ''' <summary>
  ''' Ritorna o imposta lo spostamento impresso rotazionale Y.
  ''' </summary>
  Public Property SpostImpDrY() As Double
    Get
      Return m_dry
    End Get
    Set(value As Double)
      m_dry = value
    End Set
  End Property
  ''' <summary>
  ''' Ritorna o imposta lo spostamento impresso rotazionale Z.
  ''' </summary>
  Public Property SpostImpDrZ() As Double
    Get
      Return m_drz
    End Get
    Set(value As Double)
      m_drz = value
    End Set
  End Property

  Public Overrides Function Clone() As Fs3Elemento
    Return New Fs3EleMolla(Me)
  End Function

  Public Overrides Function Equals(obj As Object) As Boolean
    ' Only a type check is added to the base comparison, since this class declares no fields of
    ' its own.
    If Not MyBase.Equals(obj) Then : Return False : End If
    If obj Is Nothing Then : Return False : End If
    If Not TypeOf (obj) Is Fs3EleMolla Then : Return False : End If
    Return True
  End Function

  Public Overloads Shared Operator =(a As Fs3EleMolla, b As Fs3EleMolla) As Boolean
    ' A Nothing left operand equals only a Nothing right operand.
    If a Is Nothing Then : Return b Is Nothing : End If
    Return a.Equals(b)
  End Operator
  Public Overloads Shared Operator <>(a As Fs3EleMolla, b As Fs3EleMolla) As Boolean
    Return Not (a = b)
  End Operator

  Public Overrides Sub ConvertiInXml(wrt As XmlWriter, ns_uri As String)
    wrt.WriteStartElement("Fs3EleMolla", ns_uri)
    ' ConvertiDaXml reads versione and then tipo by position, so this order must be kept. The
    ' value of tipo is only checked for presence.
    wrt.WriteAttributeString("versione", ns_uri, "1.0")
    wrt.WriteAttributeString("tipo", ns_uri, Me.GetType().FullName)
    ' The base content is written as the first child element, which the reader hands to MyBase.
    MyBase.ConvertiInXml(wrt, ns_uri)
    wrt.WriteEndElement()
  End Sub

  Public Overrides Sub ConvertiDaXml(rdr As XmlReader, ns_uri As String)
    If rdr.NodeType <> XmlNodeType.Element OrElse
       rdr.LocalName <> "Fs3EleMolla" Then
      Throw New ErrXmlConvNomeElementoException("Fs3EleMolla", rdr.LocalName)
    End If

    ' Legge gli attributi
    If Not rdr.MoveToFirstAttribute OrElse
       rdr.LocalName <> "versione" Then
      Throw New ErrXmlConvAttributoMancanteException("Fs3EleMolla", "versione")
    ElseIf rdr.Value <> "1.0" Then
      Throw New ErrXmlConvVersioneException("Fs3EleMolla", rdr.Value)
    End If
    If Not rdr.MoveToNextAttribute OrElse
       rdr.LocalName <> "tipo" Then
      Throw New ErrXmlConvAttributoMancanteException("Fs3EleMolla", "tipo")
    End If

    rdr.MoveToElement()
    Dim de As Integer = rdr.Depth
    rdr.Read()
    ' Only the first child element is read; non-element nodes before it are skipped.
    Do While rdr.Depth > de
      If rdr.NodeType = XmlNodeType.Element Then
        MyBase.ConvertiDaXml(rdr, ns_uri)
        XmlConv.XmlEsciDaElemento(rdr, de)
        Exit Sub
      End If
      rdr.Read()
    Loop
  End Sub

  ''' <summary>
  ''' Shadows the base name so callers get the element name this class writes.
  ''' </summary>
  Public Shared Shadows Function NomeElementoXml(ns_prefix As String) As String
    If String.IsNullOrEmpty(ns_prefix) Then
      Return "Fs3EleMolla"
    Else
      Return ns_prefix & ":Fs3EleMolla"
    End If
  End Function

End Class
