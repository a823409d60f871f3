Imports System.Drawing
Imports UMis

Imports MideVan.Cad
Imports MideVan.Cad.Std

#Region " DisegnoCad "

''' <summary>
''' Turns a solved Fs2Modello into CAD entities on an ICadDisegno: node and element symbols, applied
''' loads, the deformed shape, stress diagrams and support reactions. Class-level flags and sizes
''' decide which groups are drawn and at what size. Per-kind option objects (OpzNodo and the OpzEle*
''' classes) decide colours, text and what to hide for each item; Opzioni chooses them by rule
''' matching. Every drawing routine first activates a named CAD style, rewrites that style from the
''' current options, and only then adds geometry, which takes on whatever style is active at that
''' moment.
''' </summary>
Public Class Fs2DisegnoCad

#Region " Enumerazioni "
    ''' <summary>
    ''' Flag values are powers of two, so they can be combined with Or; Verifica tests each bit with
    ''' And. Nessuna (0) sets no bit, so a condition of that type never matches and Verifica returns
    ''' only the inversion flag. Example: IdUguale Or NomeContiene (value 5) accepts an item whose
    ''' Id equals the reference or whose name contains the reference text. Combined flags behave as
    ''' OR, never as AND.
    ''' </summary>
    <Serializable()> <Flags()> Public Enum TipoCondizione As Byte
        Nessuna = 0
        IdUguale = 1
        NomeUguale = 2
        NomeContiene = 4
    End Enum
#End Region

#Region " Class DatiCondizione "
    ''' <summary>
    ''' A matching rule that Opzioni uses to decide whether an option set in one of the rule lists
    ''' applies to a node or element. It holds the flag set, a reference Id, a reference name text
    ''' and an inversion flag. The Crea* factories build the six single-flag forms, each with or
    ''' without inversion; any other combination is built with the four-argument constructor.
    ''' </summary>
    Public Class DatiCondizione

        Private m_t As TipoCondizione ' tipo di condizione
        Private m_id As Integer ' dato di riferimento nel caso si considerino ID
        Private m_nt As String ' dato di riferimento nel caso si considerino nomi totali
        Private m_inv As Boolean ' inversione del risultato della condizione

        ''' <summary>
        ''' Defaults are Nessuna, Id -1, empty text and no inversion. With these values Verifica
        ''' returns False for every item, so a rule built this way applies to nothing until its
        ''' properties are changed.
        ''' </summary>
        Public Sub New()
            Me.New(TipoCondizione.Nessuna, _
                   -1, _
                   String.Empty, _
                   False)
        End Sub

        ''' <summary>
        ''' Stores the four values as given. Verifica reads only the reference that belongs to a
        ''' flag that is set: the Id is ignored unless IdUguale is set, and the text is ignored
        ''' unless NomeUguale or NomeContiene is set.
        ''' </summary>
        Public Sub New(ByVal t As TipoCondizione, _
                       ByVal id As Integer, _
                       ByVal nt As String, _
                       ByVal inv As Boolean)
            m_t = t
            m_id = id
            m_nt = nt
            m_inv = inv
        End Sub

        ''' <summary>
        ''' The value can be any combination of TipoCondizione bits. Opzioni calls Verifica on every
        ''' draw, so changing it on a rule that is already in a list takes effect at the next
        ''' Disegna.
        ''' </summary>
        Public Property Tipo() As TipoCondizione
            Get
                Return m_t
            End Get
            Set(ByVal value As TipoCondizione)
                m_t = value
            End Set
        End Property

        ''' <summary>
        ''' Compared with the item Id through VB integer equality, and only when the IdUguale bit is
        ''' set.
        ''' </summary>
        Public Property Id() As Integer
            Get
                Return m_id
            End Get
            Set(ByVal value As Integer)
                m_id = value
            End Set
        End Property

        ''' <summary>
        ''' The reference text for both name tests: it must equal the whole name for NomeUguale, or
        ''' occur anywhere inside the name for NomeContiene.
        ''' </summary>
        Public Property Nome() As String
            Get
                Return m_nt
            End Get
            Set(ByVal value As String)
                m_nt = value
            End Set
        End Property

        ''' <summary>
        ''' When True, Verifica returns the negation of the match result: a matching item gives
        ''' False and every other item gives True.
        ''' </summary>
        Public Property Inversa() As Boolean
            Get
                Return m_inv
            End Get
            Set(ByVal value As Boolean)
                m_inv = value
            End Set
        End Property

        ''' <summary>
        ''' The tests run in a fixed order: Id first, then exact name, then name containment. The
        ''' first test whose flag is set and whose comparison holds returns Not m_inv. If none
        ''' holds, the result is m_inv. Example: CreaPerNomeNonContiene("A") returns False for an
        ''' element named "TraveA" and True for one named "Trave1".
        ''' </summary>
        Friend Function Verifica(ByVal e As Fs2Elemento) As Boolean

            ' confronto ID
            If (m_t And TipoCondizione.IdUguale) = TipoCondizione.IdUguale AndAlso _
               e.Id = m_id Then
                ' Id match: True for a plain rule, False for an inverted one such as the rule from
                ' CreaPerIdNonUguale.
                Return Not (m_inv)

                ' confronto Nomi uguali
            ElseIf (m_t And TipoCondizione.NomeUguale) = TipoCondizione.NomeUguale AndAlso _
                   e.Nome = m_nt Then
                ' Exact name match, reached only when the Id test did not apply or did not hold.
                Return Not (m_inv)

                ' confronto Nomi contiene
            ElseIf (m_t And TipoCondizione.NomeContiene) = TipoCondizione.NomeContiene AndAlso _
                   e.Nome.Contains(m_nt) Then
                ' Reached when NomeContiene is set and the name contains m_nt. The Contains call
                ' just above needs both the element name and m_nt to be non-Nothing, because
                ' String.Contains throws ArgumentNullException for a Nothing argument.
                Return Not (m_inv)

            Else
                ' No set flag matched. A plain rule rejects the item (False) and an inverted rule
                ' accepts it (True). A rule of type Nessuna always ends here.
                Return (m_inv)

            End If

        End Function

        ''' <summary>
        ''' Same test order and result rules as the element overload, applied to the node Id and
        ''' Nome. Example: CreaPerIdUguale(3) returns True only for node 3. The same rule object
        ''' placed in an element list would compare element Ids instead.
        ''' </summary>
        Friend Function Verifica(ByVal n As Fs2Nodo) As Boolean

            ' confronto ID
            If (m_t And TipoCondizione.IdUguale) = TipoCondizione.IdUguale AndAlso _
               n.Id = m_id Then
                ' A node Id match returns the un-inverted result at once, so any name flags in the
                ' same rule are not evaluated.
                Return Not (m_inv)

                ' confronto Nomi uguali
            ElseIf (m_t And TipoCondizione.NomeUguale) = TipoCondizione.NomeUguale AndAlso _
                   n.Nome = m_nt Then
                Return Not (m_inv)

                ' confronto Nomi contiene
            ElseIf (m_t And TipoCondizione.NomeContiene) = TipoCondizione.NomeContiene AndAlso _
                   n.Nome.Contains(m_nt) Then
                Return Not (m_inv)

            Else
                ' None of the node tests held, so only the inversion flag decides the result.
                Return (m_inv)

            End If

        End Function

        ''' <summary>
        ''' Factories: each one sets exactly one flag. The Id variants pass an empty name and the
        ''' name variants pass Id -1; Verifica never reads these placeholders because their flag is
        ''' absent.
        ''' </summary>
        Public Shared Function CreaPerIdUguale(ByVal id As Integer) As DatiCondizione
            Return New DatiCondizione(TipoCondizione.IdUguale, id, String.Empty, False)
        End Function

        ''' <summary>
        ''' Exact-name rule. The comparison uses VB string equality, so the text must match the
        ''' whole name.
        ''' </summary>
        Public Shared Function CreaPerNomeUguale(ByVal n As String) As DatiCondizione
            Return New DatiCondizione(TipoCondizione.NomeUguale, -1, n, False)
        End Function

        ''' <summary>
        ''' Substring rule. For example, CreaPerNomeContiene("Pil") accepts "Pil1" and "SuperPila".
        ''' </summary>
        Public Shared Function CreaPerNomeContiene(ByVal t As String) As DatiCondizione
            Return New DatiCondizione(TipoCondizione.NomeContiene, -1, t, False)
        End Function

        ''' <summary>
        ''' The NonUguale and NonContiene factories differ from their positive forms only in the
        ''' inversion flag. CreaPerIdNonUguale(4) accepts every item except the one with Id 4.
        ''' </summary>
        Public Shared Function CreaPerIdNonUguale(ByVal id As Integer) As DatiCondizione
            Return New DatiCondizione(TipoCondizione.IdUguale, id, String.Empty, True)
        End Function

        ''' <summary>
        ''' Inverted exact-name rule: it accepts every item whose name differs from n.
        ''' </summary>
        Public Shared Function CreaPerNomeNonUguale(ByVal n As String) As DatiCondizione
            Return New DatiCondizione(TipoCondizione.NomeUguale, -1, n, True)
        End Function

        ''' <summary>
        ''' Inverted substring rule: it accepts items whose names do not contain t.
        ''' </summary>
        Public Shared Function CreaPerNomeNonContiene(ByVal t As String) As DatiCondizione
            Return New DatiCondizione(TipoCondizione.NomeContiene, -1, t, True)
        End Function

    End Class
#End Region

#Region " Class Opzioni "
    ''' <summary>
    ''' Display settings for nodes. One instance is the fallback (OpzioniNodoBase) and others sit in
    ''' an ordered rule list, where Opzioni picks the first entry whose Condizione matches. The
    ''' colour and size values feed the node style routines. The Nascondi* flags suppress, for the
    ''' matching nodes only, the info label, nodal forces and couples, and reaction forces and
    ''' couples.
    ''' </summary>
    Public Class OpzNodo


        ''' <summary>
        ''' A list entry whose condition is left as Nothing is skipped by Opzioni and so never
        ''' applies. The fallback instance's condition is never read.
        ''' </summary>
        Private m_con As DatiCondizione ' condizione alla quale applicare le opzioni
        ''' <summary>
        ''' Stroke thickness for node symbols, applied with DimensioniStile.Modello by
        ''' ImpostaStileTrattoNodo.
        ''' </summary>
        Private m_tr_spe As Single ' spessore dei tratti
        Private m_tr_col As Color ' colore dei tratti
        ''' <summary>
        ''' Hatch colour, used only when the node's rotation is constrained, through
        ''' AttivaStileRetinoNodo.
        ''' </summary>
        Private m_re_col As Color ' colore dei retini
        ''' <summary>
        ''' Label text height. It also sets the label border thickness to 1% of this value (0.04 for
        ''' the default 4).
        ''' </summary>
        Private m_te_alt As Single ' altezza del testo
        Private m_te_col As Color ' colore del testo
        Private m_te_cols As Color ' colore dello sfondo
        Private m_te_colb As Color ' colore del bordo
        ''' <summary>
        ''' Hides the nodal force arrows drawn by DisegnaAzioni.
        ''' </summary>
        Private m_dis_naf As Boolean
        ''' <summary>
        ''' Hides the nodal couple symbols drawn by DisegnaAzioni.
        ''' </summary>
        Private m_dis_nac As Boolean
        ''' <summary>
        ''' Hides the reaction force arrow drawn by DisegnaReazioni.
        ''' </summary>
        Private m_dis_nrf As Boolean
        ''' <summary>
        ''' Hides the reaction couple symbol drawn by DisegnaReazioni.
        ''' </summary>
        Private m_dis_nrc As Boolean
        ''' <summary>
        ''' Hides the text label (type, Id, name, coordinates) that Disegna writes next to the node.
        ''' </summary>
        Private m_dis_inf As Boolean

        ''' <summary>
        ''' Defaults: stroke 0.25, black lines, red hatch, text height 4, black text on a
        ''' LemonChiffon background with a black border; nothing is hidden.
        ''' </summary>
        Public Sub New()
            m_con = Nothing
            m_tr_spe = 0.25
            m_tr_col = Color.Black
            m_re_col = Color.Red
            m_te_alt = 4
            m_te_col = Color.Black
            m_te_cols = Color.LemonChiffon
            m_te_colb = Color.Black
            m_dis_naf = False
            m_dis_nac = False
            m_dis_nrf = False
            m_dis_nrc = False
            m_dis_inf = False
        End Sub

        ''' <summary>
        ''' Only meaningful for instances added to the rule list; Opzioni skips entries whose
        ''' condition is Nothing.
        ''' </summary>
        Public Property Condizione() As DatiCondizione
            Get
                Return m_con
            End Get
            Set(ByVal value As DatiCondizione)
                m_con = value
            End Set
        End Property

        ''' <summary>
        ''' Copied into the line style on every draw, so a change shows up at the next Disegna call.
        ''' </summary>
        Public Property TrattoSpessore() As Single
            Get
                Return m_tr_spe
            End Get
            Set(ByVal value As Single)
                m_tr_spe = value
            End Set
        End Property

        Public Property TrattoColore() As Color
            Get
                Return m_tr_col
            End Get
            Set(ByVal value As Color)
                m_tr_col = value
            End Set
        End Property

        Public Property RetinoColore() As Color
            Get
                Return m_re_col
            End Get
            Set(ByVal value As Color)
                m_re_col = value
            End Set
        End Property

        ''' <summary>
        ''' Also drives the label border thickness (1% of this value).
        ''' </summary>
        Public Property TestoAltezza() As Single
            Get
                Return m_te_alt
            End Get
            Set(ByVal value As Single)
                m_te_alt = value
            End Set
        End Property

        Public Property TestoColore() As Color
            Get
                Return m_te_col
            End Get
            Set(ByVal value As Color)
                m_te_col = value
            End Set
        End Property

        Public Property TestoColoreSfondo() As Color
            Get
                Return m_te_cols
            End Get
            Set(ByVal value As Color)
                m_te_cols = value
            End Set
        End Property

        Public Property TestoColoreBordo() As Color
            Get
                Return m_te_colb
            End Get
            Set(ByVal value As Color)
                m_te_colb = value
            End Set
        End Property

        ''' <summary>
        ''' Read by DisegnaAzioni after option lookup, so it only affects nodes that resolve to this
        ''' option set.
        ''' </summary>
        Public Property NascondiAzioniForze() As Boolean
            Get
                Return m_dis_naf
            End Get
            Set(ByVal value As Boolean)
                m_dis_naf = value
            End Set
        End Property

        Public Property NascondiAzioniCoppie() As Boolean
            Get
                Return m_dis_nac
            End Get
            Set(ByVal value As Boolean)
                m_dis_nac = value
            End Set
        End Property

        Public Property NascondiReazioniForze() As Boolean
            Get
                Return m_dis_nrf
            End Get
            Set(ByVal value As Boolean)
                m_dis_nrf = value
            End Set
        End Property

        Public Property NascondiReazioniCoppie() As Boolean
            Get
                Return m_dis_nrc
            End Get
            Set(ByVal value As Boolean)
                m_dis_nrc = value
            End Set
        End Property

        ''' <summary>
        ''' When True, Disegna(Fs2Nodo) draws the symbol without any label text.
        ''' </summary>
        Public Property NascondiInformazioni() As Boolean
            Get
                Return m_dis_inf
            End Get
            Set(ByVal value As Boolean)
                m_dis_inf = value
            End Set
        End Property

    End Class

    ''' <summary>
    ''' Settings shared by all element kinds: stroke, text, and label visibility.
    ''' ImpostaStileTrattoEle and ImpostaStileTestoEle take this base type, so every subclass
    ''' reaches them. The subclasses add hide flags specific to their kind.
    ''' </summary>
    Public Class OpzElemento

        ''' <summary>
        ''' Same role as in OpzNodo: an entry in an element rule list applies only when this
        ''' condition is set and Verifica accepts the element.
        ''' </summary>
        Private m_con As DatiCondizione ' condizione alla quale applicare le opzioni
        Private m_tr_spe As Single ' spessore dei tratti
        Private m_tr_col As Color ' colore dei tratti
        Private m_te_alt As Single ' altezza del testo
        Private m_te_col As Color ' colore del testo
        Private m_te_cols As Color ' colore dello sfondo
        Private m_te_colb As Color ' colore del bordo
        Private m_dis_inf As Boolean

        ''' <summary>
        ''' Defaults match OpzNodo apart from the hatch colour, which exists only in the spring
        ''' subclass.
        ''' </summary>
        Public Sub New()
            m_con = Nothing
            m_tr_spe = 0.25
            m_tr_col = Color.Black
            m_te_alt = 4
            m_te_col = Color.Black
            m_te_cols = Color.LemonChiffon
            m_te_colb = Color.Black
            m_dis_inf = False
        End Sub

        Public Property Condizione() As DatiCondizione
            Get
                Return m_con
            End Get
            Set(ByVal value As DatiCondizione)
                m_con = value
            End Set
        End Property

        ''' <summary>
        ''' Stroke thickness for the element line or zig-zag, set into the element's line style.
        ''' </summary>
        Public Property TrattoSpessoreBase() As Single
            Get
                Return m_tr_spe
            End Get
            Set(ByVal value As Single)
                m_tr_spe = value
            End Set
        End Property

        Public Property TrattoColoreBase() As Color
            Get
                Return m_tr_col
            End Get
            Set(ByVal value As Color)
                m_tr_col = value
            End Set
        End Property

        Public Property TestoAltezzaBase() As Single
            Get
                Return m_te_alt
            End Get
            Set(ByVal value As Single)
                m_te_alt = value
            End Set
        End Property

        Public Property TestoColoreBase() As Color
            Get
                Return m_te_col
            End Get
            Set(ByVal value As Color)
                m_te_col = value
            End Set
        End Property

        Public Property TestoColoreSfondoBase() As Color
            Get
                Return m_te_cols
            End Get
            Set(ByVal value As Color)
                m_te_cols = value
            End Set
        End Property

        Public Property TestoColoreBordoBase() As Color
            Get
                Return m_te_colb
            End Get
            Set(ByVal value As Color)
                m_te_colb = value
            End Set
        End Property

        ''' <summary>
        ''' When True, the element is drawn without its text label.
        ''' </summary>
        Public Property NascondiInformazioni() As Boolean
            Get
                Return m_dis_inf
            End Get
            Set(ByVal value As Boolean)
                m_dis_inf = value
            End Set
        End Property

    End Class

    ''' <summary>
    ''' Spring options. They add a hatch colour (Blue by default, used when the spring fixes
    ''' rotation) and flags that hide the spring's reaction force and couple. The same type serves
    ''' linear and non-linear springs, since both go through the Fs2EleMollaBase overloads.
    ''' </summary>
    Public Class OpzEleMolla
        Inherits OpzElemento

        ''' <summary>
        ''' Read by ImpostaStileRetinoEle, only on the branch where VincolaRz is True.
        ''' </summary>
        Private m_re_col As Color ' colore dei retini
        Private m_dis_nrf As Boolean
        Private m_dis_nrc As Boolean

        ''' <summary>
        ''' The base constructor sets the shared stroke and text defaults first; only the
        ''' spring-specific fields are set here.
        ''' </summary>
        Public Sub New()
            MyBase.New()
            m_re_col = Color.Blue
            m_dis_nrf = False
            m_dis_nrc = False
        End Sub

        ''' <summary>
        ''' Blue by default, unlike the red used for nodes.
        ''' </summary>
        Public Property RetinoColore() As Color
            Get
                Return m_re_col
            End Get
            Set(ByVal value As Color)
                m_re_col = value
            End Set
        End Property

        ''' <summary>
        ''' Hides the reaction arrow built from ReazioneFx and ReazioneFy at the spring's node.
        ''' </summary>
        Public Property NascondiReazioniForze() As Boolean
            Get
                Return m_dis_nrf
            End Get
            Set(ByVal value As Boolean)
                m_dis_nrf = value
            End Set
        End Property

        Public Property NascondiReazioniCoppie() As Boolean
            Get
                Return m_dis_nrc
            End Get
            Set(ByVal value As Boolean)
                m_dis_nrc = value
            End Set
        End Property

    End Class

    ''' <summary>
    ''' Rod options. They add hiding of the axial-force diagram. With it set, DisegnaSollecitazioni
    ''' draws nothing for the rod, and in proportional mode CalcolaSollecitazioniMinMax leaves the
    ''' rod out of the scale range.
    ''' </summary>
    Public Class OpzEleAsta
        Inherits OpzElemento

        ''' <summary>
        ''' The only diagram a rod has, so this flag alone decides whether the rod gets a diagram.
        ''' </summary>
        Private m_dis_nsn As Boolean

        Public Sub New()
            MyBase.New()
            m_dis_nsn = False
        End Sub

        ''' <summary>
        ''' Checked both when drawing and, with solovis True, when collecting extremes.
        ''' </summary>
        Public Property NascondiSollecitazioniN() As Boolean
            Get
                Return m_dis_nsn
            End Get
            Set(ByVal value As Boolean)
                m_dis_nsn = value
            End Set
        End Property

    End Class

    ''' <summary>
    ''' Beam options: separate hide flags for distributed loads and for each of the N, T and M
    ''' diagrams. Hiding all three diagrams skips the beam both in drawing and in the scale
    ''' computation.
    ''' </summary>
    Public Class OpzEleTrave
        Inherits OpzElemento

        ''' <summary>
        ''' Hides the trapezoidal load bands and their arrows; the load styles are still activated
        ''' before this flag is read.
        ''' </summary>
        Private m_dis_nad As Boolean
        Private m_dis_nsn As Boolean
        Private m_dis_nst As Boolean
        Private m_dis_nsm As Boolean

        ''' <summary>
        ''' Nothing hidden by default, so a beam shows loads and all three diagrams.
        ''' </summary>
        Public Sub New()
            MyBase.New()
            m_dis_nad = False
            m_dis_nsn = False
            m_dis_nst = False
            m_dis_nsm = False
        End Sub

        ''' <summary>
        ''' Read by DisegnaAzioni(Fs2EleTrave) after the load styles have been activated.
        ''' </summary>
        Public Property NascondiAzioniDistribuite() As Boolean
            Get
                Return m_dis_nad
            End Get
            Set(ByVal value As Boolean)
                m_dis_nad = value
            End Set
        End Property

        ''' <summary>
        ''' Each diagram flag also removes that quantity from the min/max search when solovis is
        ''' True.
        ''' </summary>
        Public Property NascondiSollecitazioniN() As Boolean
            Get
                Return m_dis_nsn
            End Get
            Set(ByVal value As Boolean)
                m_dis_nsn = value
            End Set
        End Property

        Public Property NascondiSollecitazioniT() As Boolean
            Get
                Return m_dis_nst
            End Get
            Set(ByVal value As Boolean)
                m_dis_nst = value
            End Set
        End Property

        Public Property NascondiSollecitazioniM() As Boolean
            Get
                Return m_dis_nsm
            End Get
            Set(ByVal value As Boolean)
                m_dis_nsm = value
            End Set
        End Property

    End Class

    ''' <summary>
    ''' Same flags as OpzEleTrave but a separate type, so Winkler beams have their own fallback and
    ''' rule list (m_opp_etw, m_opc_etw).
    ''' </summary>
    Public Class OpzEleTraveWinkler
        Inherits OpzElemento

        ''' <summary>
        ''' Hides distributed loads on Winkler beams only; beam options do not affect them.
        ''' </summary>
        Private m_dis_nad As Boolean
        Private m_dis_nsn As Boolean
        Private m_dis_nst As Boolean
        Private m_dis_nsm As Boolean

        Public Sub New()
            MyBase.New()
            m_dis_nad = False
            m_dis_nsn = False
            m_dis_nst = False
            m_dis_nsm = False
        End Sub

        Public Property NascondiAzioniDistribuite() As Boolean
            Get
                Return m_dis_nad
            End Get
            Set(ByVal value As Boolean)
                m_dis_nad = value
            End Set
        End Property

        ''' <summary>
        ''' Read by DisegnaSollecitazioni(Fs2EleTraveWinkler) and by its min/max overload.
        ''' </summary>
        Public Property NascondiSollecitazioniN() As Boolean
            Get
                Return m_dis_nsn
            End Get
            Set(ByVal value As Boolean)
                m_dis_nsn = value
            End Set
        End Property

        Public Property NascondiSollecitazioniT() As Boolean
            Get
                Return m_dis_nst
            End Get
            Set(ByVal value As Boolean)
                m_dis_nst = value
            End Set
        End Property

        Public Property NascondiSollecitazioniM() As Boolean
            Get
                Return m_dis_nsm
            End Get
            Set(ByVal value As Boolean)
                m_dis_nsm = value
            End Set
        End Property

    End Class
#End Region

#Region " Dati "

    ''' <summary>
    ''' Group switches read only by the public Disegna. Each True skips a whole group of loops,
    ''' whatever the per-item options say.
    ''' </summary>
    Private m_dis_nno As Boolean ' nasconde tutti i nodi
    ''' <summary>
    ''' Only nodal forces and couples; loads on beams use m_dis_nce.
    ''' </summary>
    Private m_dis_ncn As Boolean ' nasconde tutte le azioni nodali
    Private m_dis_nel As Boolean ' nasconde tutti gli elementi
    Private m_dis_nce As Boolean ' nasconde tutte le azioni sugli elementi
    ''' <summary>
    ''' Also hides the displaced node circles, which belong to the same group.
    ''' </summary>
    Private m_dis_nde As Boolean ' nasconde la deformata
    ''' <summary>
    ''' With this set, no min/max pass runs either, even when proportional scaling is on.
    ''' </summary>
    Private m_dis_nso As Boolean ' nasconde i diagrammi delle sollecitazioni
    ''' <summary>
    ''' Covers reactions at nodes and at springs.
    ''' </summary>
    Private m_dis_nre As Boolean ' nasconde le reazioni vincolari

    ''' <summary>
    ''' Node symbols use 1.5 times this value, so the default 10 gives 15. Free nodes and
    ''' deformed-shape circles use the value itself.
    ''' </summary>
    Private m_dim_nod As Double ' dimensionamento base per i nodi
    ''' <summary>
    ''' Concentrated-action size. It fixes the force and reaction arrow length and, multiplied by
    ''' 0.75, the couple symbol size and spacing (15 by default).
    ''' </summary>
    Private m_dim_cco As Double ' dimensionamento base delle azioni concentrate
    ''' <summary>
    ''' Height of each distributed-load band and the arrow length limits for distributed loads.
    ''' Successive bands are placed 1.1 times this value further out.
    ''' </summary>
    Private m_dim_cdi As Double ' coefficiente per rappresentazione del modulo delle azioni distribuite
    ''' <summary>
    ''' Displacements are multiplied by this before drawing: 0.001 becomes 10 units with the default
    ''' 10000.
    ''' </summary>
    Private m_dim_cde As Double ' coefficiente per rappresentazione della deformata
    ''' <summary>
    ''' Sampling step along rods and beams for the deformed-shape polyline. It must be positive,
    ''' since it divides the element length.
    ''' </summary>
    Private m_dim_pde As Double ' passo per rappresentazione della deformata
    ''' <summary>
    ''' Stress diagram band height. Zero or negative disables every diagram, and the value is also
    ''' the target size passed to Mat.FattoriScala.
    ''' </summary>
    Private m_dim_dso As Double ' dimensionamento base dei diagrammi delle sollecitazioni
    ''' <summary>
    ''' When True, Disegna first collects global extremes and common scale factors, so the diagrams
    ''' of all elements share one scale.
    ''' </summary>
    Private m_dim_gso As Boolean ' proporzione dei diagrammi ai valori trovati
    ''' <summary>
    ''' Sampling step along beams for the diagrams and for the min/max search, so both use the same
    ''' abscissas. It must be positive for the same reason as m_dim_pde.
    ''' </summary>
    Private m_dim_pso As Double ' passo dei diagrammi

    ''' <summary>
    ''' Action styles come from these class-level fields, not from per-item options, so all applied
    ''' loads share one look.
    ''' </summary>
    Private m_car_trs As Single ' spessore dei tratti delle azioni
    Private m_car_cof As Color ' colore dei vettori delle forze
    Private m_car_coc As Color ' colore dei vettori delle coppie
    Private m_car_cod As Color ' colore dei vettori delle azioni distribuite
    Private m_car_tal As Single ' altezza del testo delle azioni
    Private m_car_tct As Color ' colore del testo delle azioni
    Private m_car_tcs As Color ' colore dello sfondo per il testo delle azioni
    Private m_car_tcb As Color ' colore del bordo per il testo delle azioni

    ''' <summary>
    ''' Diagram styles: frame, band background, and one colour per quantity plus the deformed shape.
    ''' </summary>
    Private m_sol_trs As Single ' spessore dei tratti delle sollecitazioni
    Private m_sol_lbe As Color ' colore dei tratti
    Private m_sol_sfe As Color ' colore di riempimento degli sfondi
    Private m_sol_con As Color ' colore del diagramma dello sforzo assiale
    Private m_sol_cot As Color ' colore del diagramma del taglio
    Private m_sol_com As Color ' colore del diagramma del momento flettente
    Private m_sol_def As Color ' colore del diagramma della deformata
    Private m_sol_tal As Single ' altezza del testo delle sollecitazioni
    Private m_sol_tct As Color ' colore del testo delle sollecitazioni
    Private m_sol_tcs As Color ' colore dello sfondo per il testo delle sollecitazioni
    Private m_sol_tcb As Color ' colore del bordo per il testo delle sollecitazioni
    ''' <summary>
    ''' Magnitudes at or below this limit are replaced by 0 before drawing, labelling and the
    ''' min/max search, so round-off noise such as 3e-12 shows as 0.
    ''' </summary>
    Private m_sol_pre As Double ' precisione delle sollecitazioni
    ''' <summary>
    ''' Passed to UMis.TestoNumeroDaIndice for every diagram end label.
    ''' </summary>
    Private m_sol_opt As UMis.OpzTestoNumero ' parametri per la formattazione del numero

    Private m_rev_trs As Single ' spessore dei tratti delle reazioni vincolari
    Private m_rev_cof As Color ' colore dei vettori delle forze
    Private m_rev_coc As Color ' colore dei vettori delle coppie
    Private m_rev_tal As Single ' altezza del testo delle reazioni vincolari
    Private m_rev_tct As Color ' colore del testo delle reazioni vincolari
    Private m_rev_tcs As Color ' colore dello sfondo per il testo delle reazioni vincolari
    Private m_rev_tcb As Color ' colore del bordo per il testo delle reazioni vincolari

    ''' <summary>
    ''' Each element kind has a fallback (m_opp_*) and an ordered rule list (m_opc_*). Opzioni
    ''' returns the first list entry whose condition matches, otherwise the fallback. The list
    ''' position is also the suffix of the CAD style names, so reordering the list renames the
    ''' styles that the rules use.
    ''' </summary>
    Private m_opp_nod As OpzNodo
    ''' <summary>
    ''' Order is priority: index 0 is tested first.
    ''' </summary>
    Private m_opc_nod As List(Of OpzNodo)
    Private m_opp_emo As OpzEleMolla
    Private m_opc_emo As List(Of OpzEleMolla)
    Private m_opp_eas As OpzEleAsta
    Private m_opc_eas As List(Of OpzEleAsta)
    Private m_opp_etr As OpzEleTrave
    Private m_opc_etr As List(Of OpzEleTrave)
    Private m_opp_etw As OpzEleTraveWinkler
    Private m_opc_etw As List(Of OpzEleTraveWinkler)

    ''' <summary>
    ''' Written by CalcolaSollecitazioniMinMax: the smallest and largest N, T and M over the visible
    ''' diagrams. DisegnaSollecitazioni reads them only when m_dim_gso is True.
    ''' </summary>
    Private m_cal_smin As SdcTernaSol
    Private m_cal_smax As SdcTernaSol
    ''' <summary>
    ''' Scale factors in pairs, cvn for the negative side and cvp for the positive side, for n, t
    ''' and m. They are reset to 0 before each recomputation and filled by Mat.FattoriScala.
    ''' </summary>
    Private m_cal_cvn_n As Double
    Private m_cal_cvp_n As Double
    Private m_cal_cvn_t As Double
    Private m_cal_cvp_t As Double
    Private m_cal_cvn_m As Double
    Private m_cal_cvp_m As Double

#End Region

#Region " Costruzione, Distruzione "

    ' costruttore senza parametri
    Public Sub New()
        ' Every field is set explicitly, so a new instance draws everything with the defaults
        ' below.
        MyBase.New()

        ' All groups are visible by default.
        m_dis_nno = False
        m_dis_ncn = False
        m_dis_nel = False
        m_dis_nce = False
        m_dis_nde = False
        m_dis_nso = False
        m_dis_nre = False

        ' Default sizes: node 10, concentrated actions 20, distributed bands 20, deformation
        ' multiplied by 10000 and sampled every 5, diagram bands 40 high sampled every 5,
        ' proportional scaling on.
        m_dim_nod = 10.0
        m_dim_cco = 20
        m_dim_cdi = 20
        m_dim_cde = 10000.0
        m_dim_pde = 5.0
        m_dim_dso = 40
        m_dim_gso = True
        m_dim_pso = 5.0

        ' Applied loads: forces blue, couples red, distributed loads orange, text height 5.
        m_car_trs = 0.25
        m_car_cof = Color.Blue
        m_car_coc = Color.Red
        m_car_cod = Color.Orange
        m_car_tal = 5
        m_car_tct = Color.Black
        m_car_tcs = Color.LemonChiffon
        m_car_tcb = Color.Black

        ' Diagrams: black frame, N purple, T blue, M red, deformed shape green, band background
        ' WhiteSmoke.
        m_sol_trs = 0.25
        m_sol_lbe = Color.Black
        m_sol_con = Color.Purple
        m_sol_cot = Color.Blue
        m_sol_com = Color.Red
        m_sol_def = Color.Green
        m_sol_sfe = Color.WhiteSmoke
        m_sol_tal = 5
        m_sol_tct = Color.Black
        m_sol_tcs = Color.LemonChiffon
        m_sol_tcb = Color.Black
        ' Threshold 1e-8 for treating a sampled value as zero.
        m_sol_pre = 1.0E-8
        ' Label numbers are rounded by significant decimal digits, four of them.
        m_sol_opt = New UMis.OpzTestoNumero
        m_sol_opt.Arrotondamento = UMis.OpzTestoNumero.MetodoArrotondamento.CifreSignificativeDecimali
        m_sol_opt.CifreSignificative = 4

        ' Reactions use the same colour scheme as applied loads, in separate styles.
        m_rev_trs = 0.25
        m_rev_cof = Color.Blue
        m_rev_coc = Color.Red
        m_rev_tal = 5
        m_rev_tct = Color.Black
        m_rev_tcs = Color.LemonChiffon
        m_rev_tcb = Color.Black

        ' Fresh fallback options and empty rule lists, so with no rules added every item uses the
        ' fallback.
        m_opp_nod = New OpzNodo
        m_opc_nod = New List(Of OpzNodo)
        m_opp_emo = New OpzEleMolla
        m_opc_emo = New List(Of OpzEleMolla)
        m_opp_eas = New OpzEleAsta
        m_opc_eas = New List(Of OpzEleAsta)
        m_opp_etr = New OpzEleTrave
        m_opc_etr = New List(Of OpzEleTrave)
        m_opp_etw = New OpzEleTraveWinkler
        m_opc_etw = New List(Of OpzEleTraveWinkler)

        ' Placeholders until Disegna runs with proportional scaling; before that the factors are
        ' 0.
        m_cal_smin = New SdcTernaSol
        m_cal_smax = New SdcTernaSol
        m_cal_cvn_n = 0.0
        m_cal_cvp_n = 0.0
        m_cal_cvn_t = 0.0
        m_cal_cvp_t = 0.0
        m_cal_cvn_m = 0.0
        m_cal_cvp_m = 0.0

    End Sub

#End Region

#Region " Proprietà "

    ''' <summary>Restituisce o imposta un valore che indica se i nodi non vanno rappresentati.</summary>
    Public Property NascondiNodi() As Boolean
        Get
            ' Read once per Disegna call, before the node loop.
            Return m_dis_nno
        End Get
        Set(ByVal value As Boolean)
            m_dis_nno = value
        End Set
    End Property

    ''' <summary>Restituisce o imposta un valore che indica se le azioni nodali non vanno rappresentate.</summary>
    Public Property NascondiAzioniNodali() As Boolean
        Get
            Return m_dis_ncn
        End Get
        Set(ByVal value As Boolean)
            m_dis_ncn = value
        End Set
    End Property

    ''' <summary>Restituisce o imposta un valore che indica se gli elementi non vanno rappresentati.</summary>
    Public Property NascondiElementi() As Boolean
        Get
            Return m_dis_nel
        End Get
        Set(ByVal value As Boolean)
            m_dis_nel = value
        End Set
    End Property

    ''' <summary>Restituisce o imposta un valore che indica se le azioni sugli elementi non vanno rappresentate.</summary>
    Public Property NascondiAzioniElementi() As Boolean
        Get
            Return m_dis_nce
        End Get
        Set(ByVal value As Boolean)
            m_dis_nce = value
        End Set
    End Property

    ''' <summary>Restituisce o imposta un valore che indica se la deformata non va rappresentata.</summary>
    Public Property NascondiDeformata() As Boolean
        Get
            Return m_dis_nde
        End Get
        Set(ByVal value As Boolean)
            m_dis_nde = value
        End Set
    End Property

    ''' <summary>Restituisce o imposta un valore che indica se i diagrammi delle sollecitazioni non vanno rappresentati.</summary>
    Public Property NascondiSollecitazioni() As Boolean
        Get
            Return m_dis_nso
        End Get
        Set(ByVal value As Boolean)
            m_dis_nso = value
        End Set
    End Property

    ''' <summary>Restituisce o imposta un valore che indica se le reazioni vincolari non vanno rappresentate.</summary>
    Public Property NascondiReazioniVincolari() As Boolean
        Get
            Return m_dis_nre
        End Get
        Set(ByVal value As Boolean)
            m_dis_nre = value
        End Set
    End Property

    ''' <summary>Restituisce o imposta il dimensionamento base per i nodi.</summary>
    Public Property DimensioniNodi() As Double
        Get
            ' Node symbols are drawn at 1.5 times this value and free nodes at the value itself.
            Return m_dim_nod
        End Get
        Set(ByVal value As Double)
            m_dim_nod = value
        End Set
    End Property

    ''' <summary>Restituisce o imposta le dimensioni di riferimento per le azioni concentrate.</summary>
    Public Property DimensioniAzioniConcentrate() As Double
        Get
            ' Also used for reaction arrows and, multiplied by 0.75, for couple symbols and the
            ' offset between successive couples.
            Return m_dim_cco
        End Get
        Set(ByVal value As Double)
            m_dim_cco = value
        End Set
    End Property

    ''' <summary>Restituisce o imposta le dimensioni di riferimento per le azioni distribuite.</summary>
    Public Property DimensioniAzioniDistribuite() As Double
        Get
            ' Also the band height of each load diagram; the bands are spaced 1.1 times this value
            ' apart.
            Return m_dim_cdi
        End Get
        Set(ByVal value As Double)
            m_dim_cdi = value
        End Set
    End Property

    ''' <summary>Restituisce o imposta il coefficiente moltiplicativo per la rappresentazione della deformata.</summary>
    Public Property CoefficienteDeformata() As Double
        Get
            ' A multiplier on displacements: 0 would draw the deformed shape on top of the
            ' undeformed geometry.
            Return m_dim_cde
        End Get
        Set(ByVal value As Double)
            m_dim_cde = value
        End Set
    End Property

    ''' <summary>Restituisce o imposta il passo per la rappresentazione della deformata.</summary>
    Public Property PassoDeformata() As Double
        Get
            ' Must be positive. A value of 0 makes the division count infinite, and the CInt
            ' conversion of that count throws OverflowException.
            Return m_dim_pde
        End Get
        Set(ByVal value As Double)
            m_dim_pde = value
        End Set
    End Property

    ''' <summary>Restituisce o imposta le dimensioni di riferimento per il disegno dei diagrammi.</summary>
    Public Property DimensioniDiagrammiSollecitazione() As Double
        Get
            ' Values of 0 or less make every DisegnaSollecitazioni overload return early. The
            ' value is also the target size for the shared scale factors.
            Return m_dim_dso
        End Get
        Set(ByVal value As Double)
            m_dim_dso = value
        End Set
    End Property

    ''' <summary>Restituisce o imposta se la rappresentazione dei diagrammi debba essere proporzionata ai valori trovati.</summary>
    Public Property MantieniProporzioneSollecitazioni() As Boolean
        Get
            ' When True, diagrams use scale factors shared across the model, computed just before
            ' they are drawn. When False, each element's diagram receives m_dim_dso directly.
            Return m_dim_gso
        End Get
        Set(ByVal value As Boolean)
            m_dim_gso = value
        End Set
    End Property

    ''' <summary>Restituisce o imposta il valore del passo minimo per la rappresentazione dei diagrammi.</summary>
    Public Property PassoDiagrammiSollecitazione() As Double
        Get
            ' Must be positive for the same reason as PassoDeformata: it divides the beam length
            ' when the beam is longer than the step.
            Return m_dim_pso
        End Get
        Set(ByVal value As Double)
            m_dim_pso = value
        End Set
    End Property

    ''' <summary>Restituisce o imposta lo spessore dei tratti per le azioni.</summary>
    Public Property AzioniTrattoSpessore() As Single
        Get
            ' Shared by forces, couples and distributed loads, both in line styles and in vector
            ' shafts.
            Return m_car_trs
        End Get
        Set(ByVal value As Single)
            m_car_trs = value
        End Set
    End Property

    ''' <summary>Restituisce o imposta il colore per le forze.</summary>
    Public Property AzioniColoreForze() As Color
        Get
            Return m_car_cof
        End Get
        Set(ByVal value As Color)
            m_car_cof = value
        End Set
    End Property

    ''' <summary>Restituisce o imposta il colore per le coppie.</summary>
    Public Property AzioniColoreCoppie() As Color
        Get
            Return m_car_coc
        End Get
        Set(ByVal value As Color)
            m_car_coc = value
        End Set
    End Property

    ''' <summary>Restituisce o imposta il colore per le distribuzioni.</summary>
    Public Property AzioniColoreDistribuiti() As Color
        Get
            Return m_car_cod
        End Get
        Set(ByVal value As Color)
            m_car_cod = value
        End Set
    End Property

    ''' <summary>Restituisce o imposta l'altezza predefinita per il testo.</summary>
    Public Property AzioniTestoAltezza() As Single
        Get
            Return m_car_tal
        End Get
        Set(ByVal value As Single)
            m_car_tal = value
        End Set
    End Property

    ''' <summary>Restituisce o imposta il colore del testo.</summary>
    Public Property AzioniTestoColore() As Color
        Get
            Return m_car_tct
        End Get
        Set(ByVal value As Color)
            m_car_tct = value
        End Set
    End Property

    ''' <summary>Restituisce o imposta il colore dello sfondo del testo.</summary>
    Public Property AzioniTestoColoreSfondo() As Color
        Get
            Return m_car_tcs
        End Get
        Set(ByVal value As Color)
            m_car_tcs = value
        End Set
    End Property

    ''' <summary>Restituisce o imposta il colore del bordo per il testo.</summary>
    Public Property AzioniTestoColoreBordo() As Color
        Get
            Return m_car_tcb
        End Get
        Set(ByVal value As Color)
            m_car_tcb = value
        End Set
    End Property

    ''' <summary>Restituisce o imposta lo spessore dei tratti per le sollecitazioni.</summary>
    Public Property SollecitazioniTrattoSpessore() As Single
        Get
            Return m_sol_trs
        End Get
        Set(ByVal value As Single)
            m_sol_trs = value
        End Set
    End Property

    ''' <summary>Restituisce o imposta il colore per i tratti.</summary>
    Public Property SollecitazioniColoreTratti() As Color
        Get
            Return m_sol_lbe
        End Get
        Set(ByVal value As Color)
            m_sol_lbe = value
        End Set
    End Property

    ''' <summary>Restituisce o imposta il colore dello sfondo.</summary>
    Public Property SollecitazioniColoreSfondo() As Color
        Get
            Return m_sol_sfe
        End Get
        Set(ByVal value As Color)
            m_sol_sfe = value
        End Set
    End Property

    ''' <summary>Restituisce o imposta il colore per le sollecitazioni di sforzo normale.</summary>
    Public Property SollecitazioniColoreN() As Color
        Get
            Return m_sol_con
        End Get
        Set(ByVal value As Color)
            m_sol_con = value
        End Set
    End Property

    ''' <summary>Restituisce o imposta il colore per le sollecitazioni di taglio.</summary>
    Public Property SollecitazioniColoreT() As Color
        Get
            Return m_sol_cot
        End Get
        Set(ByVal value As Color)
            m_sol_cot = value
        End Set
    End Property

    ''' <summary>Restituisce o imposta il colore per le sollecitazioni di momento flettente.</summary>
    Public Property SollecitazioniColoreM() As Color
        Get
            Return m_sol_com
        End Get
        Set(ByVal value As Color)
            m_sol_com = value
        End Set
    End Property

    ''' <summary>Restituisce o imposta il colore per la rappresentazione della deformata.</summary>
    Public Property SollecitazioniColoreDefo() As Color
        Get
            Return m_sol_def
        End Get
        Set(ByVal value As Color)
            m_sol_def = value
        End Set
    End Property

    ''' <summary>Restituisce o imposta l'altezza predefinita per il testo.</summary>
    Public Property SollecitazioniTestoAltezza() As Single
        Get
            Return m_sol_tal
        End Get
        Set(ByVal value As Single)
            m_sol_tal = value
        End Set
    End Property

    ''' <summary>Restituisce o imposta il colore per le sollecitazioni.</summary>
    Public Property SollecitazioniTestoColore() As Color
        Get
            Return m_sol_tct
        End Get
        Set(ByVal value As Color)
            m_sol_tct = value
        End Set
    End Property

    ''' <summary>Restituisce o imposta il colore dello sfondo per le sollecitazioni.</summary>
    Public Property SollecitazioniTestoColoreSfondo() As Color
        Get
            Return m_sol_tcs
        End Get
        Set(ByVal value As Color)
            m_sol_tcs = value
        End Set
    End Property

    ''' <summary>Restituisce o imposta il colore del bordo per le sollecitazioni.</summary>
    Public Property SollecitazioniTestoColoreBordo() As Color
        Get
            Return m_sol_tcb
        End Get
        Set(ByVal value As Color)
            m_sol_tcb = value
        End Set
    End Property

    ''' <summary>Restituisce o imposta il valore del limite di precisione, sotto il quale il valore si considera nullo.</summary>
    Public Property SollecitazioniPrecisione() As Double
        Get
            ' Compared with the absolute value of each sample using <=, so a value exactly equal
            ' to the limit also becomes 0.
            Return m_sol_pre
        End Get
        Set(ByVal value As Double)
            m_sol_pre = value
        End Set
    End Property

    ''' <summary>Restituisce o imposta i parametri di formattazione per i numeri sul modello.</summary>
    Public Property SollecitazioniTestoOpzioni() As UMis.OpzTestoNumero
        Get
            ' Read at label time, so any change takes effect at the next Disegna.
            Return m_sol_opt
        End Get
        Set(ByVal value As UMis.OpzTestoNumero)
            m_sol_opt = value
        End Set
    End Property

    ''' <summary>Restituisce o imposta lo spessore dei tratti delle reazioni vincolari.</summary>
    Public Property ReazioniTrattoSpessore() As Single
        Get
            Return m_rev_trs
        End Get
        Set(ByVal value As Single)
            m_rev_trs = value
        End Set
    End Property

    ''' <summary>Restituisce o imposta il colore dei vettori delle reazioni vincolari di forza.</summary>
    Public Property ReazioniColoreForze() As Color
        Get
            Return m_rev_cof
        End Get
        Set(ByVal value As Color)
            m_rev_cof = value
        End Set
    End Property

    ''' <summary>Restituisce o imposta il colore dei vettori delle reazioni vincolari di coppia.</summary>
    Public Property ReazioniColoreCoppie() As Color
        Get
            Return m_rev_coc
        End Get
        Set(ByVal value As Color)
            m_rev_coc = value
        End Set
    End Property

    ''' <summary>Restituisce o imposta l'altezza predefinita per il testo.</summary>
    Public Property ReazioniTestoAltezza() As Single
        Get
            Return m_rev_tal
        End Get
        Set(ByVal value As Single)
            m_rev_tal = value
        End Set
    End Property

    ''' <summary>Restituisce o imposta il colore per le reazioni vincolari.</summary>
    Public Property ReazioniTestoColore() As Color
        Get
            Return m_rev_tct
        End Get
        Set(ByVal value As Color)
            m_rev_tct = value
        End Set
    End Property

    ''' <summary>Restituisce o imposta il colore dello sfondo per le reazioni vincolari.</summary>
    Public Property ReazioniTestoColoreSfondo() As Color
        Get
            Return m_rev_tcs
        End Get
        Set(ByVal value As Color)
            m_rev_tcs = value
        End Set
    End Property

    ''' <summary>Restituisce o imposta il colore del bordo per le reazioni vincolari.</summary>
    Public Property ReazioniTestoColoreBordo() As Color
        Get
            Return m_rev_tcb
        End Get
        Set(ByVal value As Color)
            m_rev_tcb = value
        End Set
    End Property

    ''' <summary>Restituisce o imposta le Opzioni per la rappresentazione di Nodi.</summary>
    Public Property OpzioniNodoBase() As OpzNodo
        Get
            ' Must not be Nothing: node drawing reads its flags whenever no rule matches.
            Return m_opp_nod
        End Get
        Set(ByVal value As OpzNodo)
            m_opp_nod = value
        End Set
    End Property

    ''' <summary>Restituisce o imposta un insieme di Opzioni per la rappresentazione di Nodi.</summary>
    Default Public Property OpzioniNodo(ByVal ind As Integer) As OpzNodo
        Get
            ' The default property: an instance can be indexed directly to reach node rule ind. An
            ' index outside the list throws from List(Of T).
            Return m_opc_nod(ind)
        End Get
        Set(ByVal value As OpzNodo)
            m_opc_nod(ind) = value
        End Set
    End Property

    ''' <summary>Restituisce il numero di insiemi di Opzioni per la rappresentazione di Nodi.</summary>
    Public ReadOnly Property NumeroOpzioniNodo() As Integer
        Get
            ' Number of node rules; valid indices run from 0 to this value minus 1.
            Return m_opc_nod.Count
        End Get
    End Property

    ''' <summary>Restituisce o imposta le Opzioni per la rappresentazione di EleMolla.</summary>
    Public Property OpzioniEleMollaBase() As OpzEleMolla
        Get
            ' The fallback for both linear and non-linear springs. Like the other fallbacks, it
            ' must stay non-Nothing.
            Return m_opp_emo
        End Get
        Set(ByVal value As OpzEleMolla)
            m_opp_emo = value
        End Set
    End Property

    ''' <summary>Restituisce o imposta un insieme di Opzioni per la rappresentazione di EleMolla.</summary>
    Public Property OpzioniEleMolla(ByVal ind As Integer) As OpzEleMolla
        Get
            ' Replacing an entry keeps its index, so the replacement inherits that index's style
            ' names.
            Return m_opc_emo(ind)
        End Get
        Set(ByVal value As OpzEleMolla)
            m_opc_emo(ind) = value
        End Set
    End Property

    ''' <summary>Restituisce il numero di insiemi di Opzioni per la rappresentazione di EleMolla.</summary>
    Public ReadOnly Property NumeroOpzioniEleMolla() As Integer
        Get
            Return m_opc_emo.Count
        End Get
    End Property

    ''' <summary>Restituisce o imposta le Opzioni per la rappresentazione di EleAsta.</summary>
    Public Property OpzioniEleAstaBase() As OpzEleAsta
        Get
            ' Fallback for both rod kinds.
            Return m_opp_eas
        End Get
        Set(ByVal value As OpzEleAsta)
            m_opp_eas = value
        End Set
    End Property

    ''' <summary>Restituisce o imposta un insieme di Opzioni per la rappresentazione di EleAsta.</summary>
    Public Property OpzioniEleAsta(ByVal ind As Integer) As OpzEleAsta
        Get
            ' Rule ind for rods; out-of-range indices throw from List(Of T).
            Return m_opc_eas(ind)
        End Get
        Set(ByVal value As OpzEleAsta)
            m_opc_eas(ind) = value
        End Set
    End Property

    ''' <summary>Restituisce il numero di insiemi di Opzioni per la rappresentazione di EleAsta.</summary>
    Public ReadOnly Property NumeroOpzioniEleAsta() As Integer
        Get
            Return m_opc_eas.Count
        End Get
    End Property

    ''' <summary>Restituisce o imposta le Opzioni per la rappresentazione di EleTrave.</summary>
    Public Property OpzioniEleTraveBase() As OpzEleTrave
        Get
            ' Fallback for beams.
            Return m_opp_etr
        End Get
        Set(ByVal value As OpzEleTrave)
            m_opp_etr = value
        End Set
    End Property

    ''' <summary>Restituisce o imposta un insieme di Opzioni per la rappresentazione di EleTrave.</summary>
    Public Property OpzioniEleTrave(ByVal ind As Integer) As OpzEleTrave
        Get
            Return m_opc_etr(ind)
        End Get
        Set(ByVal value As OpzEleTrave)
            m_opc_etr(ind) = value
        End Set
    End Property

    ''' <summary>Restituisce il numero di insiemi di Opzioni per la rappresentazione di EleTrave.</summary>
    Public ReadOnly Property NumeroOpzioniEleTrave() As Integer
        Get
            Return m_opc_etr.Count
        End Get
    End Property

    ''' <summary>Restituisce o imposta le Opzioni per la rappresentazione di EleTraveWinkler.</summary>
    Public Property OpzioniEleTraveWinklerBase() As OpzEleTraveWinkler
        Get
            ' Fallback for Winkler beams, separate from the beam fallback.
            Return m_opp_etw
        End Get
        Set(ByVal value As OpzEleTraveWinkler)
            m_opp_etw = value
        End Set
    End Property

    ''' <summary>Restituisce o imposta un insieme di Opzioni per la rappresentazione di EleTraveWinkler.</summary>
    Public Property OpzioniEleTraveWinkler(ByVal ind As Integer) As OpzEleTraveWinkler
        Get
            ' Winkler beam rules are read from m_opc_etw by Opzioni in list order.
            Return m_opc_etw(ind)
        End Get
        Set(ByVal value As OpzEleTraveWinkler)
            m_opc_etw(ind) = value
        End Set
    End Property

    ''' <summary>Restituisce il numero di insiemi di Opzioni per la rappresentazione di EleTraveWinkler.</summary>
    Public ReadOnly Property NumeroOpzioniEleTraveWinkler() As Integer
        Get
            Return m_opc_etw.Count
        End Get
    End Property

#End Region

#Region " Metodi Pubblici "

    ''' <summary>
    ''' Appends at the end, so the new rule has the lowest priority: Opzioni returns the first match
    ''' in list order.
    ''' </summary>
    Public Sub AggiungiOpzNodo(ByVal o As OpzNodo)
        m_opc_nod.Add(o)
    End Sub

    ''' <summary>
    ''' Removing a rule shifts the later rules down by one. Their style names, which end with the
    ''' index, change with them, and the next draw rewrites the styles under the new names.
    ''' </summary>
    Public Sub EliminaOpzNodo(ByVal ind As Integer)
        m_opc_nod.RemoveAt(ind)
    End Sub

    ''' <summary>
    ''' With an empty list every node falls back to OpzioniNodoBase.
    ''' </summary>
    Public Sub SvuotaOpzNodo()
        m_opc_nod.Clear()
    End Sub

    ''' <summary>
    ''' Same priority rule as the node list; the rule serves both linear and non-linear springs.
    ''' </summary>
    Public Sub AggiungiOpzEleMolla(ByVal o As OpzEleMolla)
        m_opc_emo.Add(o)
    End Sub

    ''' <summary>
    ''' Later spring rules move down one index and take over the style names at that index.
    ''' </summary>
    Public Sub EliminaOpzEleMolla(ByVal ind As Integer)
        m_opc_emo.RemoveAt(ind)
    End Sub

    ''' <summary>
    ''' Clearing sends every spring to OpzioniEleMollaBase.
    ''' </summary>
    Public Sub SvuotaOpzEleMolla()
        m_opc_emo.Clear()
    End Sub

    ''' <summary>
    ''' Rod rules apply to both Fs2EleAsta and Fs2EleAstaNonLin, through the Fs2EleAstaBase
    ''' overload.
    ''' </summary>
    Public Sub AggiungiOpzEleAsta(ByVal o As OpzEleAsta)
        m_opc_eas.Add(o)
    End Sub

    Public Sub EliminaOpzEleAsta(ByVal ind As Integer)
        m_opc_eas.RemoveAt(ind)
    End Sub

    Public Sub SvuotaOpzEleAsta()
        m_opc_eas.Clear()
    End Sub

    ''' <summary>
    ''' Beam rules cover only Fs2EleTrave; Winkler beams read m_opc_etw.
    ''' </summary>
    Public Sub AggiungiOpzEleTrave(ByVal o As OpzEleTrave)
        m_opc_etr.Add(o)
    End Sub

    Public Sub EliminaOpzEleTrave(ByVal ind As Integer)
        m_opc_etr.RemoveAt(ind)
    End Sub

    Public Sub SvuotaOpzEleTrave()
        m_opc_etr.Clear()
    End Sub

    ''' <summary>Rappresenta il modello sul disegno.</summary>
    Public Sub Disegna(ByVal m As Fs2Modello, _
                       ByVal dis As ICadDisegno)

        ' Draws in a fixed order: node symbols, element symbols, loads on beams, nodal loads,
        ' deformed shape, stress diagrams, reactions. Each group is skipped by its own flag. In
        ' proportional mode the shared extremes are recomputed just before the diagrams, so they
        ' reflect the options current at this call.
        Dim i As Integer

        ' nodi
        If Not m_dis_nno Then
            ' m(i) is the model's default member; here it resolves to the Fs2Nodo overloads.
            For i = 0 To m.NumeroNodi - 1
                Disegna(m(i), _
                        dis)
            Next
        End If

        ' elementi
        If Not m_dis_nel Then
            ' Each collection dispatches by static type to a private overload. Springs go through
            ' Fs2EleMollaBase and rods through Fs2EleAstaBase, including the non-linear
            ' collections below.
            For i = 0 To m.NumeroEleMolla - 1
                Disegna(m.EleMolla(i), _
                        dis)
            Next
            ' Rod symbols are plain segments between the two nodes.
            For i = 0 To m.NumeroEleAsta - 1
                Disegna(m.EleAsta(i), _
                        dis)
            Next
            For i = 0 To m.NumeroEleTrave - 1
                Disegna(m.EleTrave(i), _
                        dis)
            Next
            For i = 0 To m.NumeroEleTraveWinkler - 1
                Disegna(m.EleTraveWinkler(i), _
                        dis)
            Next
            ' Non-linear springs share the spring overload; their label header reads MollaNonLin.
            For i = 0 To m.NumeroEleMollaNonLin - 1
                Disegna(m.EleMollaNonLin(i), _
                        dis)
            Next
            For i = 0 To m.NumeroEleAstaNonLin - 1
                Disegna(m.EleAstaNonLin(i), _
                        dis)
            Next
        End If

        ' azioni sugli elementi
        If Not m_dis_nce Then
            ' Distributed loads are drawn for beams and Winkler beams only.
            For i = 0 To m.NumeroEleTrave - 1
                DisegnaAzioni(m.EleTrave(i), _
                              dis)
            Next
            For i = 0 To m.NumeroEleTraveWinkler - 1
                DisegnaAzioni(m.EleTraveWinkler(i), _
                              dis)
            Next
        End If

        ' azioni nodali
        If Not m_dis_ncn Then
            ' Nodal loads come after the element loads, on the same nodes drawn first.
            For i = 0 To m.NumeroNodi - 1
                DisegnaAzioni(m(i), _
                              dis)
            Next
        End If

        ' deformata
        If Not m_dis_nde Then
            ' Nodes are drawn again as circles at their displaced positions. Springs take no part
            ' in the deformed shape.
            For i = 0 To m.NumeroNodi - 1
                DisegnaDeformata(m(i), _
                                 dis)
            Next
            For i = 0 To m.NumeroEleAsta - 1
                DisegnaDeformata(m.EleAsta(i), _
                                 dis)
            Next
            For i = 0 To m.NumeroEleTrave - 1
                DisegnaDeformata(m.EleTrave(i), _
                                 dis)
            Next
            For i = 0 To m.NumeroEleTraveWinkler - 1
                DisegnaDeformata(m.EleTraveWinkler(i), _
                                 dis)
            Next
            For i = 0 To m.NumeroEleAstaNonLin - 1
                DisegnaDeformata(m.EleAstaNonLin(i), _
                                 dis)
            Next
        End If

        ' sollecitazioni
        If Not m_dis_nso Then
            ' Must run before the loops below, because DisegnaSollecitazioni reads m_cal_* in
            ' proportional mode. Passing True keeps hidden diagrams out of the range.
            If m_dim_gso Then
                CalcolaSollecitazioniMinMax(m, _
                                            True)
            End If
            ' Rods get only an axial diagram; beams and Winkler beams get up to three each.
            For i = 0 To m.NumeroEleAsta - 1
                DisegnaSollecitazioni(m.EleAsta(i), _
                                      dis)
            Next
            For i = 0 To m.NumeroEleTrave - 1
                DisegnaSollecitazioni(m.EleTrave(i), _
                                      dis)
            Next
            For i = 0 To m.NumeroEleTraveWinkler - 1
                DisegnaSollecitazioni(m.EleTraveWinkler(i), _
                                      dis)
            Next
            For i = 0 To m.NumeroEleAstaNonLin - 1
                DisegnaSollecitazioni(m.EleAstaNonLin(i), _
                                      dis)
            Next
        End If

        ' reazioni vincolari
        If Not m_dis_nre Then
            ' Reactions come from nodes with constraints and from springs.
            For i = 0 To m.NumeroNodi - 1
                DisegnaReazioni(m(i), _
                                dis)
            Next
            ' Spring reactions are drawn at the spring's node.
            For i = 0 To m.NumeroEleMolla - 1
                DisegnaReazioni(m.EleMolla(i), _
                                dis)
            Next
            For i = 0 To m.NumeroEleMollaNonLin - 1
                DisegnaReazioni(m.EleMollaNonLin(i), _
                                dis)
            Next
        End If

    End Sub

#End Region

#Region " Private Metodi Principali "

    ''' <summary>
    ''' Returns through ByRef the first rule whose condition matches, together with its list index;
    ''' rules with a Nothing condition are skipped. With no match it returns ind -1 and the
    ''' fallback. Example: with rules [IdUguale 3, NomeContiene "P"], a node with Id 3 named "P1"
    ''' gives ind 0, and a node with Id 5 named "P2" gives ind 1.
    ''' </summary>
    Private Sub Opzioni(ByVal n As Fs2Nodo, _
                        ByRef opz As OpzNodo, _
                        ByRef ind As Integer)

        Dim i As Integer

        For i = 0 To m_opc_nod.Count - 1
            ' The IsNot Nothing test short-circuits, so Verifica is never called on a missing
            ' condition.
            If m_opc_nod(i).Condizione IsNot Nothing AndAlso _
               m_opc_nod(i).Condizione.Verifica(n) Then
                ' The caller turns ind into the style name suffix, so each rule gets its own CAD
                ' styles.
                ind = i
                opz = m_opc_nod(i)
                Exit Sub
            End If
        Next

        ' -1 tells the AttivaStile* routines to use the fallback options and the style name
        ' without a suffix.
        ind = -1
        opz = m_opp_nod

    End Sub

    ''' <summary>
    ''' The spring is passed to Verifica's element overload, so spring rules compare element Ids and
    ''' names.
    ''' </summary>
    Private Sub Opzioni(ByVal n As Fs2EleMollaBase, _
                        ByRef opz As OpzEleMolla, _
                        ByRef ind As Integer)

        Dim i As Integer

        For i = 0 To m_opc_emo.Count - 1
            If m_opc_emo(i).Condizione IsNot Nothing AndAlso _
               m_opc_emo(i).Condizione.Verifica(n) Then
                ind = i
                opz = m_opc_emo(i)
                Exit Sub
            End If
        Next

        ind = -1
        opz = m_opp_emo

    End Sub

    ''' <summary>
    ''' Serves both rod kinds, so one rule list covers linear and non-linear rods.
    ''' </summary>
    Private Sub Opzioni(ByVal n As Fs2EleAstaBase, _
                        ByRef opz As OpzEleAsta, _
                        ByRef ind As Integer)

        Dim i As Integer

        For i = 0 To m_opc_eas.Count - 1
            If m_opc_eas(i).Condizione IsNot Nothing AndAlso _
               m_opc_eas(i).Condizione.Verifica(n) Then
                ind = i
                opz = m_opc_eas(i)
                Exit Sub
            End If
        Next

        ind = -1
        opz = m_opp_eas
    End Sub

    ''' <summary>
    ''' Beam lookup, the same first-match scheme over m_opc_etr.
    ''' </summary>
    Private Sub Opzioni(ByVal n As Fs2EleTrave, _
                        ByRef opz As OpzEleTrave, _
                        ByRef ind As Integer)

        Dim i As Integer

        For i = 0 To m_opc_etr.Count - 1
            If m_opc_etr(i).Condizione IsNot Nothing AndAlso _
               m_opc_etr(i).Condizione.Verifica(n) Then
                ind = i
                opz = m_opc_etr(i)
                Exit Sub
            End If
        Next

        ind = -1
        opz = m_opp_etr

    End Sub

    ''' <summary>
    ''' Winkler lookup over m_opc_etw; with an empty list the result is always the fallback with ind
    ''' -1.
    ''' </summary>
    Private Sub Opzioni(ByVal n As Fs2EleTraveWinkler, _
                        ByRef opz As OpzEleTraveWinkler, _
                        ByRef ind As Integer)

        Dim i As Integer

        For i = 0 To m_opc_etw.Count - 1
            If m_opc_etw(i).Condizione IsNot Nothing AndAlso _
               m_opc_etw(i).Condizione.Verifica(n) Then
                ind = i
                opz = m_opc_etw(i)
                Exit Sub
            End If
        Next

        ind = -1
        opz = m_opp_etw

    End Sub

#End Region

#Region " Private Metodi Ausiliari su Stili "

    ''' <summary>
    ''' Writes node options into a line style. The colour goes into the solid fill (Riempimento)
    ''' because that property carries the colour here.
    ''' </summary>
    Private Sub ImpostaStileTrattoNodo(ByVal o As OpzNodo, _
                                       ByVal sttra As CadStileTratto)

        ' Sizes are interpreted with DimensioniStile.Modello, the same setting used by every style
        ' this class writes.
        sttra.DimensioniStile = Cad.DimensioniStile.Modello

        sttra.Tratto.Spessore = o.TrattoSpessore
        sttra.UsaRiempimento = True
        ' Solid fill, so the line colour is exactly TrattoColore.
        sttra.Riempimento.Tipo = CadDatiTinta.TipoRetino.Solido
        sttra.Riempimento.Colore = o.TrattoColore

    End Sub

    ''' <summary>
    ''' Solid hatch in the node's RetinoColore, used for symbols of nodes with fixed rotation.
    ''' </summary>
    Private Sub ImpostaStileRetinoNodo(ByVal o As OpzNodo, _
                                       ByVal stret As CadStileRetino)

        stret.DimensioniStile = Cad.DimensioniStile.Modello

        stret.UsaRiempimento = True
        stret.Riempimento.Tipo = CadDatiTinta.TipoRetino.Solido
        stret.Riempimento.Colore = o.RetinoColore

    End Sub

    ''' <summary>
    ''' Text style: the fixed font at TestoAltezza, solid text colour, a border 1% of the height
    ''' thick (0.04 for height 4), and a solid background in TestoColoreSfondo.
    ''' </summary>
    Private Sub ImpostaStileTestoNodo(ByVal o As OpzNodo, _
                                      ByVal sttes As CadStileTesto)

        sttes.DimensioniStile = Cad.DimensioniStile.Modello

        sttes.Testo.Altezza = o.TestoAltezza
        sttes.Testo.NomeFont = "Arial"

        sttes.UsaRiempimentoTesto = True
        sttes.RiempimentoTesto.Tipo = CadDatiTinta.TipoRetino.Solido
        sttes.RiempimentoTesto.Colore = o.TestoColore

        ' The border thickness follows the text height, so larger labels get proportionally
        ' thicker borders.
        sttes.TrattoBordo.Spessore = o.TestoAltezza * 0.01F
        sttes.UsaBordo = True
        sttes.RiempimentoBordo.Tipo = CadDatiTinta.TipoRetino.Solido
        sttes.RiempimentoBordo.Colore = o.TestoColoreBordo

        sttes.UsaSfondo = True
        sttes.RiempimentoSfondo.Tipo = CadDatiTinta.TipoRetino.Solido
        sttes.RiempimentoSfondo.Colore = o.TestoColoreSfondo

    End Sub

    ''' <summary>
    ''' Takes OpzElemento so that all element option subclasses share it.
    ''' </summary>
    Private Sub ImpostaStileTrattoEle(ByVal o As OpzElemento, _
                                      ByVal sttra As CadStileTratto)

        sttra.DimensioniStile = Cad.DimensioniStile.Modello

        sttra.Tratto.Spessore = o.TrattoSpessoreBase
        sttra.UsaRiempimento = True
        sttra.Riempimento.Tipo = CadDatiTinta.TipoRetino.Solido
        sttra.Riempimento.Colore = o.TrattoColoreBase

    End Sub

    ''' <summary>
    ''' Only spring options carry a hatch colour, hence the narrower parameter type.
    ''' </summary>
    Private Sub ImpostaStileRetinoEle(ByVal o As OpzEleMolla, _
                                      ByVal stret As CadStileRetino)

        stret.DimensioniStile = Cad.DimensioniStile.Modello

        stret.UsaRiempimento = True
        stret.Riempimento.Tipo = CadDatiTinta.TipoRetino.Solido
        stret.Riempimento.Colore = o.RetinoColore

    End Sub

    ''' <summary>
    ''' Same layout as the node text style, read from the element's *Base properties.
    ''' </summary>
    Private Sub ImpostaStileTestoEle(ByVal o As OpzElemento, _
                                     ByVal sttes As CadStileTesto)

        sttes.DimensioniStile = Cad.DimensioniStile.Modello

        sttes.Testo.Altezza = o.TestoAltezzaBase
        sttes.Testo.NomeFont = "Arial"

        sttes.UsaRiempimentoTesto = True
        sttes.RiempimentoTesto.Tipo = CadDatiTinta.TipoRetino.Solido
        sttes.RiempimentoTesto.Colore = o.TestoColoreBase

        sttes.TrattoBordo.Spessore = o.TestoAltezzaBase * 0.01F
        sttes.UsaBordo = True
        sttes.RiempimentoBordo.Tipo = CadDatiTinta.TipoRetino.Solido
        sttes.RiempimentoBordo.Colore = o.TestoColoreBordoBase

        sttes.UsaSfondo = True
        sttes.RiempimentoSfondo.Tipo = CadDatiTinta.TipoRetino.Solido
        sttes.RiempimentoSfondo.Colore = o.TestoColoreSfondoBase

    End Sub

#End Region

#Region " Private Metodi Ausiliari su Stili di Default "

    ''' <summary>
    ''' The force line style comes from class-level fields, so every force has the same colour and
    ''' thickness.
    ''' </summary>
    Private Sub ImpostaStileTrattoAzioniForze(ByVal sttra As CadStileTratto)

        sttra.DimensioniStile = Cad.DimensioniStile.Modello

        sttra.Tratto.Spessore = m_car_trs
        sttra.UsaRiempimento = True
        sttra.Riempimento.Tipo = CadDatiTinta.TipoRetino.Solido
        sttra.Riempimento.Colore = m_car_cof

    End Sub

    ''' <summary>
    ''' Couple lines are red by default, in the same thickness as forces.
    ''' </summary>
    Private Sub ImpostaStileTrattoAzioniCoppie(ByVal sttra As CadStileTratto)

        sttra.DimensioniStile = Cad.DimensioniStile.Modello

        sttra.Tratto.Spessore = m_car_trs
        sttra.UsaRiempimento = True
        sttra.Riempimento.Tipo = CadDatiTinta.TipoRetino.Solido
        sttra.Riempimento.Colore = m_car_coc

    End Sub

    ''' <summary>
    ''' Solid hatch for couple symbols in the couple colour.
    ''' </summary>
    Private Sub ImpostaStileRetinoAzioniCoppie(ByVal stret As CadStileRetino)

        stret.DimensioniStile = Cad.DimensioniStile.Modello

        stret.UsaRiempimento = True
        stret.Riempimento.Tipo = CadDatiTinta.TipoRetino.Solido
        stret.Riempimento.Colore = m_car_coc

    End Sub

    ''' <summary>
    ''' Line style for the outline of distributed-load bands.
    ''' </summary>
    Private Sub ImpostaStileTrattoAzioniDistribuiti(ByVal sttra As CadStileTratto)

        sttra.DimensioniStile = Cad.DimensioniStile.Modello

        sttra.Tratto.Spessore = m_car_trs
        sttra.UsaRiempimento = True
        sttra.Riempimento.Tipo = CadDatiTinta.TipoRetino.Solido
        sttra.Riempimento.Colore = m_car_cod

    End Sub

    ''' <summary>
    ''' A linear gradient at angle 0, from the distributed-load colour to white, fills the load
    ''' bands.
    ''' </summary>
    Private Sub ImpostaStileRetinoAzioniDistribuiti(ByVal stret As CadStileRetino)

        stret.DimensioniStile = Cad.DimensioniStile.Modello

        stret.UsaRiempimento = True
        stret.Riempimento.Tipo = CadDatiTinta.TipoRetino.GradualeLineare
        stret.Riempimento.GradLinAngolo = 0
        stret.Riempimento.GradLinColore0 = m_car_cod
        stret.Riempimento.GradLinColore1 = Color.White

    End Sub

    ''' <summary>
    ''' Text style for action labels, used by the couple symbols.
    ''' </summary>
    Private Sub ImpostaStileTestoAzioni(ByVal sttes As CadStileTesto)

        sttes.DimensioniStile = Cad.DimensioniStile.Modello

        sttes.Testo.Altezza = m_car_tal
        sttes.Testo.NomeFont = "Arial"

        sttes.UsaRiempimentoTesto = True
        sttes.RiempimentoTesto.Tipo = CadDatiTinta.TipoRetino.Solido
        sttes.RiempimentoTesto.Colore = m_car_tct

        sttes.TrattoBordo.Spessore = m_car_tal * 0.01F
        sttes.UsaBordo = True
        sttes.RiempimentoBordo.Tipo = CadDatiTinta.TipoRetino.Solido
        sttes.RiempimentoBordo.Colore = m_car_tcb

        sttes.UsaSfondo = True
        sttes.RiempimentoSfondo.Tipo = CadDatiTinta.TipoRetino.Solido
        sttes.RiempimentoSfondo.Colore = m_car_tcs

    End Sub

    ''' <summary>
    ''' Force arrows: arrowhead 0.5 and text gap 0.05 times the text height (2.5 and 0.25 for height
    ''' 5), 2 decimals, module scale 1.
    ''' </summary>
    Private Sub ImpostaStileVettoreAzioniForze(ByVal stvet As CadStileVettore)

        stvet.DimensioniStile = Cad.DimensioniStile.Modello

        stvet.Asta.Spessore = m_car_trs
        stvet.UsaRiempimentoAsta = True
        stvet.RiempimentoAsta.Tipo = CadDatiTinta.TipoRetino.Solido
        stvet.RiempimentoAsta.Colore = m_car_cof

        ' Arrowhead and label spacing scale with the action text height, not with the arrow
        ' length.
        stvet.DimensioniPuntaFreccia = 0.5F * m_car_tal
        stvet.DistanzaTestoLinea = 0.05F * m_car_tal
        stvet.NumeroDecimali = 2
        stvet.ScalaAstaDaModulo = 1
        stvet.UsaLunghezzaMinAsta = True
        ' Minimum and maximum shaft length are both set to m_dim_cco, the same value (20 by
        ' default).
        stvet.LunghezzaMinAsta = CSng(m_dim_cco)
        stvet.UsaLunghezzaMaxAsta = True
        stvet.LunghezzaMaxAsta = CSng(m_dim_cco)

        ' The remaining settings configure the vector's own text: the fixed font, colour, border
        ' and background, all from the action text fields.
        stvet.AdattaTesto = True
        stvet.Testo.Altezza = m_car_tal
        stvet.Testo.NomeFont = "Arial"

        stvet.UsaRiempimentoTesto = True
        stvet.RiempimentoTesto.Tipo = CadDatiTinta.TipoRetino.Solido
        stvet.RiempimentoTesto.Colore = m_car_tct

        stvet.TrattoBordoTesto.Spessore = m_car_tal * 0.01F
        stvet.UsaBordoTesto = True
        stvet.RiempimentoBordoTesto.Tipo = CadDatiTinta.TipoRetino.Solido
        stvet.RiempimentoBordoTesto.Colore = m_car_tcb

        stvet.UsaSfondoTesto = True
        stvet.RiempimentoSfondoTesto.Tipo = CadDatiTinta.TipoRetino.Solido
        stvet.RiempimentoSfondoTesto.Colore = m_car_tcs

    End Sub

    ''' <summary>
    ''' Same as the force vectors, but in colour m_car_cod and with length limits from m_dim_cdi.
    ''' </summary>
    Private Sub ImpostaStileVettoreAzioniDistribuiti(ByVal stvet As CadStileVettore)

        stvet.DimensioniStile = Cad.DimensioniStile.Modello

        stvet.Asta.Spessore = m_car_trs
        stvet.UsaRiempimentoAsta = True
        stvet.RiempimentoAsta.Tipo = CadDatiTinta.TipoRetino.Solido
        stvet.RiempimentoAsta.Colore = m_car_cod

        stvet.DimensioniPuntaFreccia = 0.5F * m_car_tal
        stvet.DistanzaTestoLinea = 0.05F * m_car_tal
        stvet.NumeroDecimali = 2
        stvet.ScalaAstaDaModulo = 1
        stvet.UsaLunghezzaMinAsta = True
        ' Both shaft limits equal m_dim_cdi, the height of the load band.
        stvet.LunghezzaMinAsta = CSng(m_dim_cdi)
        stvet.UsaLunghezzaMaxAsta = True
        stvet.LunghezzaMaxAsta = CSng(m_dim_cdi)

        stvet.AdattaTesto = True
        stvet.Testo.Altezza = m_car_tal
        stvet.Testo.NomeFont = "Arial"

        stvet.UsaRiempimentoTesto = True
        stvet.RiempimentoTesto.Tipo = CadDatiTinta.TipoRetino.Solido
        stvet.RiempimentoTesto.Colore = m_car_tct

        stvet.TrattoBordoTesto.Spessore = m_car_tal * 0.01F
        stvet.UsaBordoTesto = True
        stvet.RiempimentoBordoTesto.Tipo = CadDatiTinta.TipoRetino.Solido
        stvet.RiempimentoBordoTesto.Colore = m_car_tcb

        stvet.UsaSfondoTesto = True
        stvet.RiempimentoSfondoTesto.Tipo = CadDatiTinta.TipoRetino.Solido
        stvet.RiempimentoSfondoTesto.Colore = m_car_tcs

    End Sub

    ''' <summary>
    ''' Frame style for the band drawn behind each diagram.
    ''' </summary>
    Private Sub ImpostaStileTrattoSollecitazioni(ByVal sttra As CadStileTratto)

        sttra.DimensioniStile = Cad.DimensioniStile.Modello

        sttra.Tratto.Spessore = m_sol_trs
        sttra.UsaRiempimento = True
        sttra.Riempimento.Tipo = CadDatiTinta.TipoRetino.Solido
        sttra.Riempimento.Colore = m_sol_lbe

    End Sub

    ''' <summary>
    ''' Solid band background in m_sol_sfe.
    ''' </summary>
    Private Sub ImpostaStileRetinoSollecitazioni(ByVal stret As CadStileRetino)

        stret.DimensioniStile = Cad.DimensioniStile.Modello

        stret.UsaRiempimento = True
        stret.Riempimento.Tipo = CadDatiTinta.TipoRetino.Solido
        stret.Riempimento.Colore = m_sol_sfe

    End Sub

    ''' <summary>
    ''' Outline colour of the axial-force diagram.
    ''' </summary>
    Private Sub ImpostaStileTrattoSollecitazioniN(ByVal sttra As CadStileTratto)

        sttra.DimensioniStile = Cad.DimensioniStile.Modello

        sttra.Tratto.Spessore = m_sol_trs
        sttra.UsaRiempimento = True
        sttra.Riempimento.Tipo = CadDatiTinta.TipoRetino.Solido
        sttra.Riempimento.Colore = m_sol_con

    End Sub

    ''' <summary>
    ''' The N diagram is filled with a gradient from the N colour to white, like the other diagrams.
    ''' </summary>
    Private Sub ImpostaStileRetinoSollecitazioniN(ByVal stret As CadStileRetino)

        stret.DimensioniStile = Cad.DimensioniStile.Modello

        stret.UsaRiempimento = True
        stret.Riempimento.Tipo = CadDatiTinta.TipoRetino.GradualeLineare
        stret.Riempimento.GradLinAngolo = 0
        stret.Riempimento.GradLinColore0 = m_sol_con
        stret.Riempimento.GradLinColore1 = Color.White

    End Sub

    ''' <summary>
    ''' Outline colour of the shear diagram.
    ''' </summary>
    Private Sub ImpostaStileTrattoSollecitazioniT(ByVal sttra As CadStileTratto)

        sttra.DimensioniStile = Cad.DimensioniStile.Modello

        sttra.Tratto.Spessore = m_sol_trs
        sttra.UsaRiempimento = True
        sttra.Riempimento.Tipo = CadDatiTinta.TipoRetino.Solido
        sttra.Riempimento.Colore = m_sol_cot

    End Sub

    Private Sub ImpostaStileRetinoSollecitazioniT(ByVal stret As CadStileRetino)

        stret.DimensioniStile = Cad.DimensioniStile.Modello

        stret.UsaRiempimento = True
        stret.Riempimento.Tipo = CadDatiTinta.TipoRetino.GradualeLineare
        stret.Riempimento.GradLinAngolo = 0
        stret.Riempimento.GradLinColore0 = m_sol_cot
        stret.Riempimento.GradLinColore1 = Color.White

    End Sub

    ''' <summary>
    ''' Outline colour of the moment diagram.
    ''' </summary>
    Private Sub ImpostaStileTrattoSollecitazioniM(ByVal sttra As CadStileTratto)

        sttra.DimensioniStile = Cad.DimensioniStile.Modello

        sttra.Tratto.Spessore = m_sol_trs
        sttra.UsaRiempimento = True
        sttra.Riempimento.Tipo = CadDatiTinta.TipoRetino.Solido
        sttra.Riempimento.Colore = m_sol_com

    End Sub

    Private Sub ImpostaStileRetinoSollecitazioniM(ByVal stret As CadStileRetino)

        stret.DimensioniStile = Cad.DimensioniStile.Modello

        stret.UsaRiempimento = True
        stret.Riempimento.Tipo = CadDatiTinta.TipoRetino.GradualeLineare
        stret.Riempimento.GradLinAngolo = 0
        stret.Riempimento.GradLinColore0 = m_sol_com
        stret.Riempimento.GradLinColore1 = Color.White

    End Sub

    ''' <summary>
    ''' Line style for the deformed shape, including the displaced node circles.
    ''' </summary>
    Private Sub ImpostaStileTrattoSollecitazioniDefo(ByVal sttra As CadStileTratto)

        sttra.DimensioniStile = Cad.DimensioniStile.Modello

        sttra.Tratto.Spessore = m_sol_trs
        sttra.UsaRiempimento = True
        sttra.Riempimento.Tipo = CadDatiTinta.TipoRetino.Solido
        sttra.Riempimento.Colore = m_sol_def

    End Sub

    ''' <summary>
    ''' Text style for diagram end labels: height m_sol_tal, border 1% of it.
    ''' </summary>
    Private Sub ImpostaStileTestoSollecitazioni(ByVal sttes As CadStileTesto)

        sttes.DimensioniStile = Cad.DimensioniStile.Modello

        sttes.Testo.Altezza = m_sol_tal
        sttes.Testo.NomeFont = "Arial"

        sttes.UsaRiempimentoTesto = True
        sttes.RiempimentoTesto.Tipo = CadDatiTinta.TipoRetino.Solido
        sttes.RiempimentoTesto.Colore = m_sol_tct

        sttes.TrattoBordo.Spessore = m_sol_tal * 0.01F
        sttes.UsaBordo = True
        sttes.RiempimentoBordo.Tipo = CadDatiTinta.TipoRetino.Solido
        sttes.RiempimentoBordo.Colore = m_sol_tcb

        sttes.UsaSfondo = True
        sttes.RiempimentoSfondo.Tipo = CadDatiTinta.TipoRetino.Solido
        sttes.RiempimentoSfondo.Colore = m_sol_tcs

    End Sub

    ''' <summary>
    ''' Line style for reaction force outlines.
    ''' </summary>
    Private Sub ImpostaStileTrattoReazioniForze(ByVal sttra As CadStileTratto)

        sttra.DimensioniStile = Cad.DimensioniStile.Modello

        sttra.Tratto.Spessore = m_rev_trs
        sttra.UsaRiempimento = True
        sttra.Riempimento.Tipo = CadDatiTinta.TipoRetino.Solido
        sttra.Riempimento.Colore = m_rev_cof

    End Sub

    Private Sub ImpostaStileTrattoReazioniCoppie(ByVal sttra As CadStileTratto)

        sttra.DimensioniStile = Cad.DimensioniStile.Modello

        sttra.Tratto.Spessore = m_rev_trs
        sttra.UsaRiempimento = True
        sttra.Riempimento.Tipo = CadDatiTinta.TipoRetino.Solido
        sttra.Riempimento.Colore = m_rev_coc

    End Sub

    ''' <summary>
    ''' Solid hatch for reaction couple symbols.
    ''' </summary>
    Private Sub ImpostaStileRetinoReazioniCoppie(ByVal stret As CadStileRetino)

        stret.DimensioniStile = Cad.DimensioniStile.Modello

        stret.UsaRiempimento = True
        stret.Riempimento.Tipo = CadDatiTinta.TipoRetino.Solido
        stret.Riempimento.Colore = m_rev_coc

    End Sub

    ''' <summary>
    ''' Text style for reaction couple labels.
    ''' </summary>
    Private Sub ImpostaStileTestoReazioni(ByVal sttes As CadStileTesto)

        sttes.DimensioniStile = Cad.DimensioniStile.Modello

        sttes.Testo.Altezza = m_rev_tal
        sttes.Testo.NomeFont = "Arial"

        sttes.UsaRiempimentoTesto = True
        sttes.RiempimentoTesto.Tipo = CadDatiTinta.TipoRetino.Solido
        sttes.RiempimentoTesto.Colore = m_rev_tct

        sttes.TrattoBordo.Spessore = m_rev_tal * 0.01F
        sttes.UsaBordo = True
        sttes.RiempimentoBordo.Tipo = CadDatiTinta.TipoRetino.Solido
        sttes.RiempimentoBordo.Colore = m_rev_tcb

        sttes.UsaSfondo = True
        sttes.RiempimentoSfondo.Tipo = CadDatiTinta.TipoRetino.Solido
        sttes.RiempimentoSfondo.Colore = m_rev_tcs

    End Sub

    ''' <summary>
    ''' Reaction arrows use m_dim_cco for both length limits, so reactions and applied forces are
    ''' drawn at the same arrow length.
    ''' </summary>
    Private Sub ImpostaStileVettoreReazioniForze(ByVal stvet As CadStileVettore)

        stvet.DimensioniStile = Cad.DimensioniStile.Modello

        stvet.Asta.Spessore = m_rev_trs
        stvet.UsaRiempimentoAsta = True
        stvet.RiempimentoAsta.Tipo = CadDatiTinta.TipoRetino.Solido
        stvet.RiempimentoAsta.Colore = m_rev_cof

        stvet.DimensioniPuntaFreccia = 0.5F * m_rev_tal
        stvet.DistanzaTestoLinea = 0.05F * m_rev_tal
        stvet.NumeroDecimali = 2
        stvet.ScalaAstaDaModulo = 1
        stvet.UsaLunghezzaMinAsta = True
        ' Same fixed length as applied forces (20 by default).
        stvet.LunghezzaMinAsta = CSng(m_dim_cco)
        stvet.UsaLunghezzaMaxAsta = True
        stvet.LunghezzaMaxAsta = CSng(m_dim_cco)

        stvet.AdattaTesto = True
        stvet.Testo.Altezza = m_rev_tal
        stvet.Testo.NomeFont = "Arial"

        stvet.UsaRiempimentoTesto = True
        stvet.RiempimentoTesto.Tipo = CadDatiTinta.TipoRetino.Solido
        stvet.RiempimentoTesto.Colore = m_rev_tct

        stvet.TrattoBordoTesto.Spessore = m_rev_tal * 0.01F
        stvet.UsaBordoTesto = True
        stvet.RiempimentoBordoTesto.Tipo = CadDatiTinta.TipoRetino.Solido
        stvet.RiempimentoBordoTesto.Colore = m_rev_tcb

        stvet.UsaSfondoTesto = True
        stvet.RiempimentoSfondoTesto.Tipo = CadDatiTinta.TipoRetino.Solido
        stvet.RiempimentoSfondoTesto.Colore = m_rev_tcs

    End Sub

#End Region

#Region " Private Metodi Ausiliari - attivazione stili "

    ''' <summary>
    ''' Picks options and style name from ind: -1 gives the fallback and "Fs2OpzNodo", while i ≥ 0
    ''' gives rule i and "Fs2OpzNodo" followed by i (for example "Fs2OpzNodo2"). It finds the style
    ''' by name or creates it, then always rewrites it from the options, so edits made since the
    ''' last draw take effect.
    ''' </summary>
    Private Sub AttivaStileTrattoNodo(ByVal ind As Integer, _
                                      ByVal dis As ICadDisegno)

        Dim nom As String

        Dim o As OpzNodo = m_opp_nod
        nom = "Fs2OpzNodo"
        ' An index of 0 or more must be valid in m_opc_nod; Opzioni supplies such an index or -1.
        If ind >= 0 Then
            o = m_opc_nod(ind)
            nom = String.Format("Fs2OpzNodo{0}", _
                                ind)
        End If

        ' The lookup returns Nothing when the drawing has no line style of that name yet. Only a
        ' style that was found is activated explicitly here; a new one comes from
        ' AggiungiStileTratto with True as its last argument.
        Dim sty As CadStileTratto = dis.Stili.StileTratto(nom)
        If sty Is Nothing Then
            sty = dis.Stili.AggiungiStileTratto(nom, _
                                                1, _
                                                True)
        Else
            ' Activated by its index in the drawing's style table.
            dis.Stili.AttivaStileTratto(sty.Indice)
        End If

        ' Runs on both branches, after activation, so the active style carries the current options
        ' before any geometry is added.
        ImpostaStileTrattoNodo(o, _
                               sty)

    End Sub

    ''' <summary>
    ''' Hatch styles are looked up with StileRetino, separately from line styles, so they can share
    ''' the name "Fs2OpzNodo".
    ''' </summary>
    Private Sub AttivaStileRetinoNodo(ByVal ind As Integer, _
                                      ByVal dis As ICadDisegno)

        Dim nom As String

        Dim o As OpzNodo = m_opp_nod
        nom = "Fs2OpzNodo"
        If ind >= 0 Then
            o = m_opc_nod(ind)
            nom = String.Format("Fs2OpzNodo{0}", _
                                ind)
        End If

        ' The creation call takes only the name and the flag, unlike line and text styles.
        Dim sty As CadStileRetino = dis.Stili.StileRetino(nom)
        If sty Is Nothing Then
            sty = dis.Stili.AggiungiStileRetino(nom, _
                                                True)
        Else
            dis.Stili.AttivaStileRetino(sty.Indice)
        End If

        ImpostaStileRetinoNodo(o, _
                               sty)

    End Sub

    ''' <summary>
    ''' Text style for the node label, looked up by the same name scheme.
    ''' </summary>
    Private Sub AttivaStileTestoNodo(ByVal ind As Integer, _
                                     ByVal dis As ICadDisegno)

        Dim nom As String

        Dim o As OpzNodo = m_opp_nod
        nom = "Fs2OpzNodo"
        If ind >= 0 Then
            o = m_opc_nod(ind)
            nom = String.Format("Fs2OpzNodo{0}", _
                                ind)
        End If

        Dim sty As CadStileTesto = dis.Stili.StileTesto(nom)
        If sty Is Nothing Then
            sty = dis.Stili.AggiungiStileTesto(nom, _
                                               1, _
                                               "Arial", _
                                               True)
        Else
            dis.Stili.AttivaStileTesto(sty.Indice)
        End If

        ImpostaStileTestoNodo(o, _
                              sty)

    End Sub

    ''' <summary>
    ''' The spring line style is named "Fs2EleMolla", with the index appended for rules.
    ''' </summary>
    Private Sub AttivaStileTrattoEleMolla(ByVal ind As Integer, _
                                          ByVal dis As ICadDisegno)

        Dim nom As String

        Dim o As OpzEleMolla = m_opp_emo
        ' The spring hatch and text styles below use the "Fs2OpzEleMolla" prefix.
        nom = "Fs2EleMolla"
        If ind >= 0 Then
            o = m_opc_emo(ind)
            nom = String.Format("Fs2EleMolla{0}", _
                                ind)
        End If

        Dim sty As CadStileTratto = dis.Stili.StileTratto(nom)
        If sty Is Nothing Then
            sty = dis.Stili.AggiungiStileTratto(nom, _
                                                1, _
                                                True)
        Else
            dis.Stili.AttivaStileTratto(sty.Indice)
        End If

        ImpostaStileTrattoEle(o, _
                              sty)

    End Sub

    ''' <summary>
    ''' Hatch for spring supports with fixed rotation, under the "Fs2OpzEleMolla" name.
    ''' </summary>
    Private Sub AttivaStileRetinoEleMolla(ByVal ind As Integer, _
                                          ByVal dis As ICadDisegno)

        Dim nom As String

        Dim o As OpzEleMolla = m_opp_emo
        ' Rule styles append the index, as in "Fs2OpzEleMolla0".
        nom = "Fs2OpzEleMolla"
        If ind >= 0 Then
            o = m_opc_emo(ind)
            nom = String.Format("Fs2OpzEleMolla{0}", _
                                               ind)
        End If

        Dim sty As CadStileRetino = dis.Stili.StileRetino(nom)
        If sty Is Nothing Then
            sty = dis.Stili.AggiungiStileRetino(nom, _
                                                True)
        Else
            dis.Stili.AttivaStileRetino(sty.Indice)
        End If

        ImpostaStileRetinoEle(o, _
                              sty)

    End Sub

    ''' <summary>
    ''' Spring label text style.
    ''' </summary>
    Private Sub AttivaStileTestoEleMolla(ByVal ind As Integer, _
                                         ByVal dis As ICadDisegno)

        Dim nom As String

        Dim o As OpzEleMolla = m_opp_emo
        nom = "Fs2OpzEleMolla"
        If ind >= 0 Then
            o = m_opc_emo(ind)
            nom = String.Format("Fs2OpzEleMolla{0}", _
                                       ind)
        End If

        Dim sty As CadStileTesto = dis.Stili.StileTesto(nom)
        If sty Is Nothing Then
            sty = dis.Stili.AggiungiStileTesto(nom, _
                                               1, _
                                               "Arial", _
                                               True)
        Else
            dis.Stili.AttivaStileTesto(sty.Indice)
        End If

        ImpostaStileTestoEle(o, _
                             sty)

    End Sub

    ''' <summary>
    ''' The rod line style is named "Fs2EleAsta"; the rod text style uses "Fs2OpzEleAsta".
    ''' </summary>
    Private Sub AttivaStileTrattoEleAsta(ByVal ind As Integer, _
                                         ByVal dis As ICadDisegno)

        Dim nom As String

        Dim o As OpzEleAsta = m_opp_eas
        nom = "Fs2EleAsta"
        If ind >= 0 Then
            o = m_opc_eas(ind)
            nom = String.Format("Fs2EleAsta{0}", _
                                ind)
        End If

        Dim sty As CadStileTratto = dis.Stili.StileTratto(nom)
        If sty Is Nothing Then
            sty = dis.Stili.AggiungiStileTratto(nom, _
                                                1, _
                                                True)
        Else
            dis.Stili.AttivaStileTratto(sty.Indice)
        End If

        ImpostaStileTrattoEle(o, _
                              sty)

    End Sub

    ''' <summary>
    ''' Rod label text style, with the rod's *Base text settings.
    ''' </summary>
    Private Sub AttivaStileTestoEleAsta(ByVal ind As Integer, _
                                        ByVal dis As ICadDisegno)

        Dim nom As String

        Dim o As OpzEleAsta = m_opp_eas
        nom = "Fs2OpzEleAsta"
        If ind >= 0 Then
            o = m_opc_eas(ind)
            nom = String.Format("Fs2OpzEleAsta{0}", _
                                ind)
        End If

        Dim sty As CadStileTesto = dis.Stili.StileTesto(nom)
        If sty Is Nothing Then
            sty = dis.Stili.AggiungiStileTesto(nom, _
                                               1, _
                                               "Arial", _
                                               True)
        Else
            dis.Stili.AttivaStileTesto(sty.Indice)
        End If

        ImpostaStileTestoEle(o, _
                             sty)

    End Sub

    ''' <summary>
    ''' Beam line style, "Fs2EleTrave" plus the index for rules.
    ''' </summary>
    Private Sub AttivaStileTrattoEleTrave(ByVal ind As Integer, _
                                          ByVal dis As ICadDisegno)

        Dim nom As String

        Dim o As OpzEleTrave = m_opp_etr
        nom = "Fs2EleTrave"
        If ind >= 0 Then
            o = m_opc_etr(ind)
            nom = String.Format("Fs2EleTrave{0}", _
                                ind)
        End If

        Dim sty As CadStileTratto = dis.Stili.StileTratto(nom)
        If sty Is Nothing Then
            sty = dis.Stili.AggiungiStileTratto(nom, _
                                                1, _
                                                True)
        Else
            dis.Stili.AttivaStileTratto(sty.Indice)
        End If

        ImpostaStileTrattoEle(o, _
                              sty)

    End Sub

    ''' <summary>
    ''' Beam label text style, "Fs2OpzEleTrave" plus the index.
    ''' </summary>
    Private Sub AttivaStileTestoEleTrave(ByVal ind As Integer, _
                                         ByVal dis As ICadDisegno)

        Dim nom As String

        Dim o As OpzEleTrave = m_opp_etr
        nom = "Fs2OpzEleTrave"
        If ind >= 0 Then
            o = m_opc_etr(ind)
            nom = String.Format("Fs2OpzEleTrave{0}", _
                                ind)
        End If

        Dim sty As CadStileTesto = dis.Stili.StileTesto(nom)
        If sty Is Nothing Then
            sty = dis.Stili.AggiungiStileTesto(nom, _
                                               1, _
                                               "Arial", _
                                               True)
        Else
            dis.Stili.AttivaStileTesto(sty.Indice)
        End If

        ImpostaStileTestoEle(o, _
                             sty)

    End Sub

    ''' <summary>
    ''' Winkler beam line style, under its own name prefix.
    ''' </summary>
    Private Sub AttivaStileTrattoEleTraveWinkler(ByVal ind As Integer, _
                                                 ByVal dis As ICadDisegno)

        Dim nom As String

        Dim o As OpzEleTraveWinkler = m_opp_etw
        nom = "Fs2EleTraveWinkler"
        If ind >= 0 Then
            o = m_opc_etw(ind)
            nom = String.Format("Fs2EleTraveWinkler{0}", _
                                ind)
        End If

        Dim sty As CadStileTratto = dis.Stili.StileTratto(nom)
        If sty Is Nothing Then
            sty = dis.Stili.AggiungiStileTratto(nom, _
                                                1, _
                                                True)
        Else
            dis.Stili.AttivaStileTratto(sty.Indice)
        End If

        ImpostaStileTrattoEle(o, _
                              sty)

    End Sub

    ''' <summary>
    ''' Winkler beam label text style.
    ''' </summary>
    Private Sub AttivaStileTestoEleTraveWinkler(ByVal ind As Integer, _
                                                ByVal dis As ICadDisegno)

        Dim nom As String

        Dim o As OpzEleTraveWinkler = m_opp_etw
        nom = "Fs2OpzEleTraveWinkler"
        If ind >= 0 Then
            o = m_opc_etw(ind)
            nom = String.Format("Fs2OpzEleTraveWinkler{0}", _
                                ind)
        End If

        Dim sty As CadStileTesto = dis.Stili.StileTesto(nom)
        If sty Is Nothing Then
            sty = dis.Stili.AggiungiStileTesto(nom, _
                                               1, _
                                               "Arial", _
                                               True)
        Else
            dis.Stili.AttivaStileTesto(sty.Indice)
        End If

        ImpostaStileTestoEle(o, _
                             sty)

    End Sub

    ''' <summary>
    ''' Action styles use one fixed name per kind, since their settings do not depend on the item.
    ''' </summary>
    Private Sub AttivaStileTrattoAzioniForze(ByVal dis As ICadDisegno)

        ' Line, hatch, vector and text styles for the same kind can share a name because each kind
        ' is looked up with its own method.
        Dim sty As CadStileTratto = dis.Stili.StileTratto("Fs2AzioniForze")
        If sty Is Nothing Then
            sty = dis.Stili.AggiungiStileTratto("Fs2AzioniForze", _
                                                1, _
                                                True)
        Else
            dis.Stili.AttivaStileTratto(sty.Indice)
        End If

        ImpostaStileTrattoAzioniForze(sty)

    End Sub

    ''' <summary>
    ''' Must be active when DisegnaCoppia reads StileTrattoAttivo.
    ''' </summary>
    Private Sub AttivaStileTrattoAzioniCoppie(ByVal dis As ICadDisegno)

        Dim sty As CadStileTratto = dis.Stili.StileTratto("Fs2AzioniCoppie")
        If sty Is Nothing Then
            sty = dis.Stili.AggiungiStileTratto("Fs2AzioniCoppie", _
                                                1, _
                                                True)
        Else
            dis.Stili.AttivaStileTratto(sty.Indice)
        End If

        ImpostaStileTrattoAzioniCoppie(sty)

    End Sub

    ''' <summary>
    ''' Outline of the distributed-load bands.
    ''' </summary>
    Private Sub AttivaStileTrattoAzioniDistribuiti(ByVal dis As ICadDisegno)

        Dim sty As CadStileTratto = dis.Stili.StileTratto("Fs2AzioniDistribuiti")
        If sty Is Nothing Then
            sty = dis.Stili.AggiungiStileTratto("Fs2AzioniDistribuiti", _
                                                1, _
                                                True)
        Else
            dis.Stili.AttivaStileTratto(sty.Indice)
        End If

        ImpostaStileTrattoAzioniDistribuiti(sty)

    End Sub

    ''' <summary>
    ''' Must be active when DisegnaCoppia reads StileRetinoAttivo.
    ''' </summary>
    Private Sub AttivaStileRetinoAzioniCoppie(ByVal dis As ICadDisegno)

        Dim sty As CadStileRetino = dis.Stili.StileRetino("Fs2AzioniCoppie")
        If sty Is Nothing Then
            sty = dis.Stili.AggiungiStileRetino("Fs2AzioniCoppie", _
                                                True)
        Else
            dis.Stili.AttivaStileRetino(sty.Indice)
        End If

        ImpostaStileRetinoAzioniCoppie(sty)

    End Sub

    ''' <summary>
    ''' Gradient fill for the load bands.
    ''' </summary>
    Private Sub AttivaStileRetinoAzioniDistribuiti(ByVal dis As ICadDisegno)

        Dim sty As CadStileRetino = dis.Stili.StileRetino("Fs2AzioniDistribuiti")
        If sty Is Nothing Then
            sty = dis.Stili.AggiungiStileRetino("Fs2AzioniDistribuiti", _
                                                True)
        Else
            dis.Stili.AttivaStileRetino(sty.Indice)
        End If

        ImpostaStileRetinoAzioniDistribuiti(sty)

    End Sub

    ''' <summary>
    ''' Must be active when DisegnaCoppia reads StileTestoAttivo.
    ''' </summary>
    Private Sub AttivaStileTestoAzioni(ByVal dis As ICadDisegno)

        Dim sty As CadStileTesto = dis.Stili.StileTesto("Fs2Azioni")
        If sty Is Nothing Then
            sty = dis.Stili.AggiungiStileTesto("Fs2Azioni", _
                                               1, _
                                               "Arial", _
                                               True)
        Else
            dis.Stili.AttivaStileTesto(sty.Indice)
        End If

        ImpostaStileTestoAzioni(sty)

    End Sub

    ''' <summary>
    ''' The vector style used for every nodal force arrow.
    ''' </summary>
    Private Sub AttivaStileVettoreAzioniForze(ByVal dis As ICadDisegno)

        Dim sty As CadStileVettore = dis.Stili.StileVettore("Fs2AzioniForze")
        If sty Is Nothing Then
            sty = dis.Stili.AggiungiStileVettore("Fs2AzioniForze", _
                                                 1, _
                                                 "Arial", _
                                                 True)
        Else
            dis.Stili.AttivaStileVettore(sty.Indice)
        End If

        ImpostaStileVettoreAzioniForze(sty)

    End Sub

    ''' <summary>
    ''' The vector style for the arrows at the ends of load bands.
    ''' </summary>
    Private Sub AttivaStileVettoreAzioniDistribuiti(ByVal dis As ICadDisegno)

        Dim sty As CadStileVettore = dis.Stili.StileVettore("Fs2AzioniDistribuiti")
        If sty Is Nothing Then
            sty = dis.Stili.AggiungiStileVettore("Fs2AzioniDistribuiti", _
                                                 1, _
                                                 "Arial", _
                                                 True)
        Else
            dis.Stili.AttivaStileVettore(sty.Indice)
        End If

        ImpostaStileVettoreAzioniDistribuiti(sty)

    End Sub

    ''' <summary>
    ''' Frame style shared by all diagram bands.
    ''' </summary>
    Private Sub AttivaStileTrattoSollecitazioni(ByVal dis As ICadDisegno)

        Dim sty As CadStileTratto = dis.Stili.StileTratto("Fs2Sollecitazioni")
        If sty Is Nothing Then
            sty = dis.Stili.AggiungiStileTratto("Fs2Sollecitazioni", _
                                                1, _
                                                True)
        Else
            dis.Stili.AttivaStileTratto(sty.Indice)
        End If

        ImpostaStileTrattoSollecitazioni(sty)

    End Sub

    ''' <summary>
    ''' Background style shared by all diagram bands.
    ''' </summary>
    Private Sub AttivaStileRetinoSollecitazioni(ByVal dis As ICadDisegno)

        Dim sty As CadStileRetino = dis.Stili.StileRetino("Fs2Sollecitazioni")
        If sty Is Nothing Then
            sty = dis.Stili.AggiungiStileRetino("Fs2Sollecitazioni", _
                                                True)
        Else
            dis.Stili.AttivaStileRetino(sty.Indice)
        End If

        ImpostaStileRetinoSollecitazioni(sty)

    End Sub

    ''' <summary>
    ''' Styles for the N diagram polygon, activated just before it is added.
    ''' </summary>
    Private Sub AttivaStileTrattoSollecitazioniN(ByVal dis As ICadDisegno)

        Dim sty As CadStileTratto = dis.Stili.StileTratto("Fs2SollecitazioniN")
        If sty Is Nothing Then
            sty = dis.Stili.AggiungiStileTratto("Fs2SollecitazioniN", _
                                                1, _
                                                True)
        Else
            dis.Stili.AttivaStileTratto(sty.Indice)
        End If

        ImpostaStileTrattoSollecitazioniN(sty)

    End Sub

    ''' <summary>
    ''' Gradient fill of the N diagram.
    ''' </summary>
    Private Sub AttivaStileRetinoSollecitazioniN(ByVal dis As ICadDisegno)

        Dim sty As CadStileRetino = dis.Stili.StileRetino("Fs2SollecitazioniN")
        If sty Is Nothing Then
            sty = dis.Stili.AggiungiStileRetino("Fs2SollecitazioniN", _
                                                True)
        Else
            dis.Stili.AttivaStileRetino(sty.Indice)
        End If

        ImpostaStileRetinoSollecitazioniN(sty)

    End Sub

    ''' <summary>
    ''' Styles for the T diagram.
    ''' </summary>
    Private Sub AttivaStileTrattoSollecitazioniT(ByVal dis As ICadDisegno)

        Dim sty As CadStileTratto = dis.Stili.StileTratto("Fs2SollecitazioniT")
        If sty Is Nothing Then
            sty = dis.Stili.AggiungiStileTratto("Fs2SollecitazioniT", _
                                                1, _
                                                True)
        Else
            dis.Stili.AttivaStileTratto(sty.Indice)
        End If

        ImpostaStileTrattoSollecitazioniT(sty)

    End Sub

    Private Sub AttivaStileRetinoSollecitazioniT(ByVal dis As ICadDisegno)

        Dim sty As CadStileRetino = dis.Stili.StileRetino("Fs2SollecitazioniT")
        If sty Is Nothing Then
            sty = dis.Stili.AggiungiStileRetino("Fs2SollecitazioniT", _
                                                True)
        Else
            dis.Stili.AttivaStileRetino(sty.Indice)
        End If

        ImpostaStileRetinoSollecitazioniT(sty)

    End Sub

    ''' <summary>
    ''' Styles for the M diagram.
    ''' </summary>
    Private Sub AttivaStileTrattoSollecitazioniM(ByVal dis As ICadDisegno)

        Dim sty As CadStileTratto = dis.Stili.StileTratto("Fs2SollecitazioniM")
        If sty Is Nothing Then
            sty = dis.Stili.AggiungiStileTratto("Fs2SollecitazioniM", _
                                                1, _
                                                True)
        Else
            dis.Stili.AttivaStileTratto(sty.Indice)
        End If

        ImpostaStileTrattoSollecitazioniM(sty)

    End Sub

    Private Sub AttivaStileRetinoSollecitazioniM(ByVal dis As ICadDisegno)

        Dim sty As CadStileRetino = dis.Stili.StileRetino("Fs2SollecitazioniM")
        If sty Is Nothing Then
            sty = dis.Stili.AggiungiStileRetino("Fs2SollecitazioniM", _
                                                True)
        Else
            dis.Stili.AttivaStileRetino(sty.Indice)
        End If

        ImpostaStileRetinoSollecitazioniM(sty)

    End Sub

    ''' <summary>
    ''' Also used when drawing the displaced node circles.
    ''' </summary>
    Private Sub AttivaStileTrattoSollecitazioniDefo(ByVal dis As ICadDisegno)

        Dim sty As CadStileTratto = dis.Stili.StileTratto("Fs2SollecitazioniDefo")
        If sty Is Nothing Then
            sty = dis.Stili.AggiungiStileTratto("Fs2SollecitazioniDefo", _
                                                1, _
                                                True)
        Else
            dis.Stili.AttivaStileTratto(sty.Indice)
        End If

        ImpostaStileTrattoSollecitazioniDefo(sty)

    End Sub

    ''' <summary>
    ''' Activated before each pair of end labels.
    ''' </summary>
    Private Sub AttivaStileTestoSollecitazioni(ByVal dis As ICadDisegno)

        Dim sty As CadStileTesto = dis.Stili.StileTesto("Fs2Sollecitazioni")
        If sty Is Nothing Then
            sty = dis.Stili.AggiungiStileTesto("Fs2Sollecitazioni", _
                                               1, _
                                               "Arial", _
                                               True)
        Else
            dis.Stili.AttivaStileTesto(sty.Indice)
        End If

        ImpostaStileTestoSollecitazioni(sty)

    End Sub

    ''' <summary>
    ''' Line style for reaction forces.
    ''' </summary>
    Private Sub AttivaStileTrattoReazioniForze(ByVal dis As ICadDisegno)

        Dim sty As CadStileTratto = dis.Stili.StileTratto("Fs2ReazioniForze")
        If sty Is Nothing Then
            sty = dis.Stili.AggiungiStileTratto("Fs2ReazioniForze", _
                                                1, _
                                                True)
        Else
            dis.Stili.AttivaStileTratto(sty.Indice)
        End If

        ImpostaStileTrattoReazioniForze(sty)

    End Sub

    Private Sub AttivaStileTrattoReazioniCoppie(ByVal dis As ICadDisegno)

        Dim sty As CadStileTratto = dis.Stili.StileTratto("Fs2ReazioniCoppie")
        If sty Is Nothing Then
            sty = dis.Stili.AggiungiStileTratto("Fs2ReazioniCoppie", _
                                                1, _
                                                True)
        Else
            dis.Stili.AttivaStileTratto(sty.Indice)
        End If

        ImpostaStileTrattoReazioniCoppie(sty)

    End Sub

    ''' <summary>
    ''' Hatch for reaction couples, read back through StileRetinoAttivo.
    ''' </summary>
    Private Sub AttivaStileRetinoReazioniCoppie(ByVal dis As ICadDisegno)

        Dim sty As CadStileRetino = dis.Stili.StileRetino("Fs2ReazioniCoppie")
        If sty Is Nothing Then
            sty = dis.Stili.AggiungiStileRetino("Fs2ReazioniCoppie", _
                                                True)
        Else
            dis.Stili.AttivaStileRetino(sty.Indice)
        End If

        ImpostaStileRetinoReazioniCoppie(sty)

    End Sub

    ''' <summary>
    ''' Text for reaction couple values.
    ''' </summary>
    Private Sub AttivaStileTestoReazioni(ByVal dis As ICadDisegno)

        Dim sty As CadStileTesto = dis.Stili.StileTesto("Fs2Reazioni")
        If sty Is Nothing Then
            sty = dis.Stili.AggiungiStileTesto("Fs2Reazioni", _
                                               1, _
                                               "Arial", _
                                               True)
        Else
            dis.Stili.AttivaStileTesto(sty.Indice)
        End If

        ImpostaStileTestoReazioni(sty)

    End Sub

    ''' <summary>
    ''' The vector style for reaction arrows.
    ''' </summary>
    Private Sub AttivaStileVettoreReazioniForze(ByVal dis As ICadDisegno)

        Dim sty As CadStileVettore = dis.Stili.StileVettore("Fs2ReazioniForze")
        If sty Is Nothing Then
            sty = dis.Stili.AggiungiStileVettore("Fs2ReazioniForze", _
                                                 1, _
                                                 "Arial", _
                                                 True)
        Else
            dis.Stili.AttivaStileVettore(sty.Indice)
        End If

        ImpostaStileVettoreReazioniForze(sty)

    End Sub

#End Region

#Region " Private Metodi di rappresentazione "

    ''' <summary>
    ''' Draws a node symbol chosen by its constraint flags, then the optional label. The rule index
    ''' from Opzioni picks the styles.
    ''' </summary>
    Private Sub Disegna(ByVal n As Fs2Nodo, _
                        ByVal dis As ICadDisegno)

        Dim opz As OpzNodo = m_opp_nod
        Dim ind As Integer = -1
        ' opz and ind are overwritten by Opzioni; the initial values only make them definite.
        Opzioni(n, opz, ind)

        ' The line style is active before any symbol is added, so every symbol below uses the
        ' node's stroke.
        AttivaStileTrattoNodo(ind, _
                              dis)

        ' Symbol size 1.5 × m_dim_nod with half size dl: 15 and 7.5 by default.
        Dim [dim] As Double = 1.5 * m_dim_nod
        Dim dl As Double = 0.5 * [dim]

        Dim pln As G2dPoligono

        ' Rotation constrained: symbols use the node's hatch. Tx and Ty together give a square of
        ' side 15 centred on the node; one translation gives a circle plus a dash offset by dl on
        ' one side; no translation gives a circle.
        If n.VincolatoRz Then
            AttivaStileRetinoNodo(ind, _
                                  dis)
            ' The square corners at ±dl around the node make a closed polygon of side 2 × dl.
            If n.VincolatoTx AndAlso n.VincolatoTy Then
                ' vincolo fisso: quadrato pieno centrato sul nodo
                pln = New G2dPoligono(4)
                pln.Vertice(0) = n.Coordinate.Traslato(-dl, _
                                                       -dl)
                pln.Vertice(1) = n.Coordinate.Traslato(dl, _
                                                       -dl)
                pln.Vertice(2) = n.Coordinate.Traslato(dl, _
                                                       dl)
                pln.Vertice(3) = n.Coordinate.Traslato(-dl, _
                                                       dl)
                dis.AggiungiPoligono(pln, _
                                     String.Empty, _
                                     Color.Black)
            ElseIf n.VincolatoTx Then
                ' traslazione Y: cerchio e trattino
                dis.AggiungiCerchio(n.Coordinate, [dim], String.Empty, Color.Black)
                ' A vertical dash at x + dl, from y − dl to y + dl, marks Tx fixed.
                Dim p1, p2 As G2dPunto
                p1 = n.Coordinate.Traslato(dl, -dl)
                p2 = n.Coordinate.Traslato(dl, dl)
                dis.AggiungiSegmento(p1, _
                                     p2, _
                                     String.Empty, _
                                     Color.Black)
            ElseIf n.VincolatoTy Then
                ' traslazione X: cerchio e trattino
                dis.AggiungiCerchio(n.Coordinate, [dim], String.Empty, Color.Black)
                ' A horizontal dash at y − dl, from x − dl to x + dl, marks Ty fixed.
                Dim p1, p2 As G2dPunto
                p1 = n.Coordinate.Traslato(-dl, -dl)
                p2 = n.Coordinate.Traslato(dl, -dl)
                dis.AggiungiSegmento(p1, _
                                     p2, _
                                     String.Empty, _
                                     Color.Black)
            Else
                ' libero
                dis.AggiungiCerchio(n.Coordinate, [dim], String.Empty, Color.Black)
            End If
        Else
            ' Rotation free: the hatch switches to the style at index 1 instead of the node's
            ' hatch before the symbol is drawn.
            dis.Stili.AttivaStileRetino(1)
            If n.VincolatoTx AndAlso n.VincolatoTy Then
                ' vincolo fisso: cerchio sul nodo
                dis.AggiungiCerchio(n.Coordinate, [dim], String.Empty, Color.Black)
            ElseIf n.VincolatoTx Then
                ' traslazione Y: triangolo con vertice sul nodo
                Dim pln2 As New G2dPoligono(3)
                ' For Tx fixed, a triangle with one vertex on the node and the other two at (x +
                ' dl, y ∓ dl), to its right.
                pln2.Vertice(0) = n.Coordinate
                pln2.Vertice(1) = n.Coordinate.Traslato(dl, -dl)
                pln2.Vertice(2) = n.Coordinate.Traslato(dl, dl)
                dis.AggiungiPoligono(pln2, _
                                     String.Empty, _
                                     Color.Black)
            ElseIf n.VincolatoTy Then
                ' traslazione X: triangolo con vertice sul nodo
                Dim pln2 As New G2dPoligono(3)
                ' For Ty fixed, a triangle with one vertex on the node and its base at y − dl,
                ' below it.
                pln2.Vertice(0) = n.Coordinate
                pln2.Vertice(1) = n.Coordinate.Traslato(-dl, -dl)
                pln2.Vertice(2) = n.Coordinate.Traslato(dl, -dl)
                dis.AggiungiPoligono(pln2, _
                                     String.Empty, _
                                     Color.Black)
            Else
                ' libero: cerchio sul nodo
                dis.AggiungiCerchio(n.Coordinate, _
                                    m_dim_nod, _
                                    String.Empty, _
                                    Color.Black)
            End If
        End If

        ' Label lines: "Nodo", Id, Nome when it is not empty, then x and y with N2 format (two
        ' decimals and culture group separators, for example 1,234.50). The label is placed at the
        ' node with angle 0 and SopraDestra alignment.
        If Not opz.NascondiInformazioni Then
            AttivaStileTestoNodo(ind, _
                                 dis)
            Dim tes As New System.Text.StringBuilder
            ' AppendLine ends each line with Environment.NewLine, the same separator the
            ' AppendFormat lines use.
            tes.AppendLine("Nodo")
            tes.AppendFormat("Id: {0}{1}", _
                             n.Id, _
                             Environment.NewLine)
            ' Nome must not be Nothing here: reading Length on Nothing raises
            ' NullReferenceException.
            If n.Nome.Length > 0 Then
                tes.AppendFormat("Nome: {0}{1}", _
                                 n.Nome, _
                                 Environment.NewLine)
            End If
            ' The coordinate line ends without a newline, so the label has no trailing empty line.
            tes.AppendFormat("x: {0:N2}|y: {1:N2}", _
                             n.Coordinate.x, _
                             n.Coordinate.y)
            ' The label is anchored at the node itself, not at the symbol's edge.
            dis.AggiungiTesto(n.Coordinate, _
                              tes.ToString, _
                              0, _
                              G2d.Allineamento.SopraDestra, _
                              String.Empty, _
                              Color.Black)
        End If

    End Sub

    ''' <summary>
    ''' A spring without a first node is skipped. Otherwise a zig-zag runs down from the node, the
    ''' support symbol goes at its lower end, and the label follows.
    ''' </summary>
    Private Sub Disegna(ByVal e As Fs2EleMollaBase, _
                        ByVal dis As ICadDisegno)

        ' Only Nodi(0) is needed; the zig-zag and support are built from that node alone.
        If e.Nodi(0) Is Nothing Then
            Exit Sub
        End If

        ' The result of the rule lookup drives the line, hatch and text styles below.
        Dim opz As OpzEleMolla = m_opp_emo
        Dim ind As Integer = -1
        Opzioni(e, opz, ind)

        AttivaStileTrattoEleMolla(ind, _
                                  dis)

        ' dim 15, dl 7.5 and dm 3.75 with the default node size.
        Dim [dim] As Double = 1.5 * m_dim_nod
        Dim dl As Double = 0.5 * [dim]
        Dim dm As Double = 0.5 * dl
        ' Eight vertices straight down from the node at y offsets 0, 1.5, 2.4, 3.3, 4.2, 5.1, 6.0
        ' and 7.5 (for dl 7.5). Vertices 2 to 5 alternate x by +1.125, −1.125, +1.125, −1.125
        ' (0.15 × dl).
        Dim pll As New G2dPolilinea(8)
        pll.Vertice(0) = e.Nodi(0).Coordinate
        pll.Vertice(1) = New G2dPunto(pll.Vertice(0).x, pll.Vertice(0).y - dl * 0.2)
        pll.Vertice(2) = New G2dPunto(pll.Vertice(0).x + dl * 0.15, pll.Vertice(0).y - dl * 0.32)
        pll.Vertice(3) = New G2dPunto(pll.Vertice(0).x - dl * 0.15, pll.Vertice(0).y - dl * 0.44)
        pll.Vertice(4) = New G2dPunto(pll.Vertice(0).x + dl * 0.15, pll.Vertice(0).y - dl * 0.56)
        pll.Vertice(5) = New G2dPunto(pll.Vertice(0).x - dl * 0.15, pll.Vertice(0).y - dl * 0.68)
        pll.Vertice(6) = New G2dPunto(pll.Vertice(0).x, pll.Vertice(0).y - dl * 0.8)
        pll.Vertice(7) = New G2dPunto(pll.Vertice(0).x, pll.Vertice(0).y - dl)

        ' The support symbols mirror the node ones but are centred on vertex 7 and sized with dm;
        ' the circles keep the full dim.
        If e.VincolaRz Then
            AttivaStileRetinoEleMolla(ind, _
                                      dis)
            If e.VincolaTx AndAlso e.VincolaTy Then
                ' vincolo fisso: quadrato pieno centrato sull'ultimo punto della molla
                Dim pln As New G2dPoligono(4)
                ' A square of side 2 × dm (7.5) around the spring's lower end.
                pln.Vertice(0) = pll.Vertice(7).Traslato(-dm, -dm)
                pln.Vertice(1) = pll.Vertice(7).Traslato(dm, -dm)
                pln.Vertice(2) = pll.Vertice(7).Traslato(dm, dm)
                pln.Vertice(3) = pll.Vertice(7).Traslato(-dm, dm)
                dis.AggiungiPoligono(pln, _
                                     String.Empty, _
                                     Color.Black)
            ElseIf e.VincolaTx Then
                ' traslazione Y: cerchio e trattino
                dis.AggiungiCerchio(pll.Vertice(7), [dim], String.Empty, Color.Black)
                ' The dash is at x + dm, spanning y ± dm.
                Dim p1, p2 As G2dPunto
                p1 = pll.Vertice(7).Traslato(dm, -dm)
                p2 = pll.Vertice(7).Traslato(dm, dm)
                dis.AggiungiSegmento(p1, _
                                     p2, _
                                     String.Empty, _
                                     Color.Black)
            ElseIf e.VincolaTy Then
                ' traslazione X: cerchio e trattino
                dis.AggiungiCerchio(pll.Vertice(7), [dim], String.Empty, Color.Black)
                Dim p1, p2 As G2dPunto
                p1 = pll.Vertice(7).Traslato(-dm, -dm)
                p2 = pll.Vertice(7).Traslato(dm, -dm)
                dis.AggiungiSegmento(p1, _
                                     p2, _
                                     String.Empty, _
                                     Color.Black)
            Else
                ' libero
                dis.AggiungiCerchio(pll.Vertice(7), [dim], String.Empty, Color.Black)
            End If
        Else
            ' Rotation free: the hatch at index 1 is used, and a spring free in all directions
            ' still gets a small square at vertex 7.
            dis.Stili.AttivaStileRetino(1)
            If e.VincolaTx AndAlso e.VincolaTy Then
                ' vincolo fisso: cerchio sull'ultimo punto della molla
                dis.AggiungiCerchio(pll.Vertice(7), [dim], String.Empty, Color.Black)
            ElseIf e.VincolaTx Then
                ' traslazione Y: triangolo con vertice sull'ultimo punto calcolato
                Dim pln2 As New G2dPoligono(3)
                ' The triangle apex is at the lower end of the spring, opening to the right.
                pln2.Vertice(0) = pll.Vertice(7)
                pln2.Vertice(1) = pll.Vertice(7).Traslato(dm, -dm)
                pln2.Vertice(2) = pll.Vertice(7).Traslato(dm, dm)
                dis.AggiungiPoligono(pln2, _
                                     String.Empty, _
                                     Color.Black)
            ElseIf e.VincolaTy Then
                ' traslazione X: triangolo con vertice sull'ultimo punto calcolato
                Dim pln2 As New G2dPoligono(3)
                pln2.Vertice(0) = pll.Vertice(7)
                pln2.Vertice(1) = pll.Vertice(7).Traslato(-dm, -dm)
                pln2.Vertice(2) = pll.Vertice(7).Traslato(dm, -dm)
                dis.AggiungiPoligono(pln2, _
                                     String.Empty, _
                                     Color.Black)
            Else
                ' libero: quadrato centrato sull'ultimo punto calcolato della molla
                Dim pln As New G2dPoligono(4)
                ' Same square as the fixed case, drawn with the index-1 hatch.
                pln.Vertice(0) = pll.Vertice(7).Traslato(-dm, -dm)
                pln.Vertice(1) = pll.Vertice(7).Traslato(dm, -dm)
                pln.Vertice(2) = pll.Vertice(7).Traslato(dm, dm)
                pln.Vertice(3) = pll.Vertice(7).Traslato(-dm, dm)
                dis.AggiungiPoligono(pln, _
                                     String.Empty, _
                                     Color.Black)
            End If
        End If

        ' The zig-zag itself is added after the support symbol, under the spring's line style.
        dis.AggiungiPolilinea(pll, _
                              String.Empty, _
                              Color.Black)

        If Not opz.NascondiInformazioni Then
            AttivaStileTestoEleMolla(ind, _
                                     dis)
            Dim tes As New System.Text.StringBuilder
            ' The header tells linear and non-linear springs apart; any other subclass is labelled
            ' Molla.
            If TypeOf e Is Fs2EleMolla Then
                tes.AppendLine("Molla")
            ElseIf TypeOf e Is Fs2EleMollaNonLin Then
                tes.AppendLine("MollaNonLin")
            Else
                tes.AppendLine("Molla")
            End If
            tes.AppendFormat("Id: {0}{1}", _
                             e.Id, _
                             Environment.NewLine)
            If e.Nome.Length > 0 Then
                tes.AppendFormat("Nome: {0}{1}", _
                                 e.Nome, _
                                 Environment.NewLine)
            End If
            ' Both spring kinds show KtX, KtY and KrZ with N2; any other subclass shows its three
            ' constraint flags instead.
            If TypeOf e Is Fs2EleMolla Then
                Dim m As Fs2EleMolla = DirectCast(e, Fs2EleMolla)
                ' caso di molla lineare
                tes.AppendFormat("Kx: {0:N2}|Ky: {1:N2}|Kz: {2:N2}", _
                                 m.RigidezzaKtX, _
                                 m.RigidezzaKtY, _
                                 m.RigidezzaKrZ)
            ElseIf TypeOf e Is Fs2EleMollaNonLin Then
                Dim m As Fs2EleMollaNonLin = DirectCast(e, Fs2EleMollaNonLin)
                ' caso di molla non lineare
                tes.AppendFormat("Kx: {0:N2}|Ky: {1:N2}|Kz: {2:N2}", _
                                 m.RigidezzaKtX, _
                                 m.RigidezzaKtY, _
                                 m.RigidezzaKrZ)
            Else
                ' non dovrebbe mai essere
                tes.AppendFormat("vtx: {0}|vty: {1}|vrz: {2}", _
                                 e.VincolaTx, _
                                 e.VincolaTy, _
                                 e.VincolaRz)
            End If
            ' The label is anchored at the spring's lower end, below and to the right.
            dis.AggiungiTesto(pll.Vertice(7), _
                              tes.ToString, _
                              0, _
                              G2d.Allineamento.SottoDestra, _
                              String.Empty, _
                              Color.Black)
        End If

    End Sub

    ''' <summary>
    ''' Needs both nodes. Draws a segment between them and, unless hidden, a label at the midpoint
    ''' rotated to the rod's direction.
    ''' </summary>
    Private Sub Disegna(ByVal e As Fs2EleAstaBase, _
                        ByVal dis As ICadDisegno)

        ' Either node missing skips the rod entirely, with no symbol and no label.
        If e.Nodi(0) Is Nothing OrElse e.Nodi(1) Is Nothing Then
            Exit Sub
        End If

        Dim opz As OpzEleAsta = m_opp_eas
        Dim ind As Integer = -1
        Opzioni(e, opz, ind)

        ' The line style is chosen from the rod rule that matched, or from the fallback.
        AttivaStileTrattoEleAsta(ind, _
                                 dis)

        ' caso di segmento
        dis.AggiungiSegmento(e.Nodi(0).Coordinate, _
                             e.Nodi(1).Coordinate, _
                             String.Empty, _
                             Color.Black)

        ' The label uses the rod text style with the same rule index.
        If Not opz.NascondiInformazioni Then
            AttivaStileTestoEleAsta(ind, _
                                    dis)

            Dim an As Double
            Dim cn As G2dPunto

            Dim tes As New System.Text.StringBuilder
            ' The header names the concrete kind; other subclasses of Fs2EleAstaBase read "Asta".
            If TypeOf e Is Fs2EleAsta Then
                tes.AppendLine("Asta")
            ElseIf TypeOf e Is Fs2EleAstaNonLin Then
                tes.AppendLine("AstaNonLin")
            Else
                tes.AppendLine("Asta")
            End If
            tes.AppendFormat("Id: {0}{1}", _
                             e.Id, _
                             Environment.NewLine)
            If e.Nome.Length > 0 Then
                tes.AppendFormat("Nome: {0}{1}", _
                                 e.Nome, _
                                 Environment.NewLine)
            End If
            ' Area, length and elastic modulus with two decimals, for every rod kind.
            If TypeOf e Is Fs2EleAsta Then
                Dim a As Fs2EleAsta = DirectCast(e, Fs2EleAsta)
                tes.AppendFormat("A: {0:N2}|L: {1:N2}|E: {2:N2}", _
                                 a.Area, _
                                 a.Lunghezza, _
                                 a.ModEl)
            ElseIf TypeOf e Is Fs2EleAstaNonLin Then
                Dim a As Fs2EleAstaNonLin = DirectCast(e, Fs2EleAstaNonLin)
                tes.AppendFormat("A: {0:N2}|L: {1:N2}|E: {2:N2}", _
                                 a.Area, _
                                 a.Lunghezza, _
                                 a.ModEl)
            Else
                tes.AppendFormat("A: {0:N2}|L: {1:N2}|E: {2:N2}", _
                                 e.Area, _
                                 e.Lunghezza, _
                                 e.ModEl)
            End If
            ' The midpoint (parameter 0.5) of the two node positions.
            cn = G2d.PuntoMedio(e.Nodi(0).Coordinate, _
                                e.Nodi(1).Coordinate, _
                                0.5)
            ' The angle is measured at the first node, between a point one unit along +x and the
            ' second node, so the label follows the rod. SottoCentro places it under the line.
            an = G2d.Angolo(e.Nodi(0).Coordinate.Traslato(1, _
                                                          0), _
                            e.Nodi(1).Coordinate, _
                            e.Nodi(0).Coordinate)
            ' Anchored at the midpoint, so long labels spread evenly on both sides.
            dis.AggiungiTesto(cn, _
                              tes.ToString, _
                              an, _
                              G2d.Allineamento.SottoCentro, _
                              String.Empty, _
                              Color.Black)

        End If


    End Sub

    ''' <summary>
    ''' Beams are drawn like rods but the label adds MomJ; all four values use two decimals.
    ''' </summary>
    Private Sub Disegna(ByVal e As Fs2EleTrave, _
                        ByVal dis As ICadDisegno)

        If e.Nodi(0) Is Nothing OrElse e.Nodi(1) Is Nothing Then
            Exit Sub
        End If

        Dim opz As OpzEleTrave = m_opp_etr
        Dim ind As Integer = -1
        Opzioni(e, opz, ind)

        AttivaStileTrattoEleTrave(ind, _
                                  dis)

        ' caso di segmento
        dis.AggiungiSegmento(e.Nodi(0).Coordinate, _
                             e.Nodi(1).Coordinate, _
                             String.Empty, _
                             Color.Black)

        If Not opz.NascondiInformazioni Then
            AttivaStileTestoEleTrave(ind, _
                                     dis)

            Dim an As Double
            Dim cn As G2dPunto

            Dim tes As New System.Text.StringBuilder
            ' A fixed header, since only Fs2EleTrave reaches this overload.
            tes.AppendLine("Trave")
            tes.AppendFormat("Id: {0}{1}", _
                             e.Id, _
                             Environment.NewLine)
            If e.Nome.Length > 0 Then
                tes.AppendFormat("Nome: {0}{1}", _
                                 e.Nome, _
                                 Environment.NewLine)
            End If
            ' Label order: area, MomJ, length, modulus.
            tes.AppendFormat("A: {0:N2}|J: {1:N2}|L: {2:N2}|E: {3:N2}", _
                                 e.Area, _
                                 e.MomJ, _
                                 e.Lunghezza, _
                                 e.ModEl)
            cn = G2d.PuntoMedio(e.Nodi(0).Coordinate, _
                                e.Nodi(1).Coordinate, _
                                0.5)
            an = G2d.Angolo(e.Nodi(0).Coordinate.Traslato(1, _
                                                          0), _
                            e.Nodi(1).Coordinate, _
                            e.Nodi(0).Coordinate)
            dis.AggiungiTesto(cn, _
                              tes.ToString, _
                              an, _
                              G2d.Allineamento.SottoCentro, _
                              String.Empty, _
                              Color.Black)

        End If


    End Sub

    ''' <summary>
    ''' Winkler beams: the same segment and label as beams, with ModKx and ModKy appended.
    ''' </summary>
    Private Sub Disegna(ByVal e As Fs2EleTraveWinkler, _
                        ByVal dis As ICadDisegno)

        If e.Nodi(0) Is Nothing OrElse e.Nodi(1) Is Nothing Then
            Exit Sub
        End If

        Dim opz As OpzEleTraveWinkler = m_opp_etw
        Dim ind As Integer = -1
        Opzioni(e, opz, ind)

        AttivaStileTrattoEleTraveWinkler(ind, _
                                         dis)

        ' caso di segmento
        dis.AggiungiSegmento(e.Nodi(0).Coordinate, _
                             e.Nodi(1).Coordinate, _
                             String.Empty, _
                             Color.Black)

        If Not opz.NascondiInformazioni Then
            AttivaStileTestoEleTraveWinkler(ind, _
                                            dis)

            Dim an As Double
            Dim cn As G2dPunto

            Dim tes As New System.Text.StringBuilder
            tes.AppendLine("TraveWinkler")
            tes.AppendFormat("Id: {0}{1}", _
                             e.Id, _
                             Environment.NewLine)
            If e.Nome.Length > 0 Then
                tes.AppendFormat("Nome: {0}{1}", _
                                 e.Nome, _
                                 Environment.NewLine)
            End If
            ' Six values separated by "|", each with N2.
            tes.AppendFormat("A: {0:N2}|J: {1:N2}|L: {2:N2}|E: {3:N2}|kx: {4:N2}|ky: {5:N2}", _
                             e.Area, _
                             e.MomJ, _
                             e.Lunghezza, _
                             e.ModEl, _
                             e.ModKx, _
                             e.ModKy)
            cn = G2d.PuntoMedio(e.Nodi(0).Coordinate, _
                                e.Nodi(1).Coordinate, _
                                0.5)
            an = G2d.Angolo(e.Nodi(0).Coordinate.Traslato(1, _
                                                          0), _
                            e.Nodi(1).Coordinate, _
                            e.Nodi(0).Coordinate)
            dis.AggiungiTesto(cn, _
                              tes.ToString, _
                              an, _
                              G2d.Allineamento.SottoCentro, _
                              String.Empty, _
                              Color.Black)

        End If


    End Sub

#End Region

#Region " Private Metodi di rappresentazione delle azioni "

    ''' <summary>
    ''' Nodes without force records return early. Forces and couples come from the same records, and
    ''' each is drawn only when it is non-zero.
    ''' </summary>
    Private Sub DisegnaAzioni(ByVal n As Fs2Nodo, _
                              ByVal dis As ICadDisegno)

        ' NumeroForze counts records; 0 or less means there is nothing to draw.
        If n.NumeroForze <= 0 Then
            Exit Sub
        End If

        Dim opz As OpzNodo = m_opp_nod
        Dim ind As Integer = -1
        Opzioni(n, opz, ind)

        Dim i As Integer

        ' The force arrows use the shared force vector style, not node options, apart from this
        ' hide flag.
        If Not opz.NascondiAzioniForze Then
            AttivaStileVettoreAzioniForze(dis)

            ' cn is the start point for the first arrow and moves after each drawn one.
            Dim cn As G2dPunto = n.Coordinate

            For i = 0 To n.NumeroForze - 1
                ' Zero records are skipped, which also keeps the division by vett.Modulo below
                ' away from zero.
                If n.Forze(i).ForzaX <> 0 OrElse n.Forze(i).ForzaY <> 0 Then
                    Dim vett As New G2dVettore(n.Forze(i).ForzaX, _
                                               n.Forze(i).ForzaY)
                    dis.AggiungiVettore(cn, _
                                        vett, _
                                        False, _
                                        G2d.Allineamento.SopraCentro, _
                                        String.Empty, _
                                        Color.Black)

                    ' After drawing, vett is rescaled to length m_dim_cco (20 by default).
                    vett *= (m_dim_cco / vett.Modulo)
                    ' The start point moves back against this force's direction by that length, so
                    ' the next force on the same node does not overlap it.
                    cn -= (vett)

                End If
            Next
        End If

        ' The three Attiva calls must come first, because DisegnaCoppia receives the indices of
        ' the currently active line, hatch and text styles.
        If Not opz.NascondiAzioniCoppie Then
            AttivaStileTrattoAzioniCoppie(dis)
            AttivaStileRetinoAzioniCoppie(dis)
            AttivaStileTestoAzioni(dis)

            ' Couples restart from the node position, independent of where the force arrows ended.
            Dim cn As G2dPunto = n.Coordinate
            For i = 0 To n.NumeroForze - 1

                If n.Forze(i).CoppiaZ <> 0 Then
                    ' Couple symbol size 0.75 × m_dim_cco (15 by default), with the value in unit
                    ' Nm.
                    CadDisegniStandard.DisegnaCoppia(cn, _
                                                     n.Forze(i).CoppiaZ, _
                                                     0.75 * m_dim_cco, _
                                                     dis, _
                                                     dis.Stili.StileTrattoAttivo.Indice, _
                                                     dis.Stili.StileRetinoAttivo.Indice, _
                                                     dis.Stili.StileTestoAttivo.Indice, _
                                                     UMis.UnitaCoppia.Nm)
                    ' Somma receives the same 0.75 × m_dim_cco along x, the offset applied before
                    ' the next couple.
                    cn.Somma(0.75 * m_dim_cco, _
                             0)
                End If
            Next
        End If

    End Sub

    ''' <summary>
    ''' Draws transverse (Y) and then axial (X) trapezoidal loads as bands stacked away from the
    ''' beam on the drot side, with arrows at the band ends.
    ''' </summary>
    Private Sub DisegnaAzioni(ByVal e As Fs2EleTrave, _
                              ByVal dis As ICadDisegno)

        ' The method continues if either kind of load exists.
        If e.NumeroCarichiTrapeziY <= 0 AndAlso e.NumeroCarichiTrapeziX <= 0 Then
            Exit Sub
        End If

        ' Both end nodes are needed for the band direction.
        If e.Nodi(0) Is Nothing OrElse e.Nodi(1) Is Nothing Then
            Exit Sub
        End If

        Dim opz As OpzEleTrave = m_opp_etr
        Dim ind As Integer = -1
        Opzioni(e, opz, ind)

        Dim i As Integer
        Dim cn, cf As G2dPunto

        ' The load styles are activated before the hide flag is read, even when nothing is drawn.
        AttivaStileTrattoAzioniDistribuiti(dis)
        AttivaStileRetinoAzioniDistribuiti(dis)
        AttivaStileVettoreAzioniDistribuiti(dis)

        cn = e.Nodi(0).Coordinate
        cf = e.Nodi(1).Coordinate
        ' dc runs from the first node to the second, and drot is dc turned by 90 degrees.
        Dim dc As G2dVettore = cf - cn
        Dim drot As G2dVettore = dc
        drot.Ruota90a()
        ' Both vectors are set to length m_dim_cdi (20), the band height and the arrow unit.
        drot.Modulo = m_dim_cdi
        dc.Modulo = m_dim_cdi
        ' The first band starts 0.1 × drot (2 units) off the beam axis.
        cn += drot * 0.1
        cf += drot * 0.1

        ' The whole load drawing depends on the hide flag from the matched options.
        If Not opz.NascondiAzioniDistribuite Then

            For i = 0 To e.NumeroCarichiTrapeziY - 1
                Dim diag As G2dPoligono
                ' A polygon of the linear distribution between cn and cf, with height m_dim_cdi
                ' and Positivo alignment. A Nothing result skips the arrows and the stacking shift
                ' for that load.
                diag = G2dPoligono.DiagrammaLineare(cn, _
                                                    cf, _
                                                    e.CaricoTrapezioY(i).ValoreIniziale, _
                                                    e.CaricoTrapezioY(i).ValoreFinale, _
                                                    m_dim_cdi, _
                                                    G2d.AllinVert.Positivo)
                ' Only a drawn band gets arrows and pushes the next band outward.
                If diag IsNot Nothing Then
                    dis.AggiungiPoligono(diag, _
                                         String.Empty, _
                                         Color.Black)

                    ' controlli per gestire vettore in ogni punto ai 2 lati del diagramma
                    If e.CaricoTrapezioY(i).ValoreIniziale > 0 Then
                        ' Transverse arrows point along drot with the signed start value as
                        ' magnitude. A positive value starts at the band's outer edge (cn + drot),
                        ' a negative one at its base (cn); a zero value draws no arrow.
                        Dim vetta As G2dVettore = drot
                        vetta.Versore()
                        vetta *= e.CaricoTrapezioY(i).ValoreIniziale
                        dis.AggiungiVettore(cn + drot, _
                                            vetta, _
                                            False, _
                                            G2d.Allineamento.SopraCentro, _
                                            String.Empty, _
                                            Color.Black)
                    ElseIf e.CaricoTrapezioY(i).ValoreIniziale < 0 Then
                        ' The negative start arrow is placed at the band base.
                        Dim vetta As G2dVettore = drot
                        vetta.Versore()
                        vetta *= e.CaricoTrapezioY(i).ValoreIniziale
                        dis.AggiungiVettore(cn, _
                                            vetta, _
                                            False, _
                                            G2d.Allineamento.SopraCentro, _
                                            String.Empty, _
                                            Color.Black)
                    End If
                    ' Same rule at the end: positive values from cf + drot, negative ones from cf.
                    If e.CaricoTrapezioY(i).ValoreFinale > 0 Then
                        Dim vetta As G2dVettore = drot
                        vetta.Versore()
                        vetta *= e.CaricoTrapezioY(i).ValoreFinale
                        dis.AggiungiVettore(cf + drot, _
                                            vetta, _
                                            False, _
                                            G2d.Allineamento.SopraCentro, _
                                            String.Empty, _
                                            Color.Black)
                    ElseIf e.CaricoTrapezioY(i).ValoreFinale < 0 Then
                        Dim vetta As G2dVettore = drot
                        vetta.Versore()
                        vetta *= e.CaricoTrapezioY(i).ValoreFinale
                        dis.AggiungiVettore(cf, _
                                            vetta, _
                                            False, _
                                            G2d.Allineamento.SopraCentro, _
                                            String.Empty, _
                                            Color.Black)
                    End If
                    ' The next band starts 1.1 × drot further out (22 units): 20 for the band and
                    ' a 2-unit gap.
                    cn += drot * 1.1
                    cf += drot * 1.1
                End If
            Next

            ' Axial loads continue the same stack, after any transverse ones.
            For i = 0 To e.NumeroCarichiTrapeziX - 1
                Dim diag As G2dPoligono
                diag = G2dPoligono.DiagrammaLineare(cn, _
                                                    cf, _
                                                    e.CaricoTrapezioX(i).ValoreIniziale, _
                                                    e.CaricoTrapezioX(i).ValoreFinale, _
                                                    m_dim_cdi, _
                                                    G2d.AllinVert.Positivo)
                If diag IsNot Nothing Then
                    dis.AggiungiPoligono(diag, _
                                         String.Empty, _
                                         Color.Black)

                    ' controlli per gestire vettore in ogni punto ai 2 lati del diagramma
                    If e.CaricoTrapezioX(i).ValoreIniziale > 0 Then
                        ' Axial arrows run along dc at mid-band (0.5 × drot). A positive start
                        ' value is placed one dc (20 units) along the beam from cn, a negative one
                        ' at cn.
                        Dim vetta As G2dVettore = dc
                        vetta.Versore()
                        vetta *= e.CaricoTrapezioX(i).ValoreIniziale
                        dis.AggiungiVettore(cn + 0.5 * drot + dc, _
                                            vetta, _
                                            False, _
                                            G2d.Allineamento.SopraCentro, _
                                            String.Empty, _
                                            Color.Black)
                    ElseIf e.CaricoTrapezioX(i).ValoreIniziale < 0 Then
                        ' The negative axial start arrow sits at cn, at mid-band.
                        Dim vetta As G2dVettore = dc
                        vetta.Versore()
                        vetta *= e.CaricoTrapezioX(i).ValoreIniziale
                        dis.AggiungiVettore(cn + 0.5 * drot, _
                                            vetta, _
                                            False, _
                                            G2d.Allineamento.SopraCentro, _
                                            String.Empty, _
                                            Color.Black)
                    End If
                    ' At the end, a positive value is placed at cf and a negative one dc back from
                    ' cf.
                    If e.CaricoTrapezioX(i).ValoreFinale > 0 Then
                        Dim vetta As G2dVettore = dc
                        vetta.Versore()
                        vetta *= e.CaricoTrapezioX(i).ValoreFinale
                        dis.AggiungiVettore(cf + 0.5 * drot, _
                                            vetta, _
                                            False, _
                                            G2d.Allineamento.SopraCentro, _
                                            String.Empty, _
                                            Color.Black)
                    ElseIf e.CaricoTrapezioX(i).ValoreFinale < 0 Then
                        ' The negative end arrow starts one dc before cf.
                        Dim vetta As G2dVettore = dc
                        vetta.Versore()
                        vetta *= e.CaricoTrapezioX(i).ValoreFinale
                        dis.AggiungiVettore(cf + 0.5 * drot - dc, _
                                            vetta, _
                                            False, _
                                            G2d.Allineamento.SopraCentro, _
                                            String.Empty, _
                                            Color.Black)
                    End If
                    ' The stacking shift for axial bands equals the transverse one.
                    cn += drot * 1.1
                    cf += drot * 1.1
                End If

            Next
        End If

    End Sub

    ''' <summary>
    ''' Same procedure as the Fs2EleTrave overload, for Winkler beams with their own options.
    ''' </summary>
    Private Sub DisegnaAzioni(ByVal e As Fs2EleTraveWinkler, _
                              ByVal dis As ICadDisegno)

        If e.NumeroCarichiTrapeziY <= 0 AndAlso e.NumeroCarichiTrapeziX <= 0 Then
            Exit Sub
        End If

        If e.Nodi(0) Is Nothing OrElse e.Nodi(1) Is Nothing Then
            Exit Sub
        End If

        Dim opz As OpzEleTraveWinkler = m_opp_etw
        Dim ind As Integer = -1
        Opzioni(e, opz, ind)

        Dim i As Integer
        Dim cn, cf As G2dPunto

        ' As for beams, the styles are activated before the hide check.
        AttivaStileTrattoAzioniDistribuiti(dis)
        AttivaStileRetinoAzioniDistribuiti(dis)
        AttivaStileVettoreAzioniDistribuiti(dis)

        cn = e.Nodi(0).Coordinate
        cf = e.Nodi(1).Coordinate
        ' Same geometry: the perpendicular drot and the direction dc, both of length m_dim_cdi.
        Dim dc As G2dVettore = cf - cn
        Dim drot As G2dVettore = dc
        drot.Ruota90a()
        drot.Modulo = m_dim_cdi
        dc.Modulo = m_dim_cdi
        cn += drot * 0.1
        cf += drot * 0.1

        If Not opz.NascondiAzioniDistribuite Then

            ' Transverse loads first, each band 1.1 × drot beyond the previous one.
            For i = 0 To e.NumeroCarichiTrapeziY - 1
                Dim diag As G2dPoligono
                diag = G2dPoligono.DiagrammaLineare(cn, _
                                                    cf, _
                                                    e.CaricoTrapezioY(i).ValoreIniziale, _
                                                    e.CaricoTrapezioY(i).ValoreFinale, _
                                                    m_dim_cdi, _
                                                    G2d.AllinVert.Positivo)
                If diag IsNot Nothing Then
                    dis.AggiungiPoligono(diag, _
                                         String.Empty, _
                                         Color.Black)

                    ' controlli per gestire vettore in ogni punto ai 2 lati del diagramma
                    If e.CaricoTrapezioY(i).ValoreIniziale > 0 Then
                        ' Positive start value from the outer edge, negative from the base, as in
                        ' the beam overload.
                        Dim vetta As G2dVettore = drot
                        vetta.Versore()
                        vetta *= e.CaricoTrapezioY(i).ValoreIniziale
                        dis.AggiungiVettore(cn + drot, _
                                            vetta, _
                                            False, _
                                            G2d.Allineamento.SopraCentro, _
                                            String.Empty, _
                                            Color.Black)
                    ElseIf e.CaricoTrapezioY(i).ValoreIniziale < 0 Then
                        Dim vetta As G2dVettore = drot
                        vetta.Versore()
                        vetta *= e.CaricoTrapezioY(i).ValoreIniziale
                        dis.AggiungiVettore(cn, _
                                            vetta, _
                                            False, _
                                            G2d.Allineamento.SopraCentro, _
                                            String.Empty, _
                                            Color.Black)
                    End If
                    If e.CaricoTrapezioY(i).ValoreFinale > 0 Then
                        Dim vetta As G2dVettore = drot
                        vetta.Versore()
                        vetta *= e.CaricoTrapezioY(i).ValoreFinale
                        dis.AggiungiVettore(cf + drot, _
                                            vetta, _
                                            False, _
                                            G2d.Allineamento.SopraCentro, _
                                            String.Empty, _
                                            Color.Black)
                    ElseIf e.CaricoTrapezioY(i).ValoreFinale < 0 Then
                        Dim vetta As G2dVettore = drot
                        vetta.Versore()
                        vetta *= e.CaricoTrapezioY(i).ValoreFinale
                        dis.AggiungiVettore(cf, _
                                            vetta, _
                                            False, _
                                            G2d.Allineamento.SopraCentro, _
                                            String.Empty, _
                                            Color.Black)
                    End If
                    ' Only a drawn band moves the stack outward.
                    cn += drot * 1.1
                    cf += drot * 1.1
                End If
            Next

            For i = 0 To e.NumeroCarichiTrapeziX - 1
                Dim diag As G2dPoligono
                diag = G2dPoligono.DiagrammaLineare(cn, _
                                                    cf, _
                                                    e.CaricoTrapezioX(i).ValoreIniziale, _
                                                    e.CaricoTrapezioX(i).ValoreFinale, _
                                                    m_dim_cdi, _
                                                    G2d.AllinVert.Positivo)
                If diag IsNot Nothing Then
                    dis.AggiungiPoligono(diag, _
                                         String.Empty, _
                                         Color.Black)

                    ' controlli per gestire vettore in ogni punto ai 2 lati del diagramma
                    If e.CaricoTrapezioX(i).ValoreIniziale > 0 Then
                        ' Axial arrows at mid-band; a positive start value is offset by one dc
                        ' along the element.
                        Dim vetta As G2dVettore = dc
                        vetta.Versore()
                        vetta *= e.CaricoTrapezioX(i).ValoreIniziale
                        dis.AggiungiVettore(cn + 0.5 * drot + dc, _
                                            vetta, _
                                            False, _
                                            G2d.Allineamento.SopraCentro, _
                                            String.Empty, _
                                            Color.Black)
                    ElseIf e.CaricoTrapezioX(i).ValoreIniziale < 0 Then
                        Dim vetta As G2dVettore = dc
                        vetta.Versore()
                        vetta *= e.CaricoTrapezioX(i).ValoreIniziale
                        dis.AggiungiVettore(cn + 0.5 * drot, _
                                            vetta, _
                                            False, _
                                            G2d.Allineamento.SopraCentro, _
                                            String.Empty, _
                                            Color.Black)
                    End If
                    If e.CaricoTrapezioX(i).ValoreFinale > 0 Then
                        Dim vetta As G2dVettore = dc
                        vetta.Versore()
                        vetta *= e.CaricoTrapezioX(i).ValoreFinale
                        dis.AggiungiVettore(cf + 0.5 * drot, _
                                            vetta, _
                                            False, _
                                            G2d.Allineamento.SopraCentro, _
                                            String.Empty, _
                                            Color.Black)
                    ElseIf e.CaricoTrapezioX(i).ValoreFinale < 0 Then
                        Dim vetta As G2dVettore = dc
                        vetta.Versore()
                        vetta *= e.CaricoTrapezioX(i).ValoreFinale
                        dis.AggiungiVettore(cf + 0.5 * drot - dc, _
                                            vetta, _
                                            False, _
                                            G2d.Allineamento.SopraCentro, _
                                            String.Empty, _
                                            Color.Black)
                    End If
                    ' Stack shift after each drawn axial band.
                    cn += drot * 1.1
                    cf += drot * 1.1
                End If

            Next
        End If

    End Sub

#End Region

#Region " Private Metodi di rappresentazione delle sollecitazioni "

    ''' <summary>
    ''' Axial-force diagram from the two end values only, inside a band of height m_dim_dso next to
    ''' the rod, with end labels.
    ''' </summary>
    Private Sub DisegnaSollecitazioni(ByVal e As Fs2EleAstaBase, _
                                      ByVal dis As ICadDisegno)

        If e.Nodi(0) Is Nothing OrElse e.Nodi(1) Is Nothing Then
            Exit Sub
        End If

        ' A band height of 0 or less disables diagrams; it also keeps m_dim_dso from being a zero
        ' divisor below.
        If m_dim_dso <= 0 Then
            Exit Sub
        End If

        Dim opz As OpzEleAsta = m_opp_eas
        Dim ind As Integer = -1
        Opzioni(e, opz, ind)

        ' With N hidden, a rod has nothing to show.
        If opz.NascondiSollecitazioniN Then
            Exit Sub
        End If

        Dim cn, cf, cnt, cft As G2dPunto
        cn = e.Nodi(0).Coordinate
        cf = e.Nodi(1).Coordinate

        ' definizione della direzione del diagramma
        Dim dc As G2dVettore = cf - cn
        ' dl is the rod length, the abscissa range passed to Sollecitazione.
        Dim dl As Double = dc.Modulo
        Dim drot As G2dVettore = dc
        drot.Ruota90a()
        ' drot is the perpendicular with length m_dim_dso (40), the band height.
        drot.Modulo = m_dim_dso

        ' punti discretizzazione per raggiungere asse x
        Dim co(1) As Double

        ' diagrammi degli sforzi
        Dim dN(1) As Double

        Dim pdN, pdNl As G2dPoligono
        Dim stN, setN As String

        Dim sta As Double

        ' co holds the abscissas 0 and dl, and dN the values there.
        co(0) = 0
        co(1) = dl
        ' A value within m_sol_pre becomes exactly 0.
        dN(0) = e.Sollecitazione(co(0))
        If Math.Abs(dN(0)) <= m_sol_pre Then
            dN(0) = 0
        End If
        dN(1) = e.Sollecitazione(co(1))
        If Math.Abs(dN(1)) <= m_sol_pre Then
            dN(1) = 0
        End If

        ' The band base is offset 0.1 × drot (4 units) from the axis.
        cn += drot * 0.1
        cf += drot * 0.1

        ' The reset is needed because pdN is checked for Nothing after both branches.
        pdN = Nothing
        cnt = cn
        cft = cf
        ' Proportional mode: when the model-wide minimum N is negative, the baseline moves outward
        ' by −min × cvn units, since drot has length m_dim_dso and the ratio cancels. For example,
        ' a minimum of −20 and a factor of 0.5 move it 10 units. The factors go to
        ' DiagrammaLineare with Centrato.
        If m_dim_gso Then
            ' The shift happens only for a negative minimum; otherwise the baseline stays at the
            ' band base.
            If m_cal_smin.Nor < 0 Then
                cnt -= (drot * (m_cal_smin.Nor * m_cal_cvn_n / m_dim_dso))
                cft -= (drot * (m_cal_smin.Nor * m_cal_cvn_n / m_dim_dso))
            End If
            ' Abscissas and values are passed as arrays with the shared positive and negative
            ' factors.
            pdN = G2dPoligono.DiagrammaLineare(cnt, _
                                               cft, _
                                               co, _
                                               dN, _
                                               m_cal_cvp_n, _
                                               m_cal_cvn_n, _
                                               G2d.AllinVert.Centrato)
        Else
            ' Own scale: m_dim_dso, False and Positivo, from the unshifted baseline.
            pdN = G2dPoligono.DiagrammaLineare(cnt, _
                                               cft, _
                                               co, _
                                               dN, _
                                               m_dim_dso, _
                                               False, _
                                               G2d.AllinVert.Positivo)
        End If

        ' The frame and background styles are active before the band is added.
        AttivaStileTrattoSollecitazioni(dis)
        AttivaStileRetinoSollecitazioni(dis)

        ' The background band cn, cf, cf + drot, cn + drot is drawn even when the diagram is
        ' Nothing.
        pdNl = New G2dPoligono(4)
        pdNl.Vertice(0) = cn
        pdNl.Vertice(1) = cf
        pdNl.Vertice(2) = cf + drot
        pdNl.Vertice(3) = cn + drot
        dis.AggiungiPoligono(pdNl, _
                             String.Empty, _
                             Color.Black)

        ' The N styles are activated only when there is a polygon to draw.
        If pdN IsNot Nothing Then
            AttivaStileTrattoSollecitazioniN(dis)
            AttivaStileRetinoSollecitazioniN(dis)

            dis.AggiungiPoligono(pdN, _
                                 String.Empty, _
                                 Color.Black)
        End If

        ' disegno del valore del diagramma agli estremi
        sta = G2d.Angolo(cn + G2dVettore.VersoreIx, _
                         cf, _
                         cn)
        ' The labels are rotated by the rod's angle (sta, measured from +x at cn). The start value
        ' sits at cn + drot aligned below-right and the end value at cf + drot aligned below-left.
        AttivaStileTestoSollecitazioni(dis)
        ' Formatted as a force with m_sol_opt.
        stN = UMis.TestoNumeroDaIndice(dN(0), UMis.Dimensione.Forza, UMis.TipoDimensione.Lineare, 1, 0, m_sol_opt)
        dis.AggiungiTesto(cn + drot, _
                          stN, _
                          sta, _
                          G2d.Allineamento.SottoDestra, _
                          String.Empty, _
                          Color.Black)
        ' dN(dN.Length − 1) is the end value, dN(1) here.
        setN = UMis.TestoNumeroDaIndice(dN(dN.Length - 1), UMis.Dimensione.Forza, UMis.TipoDimensione.Lineare, 1, 0, m_sol_opt)
        dis.AggiungiTesto(cf + drot, _
                          setN, _
                          sta, _
                          G2d.Allineamento.SottoSinistra, _
                          String.Empty, _
                          Color.Black)

    End Sub

    ''' <summary>
    ''' Samples N, T and M at nesgm points and draws up to three stacked diagrams: M nearest the
    ''' beam, then T, then N. A hidden diagram, or one whose polygon is Nothing, takes no space.
    ''' </summary>
    Private Sub DisegnaSollecitazioni(ByVal e As Fs2EleTrave, _
                                      ByVal dis As ICadDisegno)

        If e.Nodi(0) Is Nothing OrElse e.Nodi(1) Is Nothing Then
            Exit Sub
        End If

        If m_dim_dso <= 0 Then
            Exit Sub
        End If

        Dim opz As OpzEleTrave = m_opp_etr
        Dim ind As Integer = -1
        Opzioni(e, opz, ind)

        ' Nothing to draw when all three are hidden.
        If opz.NascondiSollecitazioniN AndAlso opz.NascondiSollecitazioniT AndAlso opz.NascondiSollecitazioniM Then
            Exit Sub
        End If

        Dim i As Integer

        Dim cn, cf, cnt, cft As G2dPunto
        cn = e.Nodi(0).Coordinate
        cf = e.Nodi(1).Coordinate

        ' definizione della direzione del diagramma
        Dim dc As G2dVettore = cf - cn
        ' dl is the beam length.
        Dim dl As Double = dc.Modulo
        Dim drot As G2dVettore = dc
        drot.Ruota90a()
        ' drot and dc both have length m_dim_dso.
        drot.Modulo = m_dim_dso
        dc.Modulo = m_dim_dso

        ' determinazione discretizzazione del diagramma
        Dim nesgm As Integer = 2
        Dim divP, divM As Double
        ' Above the step m_dim_pso, the count comes from dl/step and the IEEE remainder dl − step
        ' × round(dl/step), which can be negative. With step 5: dl 12 gives 2.4 and remainder 2 >
        ' 0, so Ceiling gives 3 points (spacing 6). dl 13 gives 2.6 and remainder −2, so CInt
        ' gives 3, plus 1 makes 4 points (spacing 4.33). dl 10 gives remainder 0, so 3 points at
        ' 0, 5 and 10. Otherwise there are 2 points, the ends.
        If dl > m_dim_pso Then
            divP = dl / m_dim_pso
            ' Math.IEEERemainder rounds the quotient to the nearest integer, unlike Mod, which
            ' truncates.
            divM = Math.IEEERemainder(dl, m_dim_pso)
            If divM > 0 Then
                ' A positive remainder means the quotient was rounded down.
                nesgm = CInt(Math.Ceiling(divP))
            Else
                ' CInt rounds to nearest, ties to even.
                nesgm = CInt(divP) + 1
            End If
        End If

        ' array di punti discretizzazione per raggiungere asse x
        Dim co(nesgm - 1) As Double
        ' diagrammi degli sforzi
        Dim dN(nesgm - 1) As Double
        ' All three arrays share the abscissas in co.
        Dim dT(nesgm - 1) As Double
        Dim dM(nesgm - 1) As Double

        ' One Sollecitazioni call per sample gives N, T and M together.
        Dim sls As SdcTernaSol
        For i = 0 To nesgm - 1
            ' co spans 0 to dl inclusive in equal steps; nesgm is at least 2, so the division is
            ' defined.
            co(i) = i * dl / (nesgm - 1)
            sls = e.Sollecitazioni(co(i))
            ' Values within m_sol_pre are zeroed separately for each quantity.
            If Math.Abs(sls.Nor) <= m_sol_pre Then
                dN(i) = 0
            Else
                dN(i) = sls.Nor
            End If
            If Math.Abs(sls.Tag) <= m_sol_pre Then
                dT(i) = 0
            Else
                dT(i) = sls.Tag
            End If
            If Math.Abs(sls.Mom) <= m_sol_pre Then
                dM(i) = 0
            Else
                dM(i) = sls.Mom
            End If
        Next

        ' The first band starts 4 units (0.1 × drot) from the axis.
        cn += drot * 0.1
        cf += drot * 0.1

        ' M comes first, so its band is the closest to the beam.
        If Not opz.NascondiSollecitazioniM Then
            Dim pdM As G2dPoligono = Nothing
            Dim pdMl As G2dPoligono
            Dim stM1, stM2 As String
            Dim staM1 As Double

            cnt = cn
            cft = cf
            ' Moments use the positive extreme: with a maximum M above 0 the baseline moves by max
            ' × cvp_m units. N and T use the negative extreme with cvn.
            If m_dim_gso Then
                ' Mat.FattoriScala was called with True only for moments.
                If m_cal_smax.Mom > 0 Then
                    cnt -= (drot * (m_cal_smax.Mom * m_cal_cvp_m / m_dim_dso))
                    cft -= (drot * (m_cal_smax.Mom * m_cal_cvp_m / m_dim_dso))
                End If
                pdM = G2dPoligono.DiagrammaLineare(cnt, _
                                                   cft, _
                                                   co, _
                                                   dM, _
                                                   m_cal_cvp_m, _
                                                   m_cal_cvn_m, _
                                                   G2d.AllinVert.Centrato)
            Else
                ' Own scale; moments pass True where N and T pass False.
                pdM = G2dPoligono.DiagrammaLineare(cnt, _
                                                   cft, _
                                                   co, _
                                                   dM, _
                                                   m_dim_dso, _
                                                   True, _
                                                   G2d.AllinVert.Positivo)
            End If

            ' The band, the diagram and the labels are all drawn only for a non-Nothing polygon.
            If pdM IsNot Nothing Then
                AttivaStileTrattoSollecitazioni(dis)
                AttivaStileRetinoSollecitazioni(dis)

                ' The background band has the same shape as in the rod overload, height m_dim_dso.
                pdMl = New G2dPoligono(4)
                pdMl.Vertice(0) = cn
                pdMl.Vertice(1) = cf
                pdMl.Vertice(2) = cf + drot
                pdMl.Vertice(3) = cn + drot
                dis.AggiungiPoligono(pdMl, _
                                     String.Empty, _
                                     Color.Black)

                ' The M styles are activated right before the diagram, after the band.
                AttivaStileTrattoSollecitazioniM(dis)
                AttivaStileRetinoSollecitazioniM(dis)

                dis.AggiungiPoligono(pdM, _
                                     String.Empty, _
                                     Color.Black)

                ' disegno del valore del diagramma agli estremi
                staM1 = G2d.Angolo(cn + G2dVettore.VersoreIx, _
                                   cf, _
                                   cn)
                ' The label angle is the beam's direction.
                AttivaStileTestoSollecitazioni(dis)
                ' Moment labels use Dimensione.Momento; T and N use Forza.
                stM1 = UMis.TestoNumeroDaIndice(dM(0), UMis.Dimensione.Momento, UMis.TipoDimensione.Lineare, 1, 0, m_sol_opt)
                dis.AggiungiTesto(cn + drot, _
                                  stM1, _
                                  staM1, _
                                  G2d.Allineamento.SottoDestra, _
                                  String.Empty, _
                                  Color.Black)
                stM2 = UMis.TestoNumeroDaIndice(dM(dM.Length - 1), UMis.Dimensione.Momento, UMis.TipoDimensione.Lineare, 1, 0, m_sol_opt)
                dis.AggiungiTesto(cf + drot, _
                                  stM2, _
                                  staM1, _
                                  G2d.Allineamento.SottoSinistra, _
                                  String.Empty, _
                                  Color.Black)

                ' The next diagram starts 1.1 × drot (44 units) further out, and only after a
                ' drawn diagram.
                cn += drot * 1.1
                cf += drot * 1.1
            End If
        End If

        ' Shear sits in the second band when M was drawn, otherwise in the first.
        If Not opz.NascondiSollecitazioniT Then
            Dim pdT As G2dPoligono = Nothing
            Dim pdTl As G2dPoligono
            Dim stT1, stT2 As String
            Dim staT1 As Double

            cnt = cn
            cft = cf
            If m_dim_gso Then
                ' T, like N, shifts by the negative extreme with cvn_t.
                If m_cal_smin.Tag < 0 Then
                    cnt -= (drot * (m_cal_smin.Tag * m_cal_cvn_t / m_dim_dso))
                    cft -= (drot * (m_cal_smin.Tag * m_cal_cvn_t / m_dim_dso))
                End If
                pdT = G2dPoligono.DiagrammaLineare(cnt, _
                                                   cft, _
                                                   co, _
                                                   dT, _
                                                   m_cal_cvp_t, _
                                                   m_cal_cvn_t, _
                                                   G2d.AllinVert.Centrato)
            Else
                ' Own scale for T.
                pdT = G2dPoligono.DiagrammaLineare(cnt, _
                                                   cft, _
                                                   co, _
                                                   dT, _
                                                   m_dim_dso, _
                                                   False, _
                                                   G2d.AllinVert.Positivo)
            End If

            ' As for M, nothing is drawn when the polygon is Nothing.
            If pdT IsNot Nothing Then
                AttivaStileTrattoSollecitazioni(dis)
                AttivaStileRetinoSollecitazioni(dis)


                pdTl = New G2dPoligono(4)
                pdTl.Vertice(0) = cn
                pdTl.Vertice(1) = cf
                pdTl.Vertice(2) = cf + drot
                pdTl.Vertice(3) = cn + drot
                dis.AggiungiPoligono(pdTl, _
                                     String.Empty, _
                                     Color.Black)

                AttivaStileTrattoSollecitazioniT(dis)
                AttivaStileRetinoSollecitazioniT(dis)
                dis.AggiungiPoligono(pdT, _
                                     String.Empty, _
                                     Color.Black)

                ' disegno del valore del diagramma agli estremi
                staT1 = G2d.Angolo(cn + G2dVettore.VersoreIx, _
                                   cf, _
                                   cn)
                AttivaStileTestoSollecitazioni(dis)
                stT1 = UMis.TestoNumeroDaIndice(dT(0), UMis.Dimensione.Forza, UMis.TipoDimensione.Lineare, 1, 0, m_sol_opt)
                dis.AggiungiTesto(cn + drot, _
                                  stT1, _
                                  staT1, _
                                  G2d.Allineamento.SottoDestra, _
                                  String.Empty, _
                                  Color.Black)
                stT2 = UMis.TestoNumeroDaIndice(dT(dT.Length - 1), UMis.Dimensione.Forza, UMis.TipoDimensione.Lineare, 1, 0, m_sol_opt)
                dis.AggiungiTesto(cf + drot, _
                                  stT2, _
                                  staT1, _
                                  G2d.Allineamento.SottoSinistra, _
                                  String.Empty, _
                                  Color.Black)

                cn += drot * 1.1
                cf += drot * 1.1
            End If
        End If

        ' N is the outermost of the three diagrams.
        If Not opz.NascondiSollecitazioniN Then
            Dim pdN As G2dPoligono = Nothing
            Dim pdNl As G2dPoligono
            Dim stN1, stN2 As String
            Dim staN1 As Double

            cnt = cn
            cft = cf
            If m_dim_gso Then
                ' Same baseline shift as for N on rods.
                If m_cal_smin.Nor < 0 Then
                    cnt -= (drot * (m_cal_smin.Nor * m_cal_cvn_n / m_dim_dso))
                    cft -= (drot * (m_cal_smin.Nor * m_cal_cvn_n / m_dim_dso))
                End If
                pdN = G2dPoligono.DiagrammaLineare(cnt, _
                                                   cft, _
                                                   co, _
                                                   dN, _
                                                   m_cal_cvp_n, _
                                                   m_cal_cvn_n, _
                                                   G2d.AllinVert.Centrato)
            Else
                pdN = G2dPoligono.DiagrammaLineare(cnt, _
                                                   cft, _
                                                   co, _
                                                   dN, _
                                                   m_dim_dso, _
                                                   False, _
                                                   G2d.AllinVert.Positivo)
            End If

            ' Band, diagram and labels as for the other quantities.
            If pdN IsNot Nothing Then
                AttivaStileTrattoSollecitazioni(dis)
                AttivaStileRetinoSollecitazioni(dis)

                pdNl = New G2dPoligono(4)
                pdNl.Vertice(0) = cn
                pdNl.Vertice(1) = cf
                pdNl.Vertice(2) = cf + drot
                pdNl.Vertice(3) = cn + drot
                dis.AggiungiPoligono(pdNl, _
                                     String.Empty, _
                                     Color.Black)

                AttivaStileTrattoSollecitazioniN(dis)
                AttivaStileRetinoSollecitazioniN(dis)
                dis.AggiungiPoligono(pdN, _
                                     String.Empty, _
                                     Color.Black)

                ' disegno del valore del diagramma agli estremi
                staN1 = G2d.Angolo(cn + G2dVettore.VersoreIx, _
                                   cf, _
                                   cn)
                AttivaStileTestoSollecitazioni(dis)
                stN1 = UMis.TestoNumeroDaIndice(dN(0), UMis.Dimensione.Forza, UMis.TipoDimensione.Lineare, 1, 0, m_sol_opt)
                dis.AggiungiTesto(cn + drot, _
                                  stN1, _
                                  staN1, _
                                  G2d.Allineamento.SottoDestra, _
                                  String.Empty, _
                                  Color.Black)
                stN2 = UMis.TestoNumeroDaIndice(dN(dN.Length - 1), UMis.Dimensione.Forza, UMis.TipoDimensione.Lineare, 1, 0, m_sol_opt)
                dis.AggiungiTesto(cf + drot, _
                                  stN2, _
                                  staN1, _
                                  G2d.Allineamento.SottoSinistra, _
                                  String.Empty, _
                                  Color.Black)

                ' The final shift is kept for symmetry; no further diagram follows.
                cn += drot * 1.1
                cf += drot * 1.1
            End If
        End If

    End Sub

    ''' <summary>
    ''' Same sampling, stacking and scaling as the beam overload, for Winkler beams with their own
    ''' options.
    ''' </summary>
    Private Sub DisegnaSollecitazioni(ByVal e As Fs2EleTraveWinkler, _
                                      ByVal dis As ICadDisegno)

        If e.Nodi(0) Is Nothing OrElse e.Nodi(1) Is Nothing Then
            Exit Sub
        End If

        If m_dim_dso <= 0 Then
            Exit Sub
        End If

        Dim opz As OpzEleTraveWinkler = m_opp_etw
        Dim ind As Integer = -1
        Opzioni(e, opz, ind)

        ' All three hidden means nothing to draw.
        If opz.NascondiSollecitazioniN AndAlso opz.NascondiSollecitazioniT AndAlso opz.NascondiSollecitazioniM Then
            Exit Sub
        End If

        Dim i As Integer

        Dim cn, cf, cnt, cft As G2dPunto
        cn = e.Nodi(0).Coordinate
        cf = e.Nodi(1).Coordinate

        ' definizione della direzione del diagramma
        Dim dc As G2dVettore = cf - cn
        Dim dl As Double = dc.Modulo
        Dim drot As G2dVettore = dc
        drot.Ruota90a()
        drot.Modulo = m_dim_dso
        dc.Modulo = m_dim_dso

        ' determinazione discretizzazione del diagramma
        Dim nesgm As Integer = 2
        Dim divP, divM As Double
        ' The sample count follows the same rule as for beams (step 5, length 13 gives 4 points).
        If dl > m_dim_pso Then
            divP = dl / m_dim_pso
            divM = Math.IEEERemainder(dl, m_dim_pso)
            If divM > 0 Then
                nesgm = CInt(Math.Ceiling(divP))
            Else
                nesgm = CInt(divP) + 1
            End If
        End If

        ' array di punti discretizzazione per raggiungere asse x
        Dim co(nesgm - 1) As Double
        ' diagrammi degli sforzi
        Dim dN(nesgm - 1) As Double
        Dim dT(nesgm - 1) As Double
        Dim dM(nesgm - 1) As Double

        Dim sls As SdcTernaSol
        For i = 0 To nesgm - 1
            ' Equally spaced abscissas from 0 to dl.
            co(i) = i * dl / (nesgm - 1)
            sls = e.Sollecitazioni(co(i))
            If Math.Abs(sls.Nor) <= m_sol_pre Then
                dN(i) = 0
            Else
                dN(i) = sls.Nor
            End If
            If Math.Abs(sls.Tag) <= m_sol_pre Then
                dT(i) = 0
            Else
                dT(i) = sls.Tag
            End If
            If Math.Abs(sls.Mom) <= m_sol_pre Then
                dM(i) = 0
            Else
                dM(i) = sls.Mom
            End If
        Next

        cn += drot * 0.1
        cf += drot * 0.1

        ' M first, nearest the element.
        If Not opz.NascondiSollecitazioniM Then
            Dim pdM As G2dPoligono = Nothing
            Dim pdMl As G2dPoligono
            Dim stM1, stM2 As String
            Dim staM1 As Double

            cnt = cn
            cft = cf
            If m_dim_gso Then
                ' Positive moment extreme with cvp_m, as for beams.
                If m_cal_smax.Mom > 0 Then
                    cnt -= (drot * (m_cal_smax.Mom * m_cal_cvp_m / m_dim_dso))
                    cft -= (drot * (m_cal_smax.Mom * m_cal_cvp_m / m_dim_dso))
                End If
                pdM = G2dPoligono.DiagrammaLineare(cnt, _
                                                   cft, _
                                                   co, _
                                                   dM, _
                                                   m_cal_cvp_m, _
                                                   m_cal_cvn_m, _
                                                   G2d.AllinVert.Centrato)
            Else
                pdM = G2dPoligono.DiagrammaLineare(cnt, _
                                                   cft, _
                                                   co, _
                                                   dM, _
                                                   m_dim_dso, _
                                                   True, _
                                                   G2d.AllinVert.Positivo)
            End If

            ' Only a drawn diagram adds its band, labels and stacking shift.
            If pdM IsNot Nothing Then
                AttivaStileTrattoSollecitazioni(dis)
                AttivaStileRetinoSollecitazioni(dis)

                pdMl = New G2dPoligono(4)
                pdMl.Vertice(0) = cn
                pdMl.Vertice(1) = cf
                pdMl.Vertice(2) = cf + drot
                pdMl.Vertice(3) = cn + drot
                dis.AggiungiPoligono(pdMl, _
                                     String.Empty, _
                                     Color.Black)

                AttivaStileTrattoSollecitazioniM(dis)
                AttivaStileRetinoSollecitazioniM(dis)

                dis.AggiungiPoligono(pdM, _
                                     String.Empty, _
                                     Color.Black)

                ' disegno del valore del diagramma agli estremi
                staM1 = G2d.Angolo(cn + G2dVettore.VersoreIx, _
                                   cf, _
                                   cn)
                AttivaStileTestoSollecitazioni(dis)
                stM1 = UMis.TestoNumeroDaIndice(dM(0), UMis.Dimensione.Momento, UMis.TipoDimensione.Lineare, 1, 0, m_sol_opt)
                dis.AggiungiTesto(cn + drot, _
                                  stM1, _
                                  staM1, _
                                  G2d.Allineamento.SottoDestra, _
                                  String.Empty, _
                                  Color.Black)
                stM2 = UMis.TestoNumeroDaIndice(dM(dM.Length - 1), UMis.Dimensione.Momento, UMis.TipoDimensione.Lineare, 1, 0, m_sol_opt)
                dis.AggiungiTesto(cf + drot, _
                                  stM2, _
                                  staM1, _
                                  G2d.Allineamento.SottoSinistra, _
                                  String.Empty, _
                                  Color.Black)

                cn += drot * 1.1
                cf += drot * 1.1
            End If
        End If

        ' T second.
        If Not opz.NascondiSollecitazioniT Then
            Dim pdT As G2dPoligono = Nothing
            Dim pdTl As G2dPoligono
            Dim stT1, stT2 As String
            Dim staT1 As Double

            cnt = cn
            cft = cf
            If m_dim_gso Then
                ' Negative shear extreme with cvn_t.
                If m_cal_smin.Tag < 0 Then
                    cnt -= (drot * (m_cal_smin.Tag * m_cal_cvn_t / m_dim_dso))
                    cft -= (drot * (m_cal_smin.Tag * m_cal_cvn_t / m_dim_dso))
                End If
                pdT = G2dPoligono.DiagrammaLineare(cnt, _
                                                   cft, _
                                                   co, _
                                                   dT, _
                                                   m_cal_cvp_t, _
                                                   m_cal_cvn_t, _
                                                   G2d.AllinVert.Centrato)
            Else
                pdT = G2dPoligono.DiagrammaLineare(cnt, _
                                                   cft, _
                                                   co, _
                                                   dT, _
                                                   m_dim_dso, _
                                                   False, _
                                                   G2d.AllinVert.Positivo)
            End If

            ' Band then diagram, each with its own styles.
            If pdT IsNot Nothing Then
                AttivaStileTrattoSollecitazioni(dis)
                AttivaStileRetinoSollecitazioni(dis)

                pdTl = New G2dPoligono(4)
                pdTl.Vertice(0) = cn
                pdTl.Vertice(1) = cf
                pdTl.Vertice(2) = cf + drot
                pdTl.Vertice(3) = cn + drot
                dis.AggiungiPoligono(pdTl, _
                                     String.Empty, _
                                     Color.Black)

                AttivaStileTrattoSollecitazioniT(dis)
                AttivaStileRetinoSollecitazioniT(dis)

                dis.AggiungiPoligono(pdT, _
                                     String.Empty, _
                                     Color.Black)

                ' disegno del valore del diagramma agli estremi
                staT1 = G2d.Angolo(cn + G2dVettore.VersoreIx, _
                                   cf, _
                                   cn)
                AttivaStileTestoSollecitazioni(dis)
                stT1 = UMis.TestoNumeroDaIndice(dT(0), UMis.Dimensione.Forza, UMis.TipoDimensione.Lineare, 1, 0, m_sol_opt)
                dis.AggiungiTesto(cn + drot, _
                                  stT1, _
                                  staT1, _
                                  G2d.Allineamento.SottoDestra, _
                                  String.Empty, _
                                  Color.Black)
                stT2 = UMis.TestoNumeroDaIndice(dT(dT.Length - 1), UMis.Dimensione.Forza, UMis.TipoDimensione.Lineare, 1, 0, m_sol_opt)
                dis.AggiungiTesto(cf + drot, _
                                  stT2, _
                                  staT1, _
                                  G2d.Allineamento.SottoSinistra, _
                                  String.Empty, _
                                  Color.Black)

                cn += drot * 1.1
                cf += drot * 1.1
            End If
        End If

        ' N last.
        If Not opz.NascondiSollecitazioniN Then
            Dim pdN As G2dPoligono = Nothing
            Dim pdNl As G2dPoligono
            Dim stN1, stN2 As String
            Dim staN1 As Double

            cnt = cn
            cft = cf
            If m_dim_gso Then
                ' Negative N extreme with cvn_n.
                If m_cal_smin.Nor < 0 Then
                    cnt -= (drot * (m_cal_smin.Nor * m_cal_cvn_n / m_dim_dso))
                    cft -= (drot * (m_cal_smin.Nor * m_cal_cvn_n / m_dim_dso))
                End If
                pdN = G2dPoligono.DiagrammaLineare(cnt, _
                                                   cft, _
                                                   co, _
                                                   dN, _
                                                   m_cal_cvp_n, _
                                                   m_cal_cvn_n, _
                                                   G2d.AllinVert.Centrato)
            Else
                pdN = G2dPoligono.DiagrammaLineare(cnt, _
                                                   cft, _
                                                   co, _
                                                   dN, _
                                                   m_dim_dso, _
                                                   False, _
                                                   G2d.AllinVert.Positivo)
            End If

            ' Band, then diagram, then labels.
            If pdN IsNot Nothing Then
                AttivaStileTrattoSollecitazioni(dis)
                AttivaStileRetinoSollecitazioni(dis)

                pdNl = New G2dPoligono(4)
                pdNl.Vertice(0) = cn
                pdNl.Vertice(1) = cf
                pdNl.Vertice(2) = cf + drot
                pdNl.Vertice(3) = cn + drot
                dis.AggiungiPoligono(pdNl, _
                                     String.Empty, _
                                     Color.Black)

                AttivaStileTrattoSollecitazioniN(dis)
                AttivaStileRetinoSollecitazioniN(dis)

                dis.AggiungiPoligono(pdN, _
                                     String.Empty, _
                                     Color.Black)

                ' disegno del valore del diagramma agli estremi
                staN1 = G2d.Angolo(cn + G2dVettore.VersoreIx, _
                                   cf, _
                                   cn)
                AttivaStileTestoSollecitazioni(dis)
                stN1 = UMis.TestoNumeroDaIndice(dN(0), UMis.Dimensione.Forza, UMis.TipoDimensione.Lineare, 1, 0, m_sol_opt)
                dis.AggiungiTesto(cn + drot, _
                                  stN1, _
                                  staN1, _
                                  G2d.Allineamento.SottoDestra, _
                                  String.Empty, _
                                  Color.Black)
                stN2 = UMis.TestoNumeroDaIndice(dN(dN.Length - 1), UMis.Dimensione.Forza, UMis.TipoDimensione.Lineare, 1, 0, m_sol_opt)
                dis.AggiungiTesto(cf + drot, _
                                  stN2, _
                                  staN1, _
                                  G2d.Allineamento.SottoSinistra, _
                                  String.Empty, _
                                  Color.Black)

                ' The final shift, as in the beam overload.
                cn += drot * 1.1
                cf += drot * 1.1
            End If
        End If

    End Sub

#End Region

#Region " Private Metodi di rappresentazione deformata "

    ''' <summary>
    ''' A circle of size m_dim_nod at the node moved by its displacements times m_dim_cde. With
    ''' 10000, a displacement of 0.0015 in x moves it 15 units.
    ''' </summary>
    Private Sub DisegnaDeformata(ByVal n As Fs2Nodo, _
                                 ByVal dis As ICadDisegno)

        Dim opz As OpzNodo = m_opp_nod
        Dim ind As Integer = -1
        Opzioni(n, opz, ind)

        ' The deformed-shape line style, then the hatch at index 1.
        AttivaStileTrattoSollecitazioniDefo(dis)
        ' The same index-1 hatch used for rotation-free symbols.
        dis.Stili.AttivaStileRetino(1)

        ' Displaced position: the coordinates plus SpostamentoX and SpostamentoY scaled by the
        ' coefficient.
        Dim cn As G2dPunto = n.Coordinate
        cn.x += n.SpostamentoX * m_dim_cde
        cn.y += n.SpostamentoY * m_dim_cde

        dis.AggiungiCerchio(cn, _
                            m_dim_nod, _
                            String.Empty, _
                            Color.Black)

    End Sub

    ''' <summary>
    ''' A polyline through nsgm points from PuntoSuAsta(s, coefficient), with s from 0 to dl. The
    ''' step is m_dim_pde with the same count rule as the diagrams (default 5: a rod of length 12
    ''' gives 3 points).
    ''' </summary>
    Private Sub DisegnaDeformata(ByVal e As Fs2EleAstaBase, _
                                 ByVal dis As ICadDisegno)

        If e.Nodi(0) Is Nothing OrElse e.Nodi(1) Is Nothing Then
            Exit Sub
        End If

        Dim opz As OpzEleAsta = m_opp_eas
        Dim ind As Integer = -1
        Opzioni(e, opz, ind)

        AttivaStileTrattoSollecitazioniDefo(dis)

        Dim i As Integer
        Dim cn, cf As G2dPunto
        cn = e.Nodi(0).Coordinate
        cf = e.Nodi(1).Coordinate

        ' The length between the undeformed nodes.
        Dim dl As Double = (cf - cn).Modulo
        Dim nsgm As Integer = 2
        ' Rods no longer than the step use the two ends only.
        If dl > m_dim_pde Then
            Dim divP As Double = dl / m_dim_pde
            Dim divM As Double = Math.IEEERemainder(dl, m_dim_pde)
            If divM > 0 Then
                nsgm = CInt(Math.Ceiling(divP))
            Else
                nsgm = CInt(divP) + 1
            End If
        End If
        ' A polyline sized to the sample count.
        Dim pll As New G2dPolilinea(nsgm)
        ' The ends are set explicitly. The loop fills the interior points 1 to nsgm − 2 and does
        ' not run when nsgm is 2.
        pll.Vertice(0) = e.PuntoSuAsta(0, m_dim_cde)
        For i = 1 To nsgm - 2
            pll.Vertice(i) = e.PuntoSuAsta(i * dl / (nsgm - 1), m_dim_cde)
        Next
        ' The last point is at the full length dl.
        pll.Vertice(nsgm - 1) = e.PuntoSuAsta(dl, m_dim_cde)
        dis.AggiungiPolilinea(pll, _
                              String.Empty, _
                              Color.Black)

    End Sub

    ''' <summary>
    ''' The same sampling for beams, with points from PuntoSuTrave.
    ''' </summary>
    Private Sub DisegnaDeformata(ByVal e As Fs2EleTrave, _
                                 ByVal dis As ICadDisegno)

        If e.Nodi(0) Is Nothing OrElse e.Nodi(1) Is Nothing Then
            Exit Sub
        End If

        Dim opz As OpzEleTrave = m_opp_etr
        Dim ind As Integer = -1
        Opzioni(e, opz, ind)

        AttivaStileTrattoSollecitazioniDefo(dis)

        Dim i As Integer
        Dim cn, cf As G2dPunto
        cn = e.Nodi(0).Coordinate
        cf = e.Nodi(1).Coordinate

        ' lunghezza dell'elemento
        Dim dl As Double = (cf - cn).Modulo

        ' determinazione discretizzazione della deformata
        Dim nsgm As Integer = 2
        ' The beam sample count uses the deformation step, not the diagram step.
        If dl > m_dim_pde Then
            Dim divP As Double = dl / m_dim_pde
            Dim divM As Double = Math.IEEERemainder(dl, m_dim_pde)
            If divM > 0 Then
                nsgm = CInt(Math.Ceiling(divP))
            Else
                nsgm = CInt(divP) + 1
            End If
        End If
        ' Endpoints come from PuntoSuTrave at 0 and dl.
        Dim pll As New G2dPolilinea(nsgm)
        pll.Vertice(0) = e.PuntoSuTrave(0, m_dim_cde)
        For i = 1 To nsgm - 2
            pll.Vertice(i) = e.PuntoSuTrave(i * dl / (nsgm - 1), m_dim_cde)
        Next
        pll.Vertice(nsgm - 1) = e.PuntoSuTrave(dl, m_dim_cde)
        dis.AggiungiPolilinea(pll, _
                              String.Empty, _
                              Color.Black)

    End Sub

    ''' <summary>
    ''' The same scheme for Winkler beams.
    ''' </summary>
    Private Sub DisegnaDeformata(ByVal e As Fs2EleTraveWinkler, _
                                 ByVal dis As ICadDisegno)

        If e.Nodi(0) Is Nothing OrElse e.Nodi(1) Is Nothing Then
            Exit Sub
        End If

        Dim opz As OpzEleTraveWinkler = m_opp_etw
        Dim ind As Integer = -1
        Opzioni(e, opz, ind)

        AttivaStileTrattoSollecitazioniDefo(dis)

        Dim i As Integer
        Dim cn, cf As G2dPunto
        cn = e.Nodi(0).Coordinate
        cf = e.Nodi(1).Coordinate

        ' lunghezza dell'elemento
        Dim dl As Double = (cf - cn).Modulo

        ' determinazione discretizzazione della deformata
        Dim nsgm As Integer = 2
        ' Same count rule as above.
        If dl > m_dim_pde Then
            Dim divP As Double = dl / m_dim_pde
            Dim divM As Double = Math.IEEERemainder(dl, m_dim_pde)
            If divM > 0 Then
                nsgm = CInt(Math.Ceiling(divP))
            Else
                nsgm = CInt(divP) + 1
            End If
        End If
        ' nsgm points in all.
        Dim pll As New G2dPolilinea(nsgm)
        pll.Vertice(0) = e.PuntoSuTrave(0, m_dim_cde)
        For i = 1 To nsgm - 2
            pll.Vertice(i) = e.PuntoSuTrave(i * dl / (nsgm - 1), m_dim_cde)
        Next
        pll.Vertice(nsgm - 1) = e.PuntoSuTrave(dl, m_dim_cde)
        dis.AggiungiPolilinea(pll, _
                              String.Empty, _
                              Color.Black)

    End Sub

#End Region

#Region " Private Metodi di rappresentazione delle reazioni "

    ''' <summary>
    ''' Only nodes with at least one constraint. A force arrow from Fx and Fy is drawn at the node
    ''' when either is non-zero, and a couple symbol when Cz is non-zero.
    ''' </summary>
    Private Sub DisegnaReazioni(ByVal n As Fs2Nodo, _
                                ByVal dis As ICadDisegno)

        ' NumeroVincoli of 0 or less means no reactions.
        If n.NumeroVincoli <= 0 Then
            Exit Sub
        End If

        Dim opz As OpzNodo = m_opp_nod
        Dim ind As Integer = -1
        Opzioni(n, opz, ind)

        ' The node options decide, independently, whether forces and couples show.
        If Not opz.NascondiReazioniForze Then
            AttivaStileVettoreReazioniForze(dis)

            ' The arrow appears when any component is non-zero; its length is fixed by the vector
            ' style.
            If n.ReazioneFx <> 0 OrElse n.ReazioneFy <> 0 Then
                Dim cn As G2dPunto = n.Coordinate
                Dim vett As New G2dVettore(n.ReazioneFx, _
                                           n.ReazioneFy)
                dis.AggiungiVettore(cn, _
                                    vett, _
                                    False, _
                                    G2d.Allineamento.SopraCentro, _
                                    String.Empty, _
                                    Color.Black)

            End If
        End If

        ' As for applied couples, the three styles must be active before DisegnaCoppia reads their
        ' indices.
        If Not opz.NascondiReazioniCoppie Then
            AttivaStileTrattoReazioniCoppie(dis)
            AttivaStileRetinoReazioniCoppie(dis)
            AttivaStileTestoReazioni(dis)

            ' Size 0.75 × m_dim_cco, 15 by default.
            If n.ReazioneCz <> 0 Then
                Dim cn As G2dPunto = n.Coordinate
                CadDisegniStandard.DisegnaCoppia(cn, _
                                                 n.ReazioneCz, _
                                                 0.75 * m_dim_cco, _
                                                 dis, _
                                                 dis.Stili.StileTrattoAttivo.Indice, _
                                                 dis.Stili.StileRetinoAttivo.Indice, _
                                                 dis.Stili.StileTestoAttivo.Indice, _
                                                 UMis.UnitaCoppia.Nm)
            End If

        End If

    End Sub

    ''' <summary>
    ''' Needs the first node and at least one constrained direction. The reactions are drawn at the
    ''' spring's node, not at its lower end, where the support symbol sits.
    ''' </summary>
    Private Sub DisegnaReazioni(ByVal e As Fs2EleMollaBase, _
                                ByVal dis As ICadDisegno)

        ' A spring with no fixed direction has no reactions to show.
        If e.Nodi(0) Is Nothing OrElse _
           Not (e.VincolaTx OrElse e.VincolaTy OrElse e.VincolaRz) Then
            Exit Sub
        End If

        Dim opz As OpzEleMolla = m_opp_emo
        Dim ind As Integer = -1
        Opzioni(e, opz, ind)

        ' The spring options control forces and couples separately.
        If Not opz.NascondiReazioniForze Then
            AttivaStileVettoreReazioniForze(dis)

            If e.ReazioneFx <> 0 OrElse e.ReazioneFy <> 0 Then
                ' The arrow starts at the node position.
                Dim cn As G2dPunto = e.Nodi(0).Coordinate
                Dim vett As New G2dVettore(e.ReazioneFx, _
                                           e.ReazioneFy)
                dis.AggiungiVettore(cn, _
                                    vett, _
                                    False, _
                                    G2d.Allineamento.SopraCentro, _
                                    String.Empty, _
                                    Color.Black)

            End If
        End If

        ' The style order here matches the node version.
        If Not opz.NascondiReazioniCoppie Then
            AttivaStileTrattoReazioniCoppie(dis)
            AttivaStileRetinoReazioniCoppie(dis)
            AttivaStileTestoReazioni(dis)

            If e.ReazioneCz <> 0 Then
                ' The couple is centred on the spring's node.
                Dim cn As G2dPunto = e.Nodi(0).Coordinate
                CadDisegniStandard.DisegnaCoppia(cn, _
                                                 e.ReazioneCz, _
                                                 0.75 * m_dim_cco, _
                                                 dis, _
                                                 dis.Stili.StileTrattoAttivo.Indice, _
                                                 dis.Stili.StileRetinoAttivo.Indice, _
                                                 dis.Stili.StileTestoAttivo.Indice, _
                                                 UMis.UnitaCoppia.Nm)
            End If

        End If

    End Sub

#End Region

#Region " Private Metodi Calcolo "

    ''' <summary>
    ''' Resets min/max, scans rods, beams, Winkler beams and non-linear rods, then derives the scale
    ''' factors for each quantity. solovis True, as Disegna passes, skips quantities hidden by an
    ''' element's options, so the scale fits only what is drawn.
    ''' </summary>
    Private Sub CalcolaSollecitazioniMinMax(ByVal m As Fs2Modello, _
                                            ByVal solovis As Boolean)

        ' Clears the extremes left by the previous draw.
        m_cal_smin.Azzera()
        m_cal_smax.Azzera()

        Dim ie, it, ik, io As Integer

        ' aste
        For ie = 0 To m.NumeroEleAsta - 1
            ' Each overload updates m_cal_smin and m_cal_smax in place.
            CalcolaSollecitazioniMinMax(m.EleAsta(ie), _
                                        solovis)
        Next
        ' travi
        For it = 0 To m.NumeroEleTrave - 1
            ' Beams contribute all three quantities.
            CalcolaSollecitazioniMinMax(m.EleTrave(it), _
                                        solovis)
        Next
        ' travi su suolo elastico
        For ik = 0 To m.NumeroEleTraveWinkler - 1
            CalcolaSollecitazioniMinMax(m.EleTraveWinkler(ik), _
                                        solovis)
        Next
        ' aste non lineari
        For io = 0 To m.NumeroEleAstaNonLin - 1
            ' Non-linear rods go through the Fs2EleAstaBase overload.
            CalcolaSollecitazioniMinMax(m.EleAstaNonLin(io), _
                                        solovis)
        Next

        ' calcolo fattori di scala
        m_cal_cvn_n = 0.0
        ' The factors are zeroed before FattoriScala writes them through its last two arguments.
        m_cal_cvp_n = 0.0
        m_cal_cvn_t = 0.0
        m_cal_cvp_t = 0.0
        m_cal_cvn_m = 0.0
        m_cal_cvp_m = 0.0
        ' Each call gets the minimum, the maximum and the band height m_dim_dso; the results are
        ' read as cvn_* and cvp_*.
        Mat.FattoriScala(m_cal_smin.Nor, _
                         m_cal_smax.Nor, _
                         m_dim_dso, _
                         False, _
                         m_cal_cvn_n, _
                         m_cal_cvp_n)
        ' Shear factors, with the same False flag as N.
        Mat.FattoriScala(m_cal_smin.Tag, _
                         m_cal_smax.Tag, _
                         m_dim_dso, _
                         False, _
                         m_cal_cvn_t, _
                         m_cal_cvp_t)
        ' Moments pass True, the only quantity that does.
        Mat.FattoriScala(m_cal_smin.Mom, _
                         m_cal_smax.Mom, _
                         m_dim_dso, _
                         True, _
                         m_cal_cvn_m, _
                         m_cal_cvp_m)

    End Sub

    ''' <summary>
    ''' Rods contribute N at both ends only, matching the two-point rod diagram.
    ''' </summary>
    Private Sub CalcolaSollecitazioniMinMax(ByVal e As Fs2EleAstaBase, _
                                            ByVal solovis As Boolean)

        ' Elements without both nodes are left out, as in drawing.
        If e.Nodi(0) Is Nothing OrElse e.Nodi(1) Is Nothing Then
            Exit Sub
        End If

        Dim opz As OpzEleAsta = m_opp_eas
        Dim ind As Integer = -1
        Opzioni(e, opz, ind)

        ' With solovis set, a rod whose N is hidden adds nothing.
        If solovis AndAlso opz.NascondiSollecitazioniN Then
            Exit Sub
        End If

        Dim cn, cf As G2dPunto
        cn = e.Nodi(0).Coordinate
        cf = e.Nodi(1).Coordinate

        ' lunghezza dell'elemento
        Dim dl As Double = (cf - cn).Modulo
        Dim v0, vd As Double
        ' Both end values are zeroed when within m_sol_pre.
        v0 = e.Sollecitazione(0)
        If Math.Abs(v0) <= m_sol_pre Then
            v0 = 0
        End If
        vd = e.Sollecitazione(dl)
        If Math.Abs(vd) <= m_sol_pre Then
            vd = 0
        End If

        ' ricerca del minimo/massimo (sforzo normale)
        m_cal_smin.Nor = Math.Min(m_cal_smin.Nor, v0)
        ' Math.Min and Math.Max fold the value into the running extremes.
        m_cal_smax.Nor = Math.Max(m_cal_smax.Nor, v0)
        m_cal_smin.Nor = Math.Min(m_cal_smin.Nor, vd)
        m_cal_smax.Nor = Math.Max(m_cal_smax.Nor, vd)

    End Sub

    ''' <summary>
    ''' Uses the same sampling as DisegnaSollecitazioni (m_dim_pso), so the extremes are taken at
    ''' the drawn points.
    ''' </summary>
    Private Sub CalcolaSollecitazioniMinMax(ByVal e As Fs2EleTrave, _
                                            ByVal solovis As Boolean)

        If e.Nodi(0) Is Nothing OrElse e.Nodi(1) Is Nothing Then
            Exit Sub
        End If

        Dim opz As OpzEleTrave = m_opp_etr
        Dim ind As Integer = -1
        Opzioni(e, opz, ind)

        ' The beam is skipped only when all three diagrams are hidden.
        If solovis AndAlso _
           opz.NascondiSollecitazioniM AndAlso _
           opz.NascondiSollecitazioniT AndAlso _
           opz.NascondiSollecitazioniN Then
            Exit Sub
        End If

        Dim i As Integer

        Dim cn, cf As G2dPunto
        cn = e.Nodi(0).Coordinate
        cf = e.Nodi(1).Coordinate

        ' determinazione discretizzazione del diagramma
        Dim dl As Double = (cf - cn).Modulo
        Dim nesgm As Integer = 2
        ' Same count rule: step 5 and length 13 give 4 samples.
        If dl > m_dim_pso Then
            Dim divP As Double = dl / m_dim_pso
            Dim divM As Double = Math.IEEERemainder(dl, m_dim_pso)
            If divM > 0 Then
                nesgm = CInt(Math.Ceiling(divP))
            Else
                nesgm = CInt(divP) + 1
            End If
        End If

        Dim co, vm, vt, vn As Double
        Dim sls As SdcTernaSol
        ' Each sample updates only the quantities that will be drawn.
        For i = 0 To nesgm - 1
            co = i * dl / (nesgm - 1)
            sls = e.Sollecitazioni(co)

            ' ricerca del minimo/massimo (flessione)
            If Not solovis OrElse Not opz.NascondiSollecitazioniM Then
                ' Included unless solovis is set and the M diagram is hidden; with solovis False
                ' every quantity counts.
                vm = sls.Mom
                If Math.Abs(vm) <= m_sol_pre Then
                    vm = 0
                End If
                m_cal_smin.Mom = Math.Min(m_cal_smin.Mom, vm)
                m_cal_smax.Mom = Math.Max(m_cal_smax.Mom, vm)
            End If

            ' ricerca del minimo/massimo (taglio)
            If Not solovis OrElse Not opz.NascondiSollecitazioniT Then
                ' Shear, zeroed when within m_sol_pre.
                vt = sls.Tag
                If Math.Abs(vt) <= m_sol_pre Then
                    vt = 0
                End If
                m_cal_smin.Tag = Math.Min(m_cal_smin.Tag, vt)
                m_cal_smax.Tag = Math.Max(m_cal_smax.Tag, vt)
            End If

            ' ricerca del minimo/massimo (sforzo normale)
            If Not solovis OrElse Not opz.NascondiSollecitazioniN Then
                ' Axial force, zeroed when within m_sol_pre.
                vn = sls.Nor
                If Math.Abs(vn) <= m_sol_pre Then
                    vn = 0
                End If
                m_cal_smin.Nor = Math.Min(m_cal_smin.Nor, vn)
                m_cal_smax.Nor = Math.Max(m_cal_smax.Nor, vn)
            End If

        Next


    End Sub

    ''' <summary>
    ''' Identical scan for Winkler beams with their own options.
    ''' </summary>
    Private Sub CalcolaSollecitazioniMinMax(ByVal e As Fs2EleTraveWinkler, _
                                            ByVal solovis As Boolean)

        If e.Nodi(0) Is Nothing OrElse e.Nodi(1) Is Nothing Then
            Exit Sub
        End If

        Dim opz As OpzEleTraveWinkler = m_opp_etw
        Dim ind As Integer = -1
        Opzioni(e, opz, ind)

        ' All three diagrams hidden skips the element.
        If solovis AndAlso _
           opz.NascondiSollecitazioniM AndAlso _
           opz.NascondiSollecitazioniT AndAlso _
           opz.NascondiSollecitazioniN Then
            Exit Sub
        End If

        Dim i As Integer

        Dim cn, cf As G2dPunto
        cn = e.Nodi(0).Coordinate
        cf = e.Nodi(1).Coordinate

        ' determinazione discretizzazione del diagramma
        Dim dl As Double = (cf - cn).Modulo
        Dim nesgm As Integer = 2
        ' The sample count matches the Winkler diagram drawing.
        If dl > m_dim_pso Then
            Dim divP As Double = dl / m_dim_pso
            Dim divM As Double = Math.IEEERemainder(dl, m_dim_pso)
            If divM > 0 Then
                nesgm = CInt(Math.Ceiling(divP))
            Else
                nesgm = CInt(divP) + 1
            End If
        End If

        Dim co, vm, vt, vn As Double
        Dim sls As SdcTernaSol
        ' Abscissas from 0 to dl in nesgm − 1 equal steps.
        For i = 0 To nesgm - 1
            co = i * dl / (nesgm - 1)
            sls = e.Sollecitazioni(co)

            ' ricerca del minimo/massimo (flessione)
            If Not solovis OrElse Not opz.NascondiSollecitazioniM Then
                ' The moment extreme feeds the baseline shift of the M diagrams.
                vm = sls.Mom
                If Math.Abs(vm) <= m_sol_pre Then
                    vm = 0
                End If
                m_cal_smin.Mom = Math.Min(m_cal_smin.Mom, vm)
                m_cal_smax.Mom = Math.Max(m_cal_smax.Mom, vm)
            End If

            ' ricerca del minimo/massimo (taglio)
            If Not solovis OrElse Not opz.NascondiSollecitazioniT Then
                ' The shear extreme feeds cvn_t and cvp_t.
                vt = sls.Tag
                If Math.Abs(vt) <= m_sol_pre Then
                    vt = 0
                End If
                m_cal_smin.Tag = Math.Min(m_cal_smin.Tag, vt)
                m_cal_smax.Tag = Math.Max(m_cal_smax.Tag, vt)
            End If

            ' ricerca del minimo/massimo (sforzo normale)
            If Not solovis OrElse Not opz.NascondiSollecitazioniN Then
                ' The N extreme feeds the baseline shift of rods and beams alike.
                vn = sls.Nor
                If Math.Abs(vn) <= m_sol_pre Then
                    vn = 0
                End If
                m_cal_smin.Nor = Math.Min(m_cal_smin.Nor, vn)
                m_cal_smax.Nor = Math.Max(m_cal_smax.Nor, vn)
            End If

        Next


    End Sub

#End Region

End Class

#End Region
