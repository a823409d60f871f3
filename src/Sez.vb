' Finds the plane strain of a rectangular section with bars that balances a given axial force Norz
' and moment Momx, once with linear material stiffness for allowable stresses and once with the
' ultimate-state material laws. Each solver alternates a curvature correction from the moment
' residual with an inner loop of axial-strain corrections from the force residual, calling the
' section-reaction routine at every step. A converged plane is stored, together with per-material
' strain and stress extremes, in a SezInsRisVerMNTA or SezInsRisVerMNSLU, which maps a material
' name to its result and also holds the section strain. Both result sets copy deeply, compare
' entry by entry, and write and read themselves as XML in one fixed order: version, count, key and
' value pairs, then the strain.
Option Explicit On
Option Strict On
Option Infer Off
Imports System.Math
Imports System.Xml

Public Module Sez

    ''' <summary>
    ''' Returns False when 500 curvature corrections do not bring both residuals inside tolerance,
    ''' and ris is then left untouched; on success ris receives the strain plane and one entry each
    ''' under cls.Nome and acc.Nome.
    ''' </summary>
    Public Function CalcolaDefoSezRettaTA(ByVal basx As Double, ByVal alty As Double, ByVal afer As SdcInsAreeFerri, _
                                          ByVal cls As ISezVerMomNorClsTA, ByVal acc As ISezVerMomNorBarreTA, _
                                          ByVal Norz As Double, ByVal Momx As Double, ByVal ris As SezInsRisVerMNTA) As Boolean
        Dim tamax_c As Double
        Dim tamax_a As Double
        Dim taAcc As Double
        Dim Afer_res As Double
        Dim Edef_c As Double
        Dim Tens_max_c As Double
        ' The two material objects fill these locals; Edef_c is the stiffness used in every
        ' correction step and taAcc scales each bar against it.
        cls.DatiVerMomNorTA(Tens_max_c, Edef_c)
        acc.DatiVerMomNorTA(tamax_a, tamax_c, taAcc)
        ' Afer_res and Jref become the weighted area and second moment of the section: the value
        ' G2d.MomJRettangolo gives for basx and alty, plus each bar counted taAcc times with its
        ' moment taken about y = 0. For example basx = 0.3, alty = 0.5 and one bar Af = 0.001 with
        ' taAcc = 15 give Afer_res = 0.15 + 0.015 = 0.165.
        Afer_res = basx * alty
        Dim Jref As Double = G2d.MomJRettangolo(basx, alty)
        For i As Integer = 0 To afer.Numero - 1
            Dim Af As Double = afer(i).Area
            Dim yy As Double = afer(i).Y
            Afer_res += Af * taAcc
            Jref += Af * taAcc * yy * yy
        Next

        ' Tolerances scale with the section: Dam is a millionth of Tens_max_c times Afer_res, Dfi
        ' a millionth of the moment that puts Tens_max_c at half the height. With Tens_max_c = 10
        ' and Afer_res = 0.165, Dam = 1.65e-6.
        Dim Dam As Double = 0.000001 * Tens_max_c * Afer_res
        Dim Dfi As Double = 0.000001 * Tens_max_c * Jref / (0.5 * alty)
        Dim k As Integer
        Dim j As Integer
        Dim Defa As Double = 0
        Dim Defk As Double = 0
        Dim N_res As Double
        Dim Mx_res As Double
        ' Each outer pass checks both residuals, corrects Defk by the moment residual over
        ' Jref*Edef_c, then lets the inner loop re-balance the axial force for that curvature;
        ' Defa and Defk start at zero and carry over between passes.
        For j = 0 To 499
            CalcolaReazioneSezRettaTA(basx, alty, Edef_c, afer, Edef_c * taAcc, Defa, Defk, N_res, Mx_res)
            If Abs(Norz - N_res) < Dam And Abs(Momx - Mx_res) < Dfi Then Exit For 'ok
            Defk = Defk + (Momx - Mx_res) / (Jref * Edef_c)
            ' The inner loop stops when the force residual is within Dam or after 100 steps; in
            ' the latter case the outer loop just continues from the last Defa.
            For k = 0 To 99
                CalcolaReazioneSezRettaTA(basx, alty, Edef_c, afer, Edef_c * taAcc, Defa, Defk, N_res, Mx_res)
                If Abs(Norz - N_res) < Dam Then Exit For 'ok
                ' Secant step on the axial strain: a force residual of 1.0 with Afer_res = 0.165
                ' and Edef_c = 30000 raises Defa by 1/4950, about 2.02e-4.
                Defa = Defa + (Norz - N_res) / (Afer_res * Edef_c)
            Next
        Next
        ' When the outer loop runs out without Exit For, j holds 500, so this is the
        ' non-convergence test.
        If j >= 500 Then Return False
        Dim defopia As New SdcDefoPiana(Defa, Defk, 0)
        ris.DefoSezione = defopia
        Dim risCls As New SezRisVerMNTA(cls.Nome)
        risCls.TensioneAmmissibile = Tens_max_c
        ' N_res and Mx_res are reused as the plane's strains at the top edge (y = +alty/2) and
        ' bottom edge (y = -alty/2); the swap leaves the smaller one in N_res.
        N_res = defopia.Defo(0, 0.5 * alty)
        Mx_res = defopia.Defo(0, -0.5 * alty)
        If N_res > Mx_res Then Scambia(N_res, Mx_res)
        risCls.DefoMinima = N_res
        risCls.DefoMassima = Mx_res
        ' Concrete stresses are capped at 0, so only compression shows: strains -0.0005 and 0.0002
        ' with Edef_c = 30000 give -15 and 0.
        risCls.TensioneMinima = Min(N_res * Edef_c, 0)
        risCls.TensioneMassima = Min(Mx_res * Edef_c, 0)
        ris.Aggiungi(cls.Nome, risCls)
        Dim risAcc As New SezRisVerMNTA(acc.Nome)
        risAcc.TensioneAmmissibile = tamax_a
        ' Each bar's strain is read from the plane at its Y and turned into stress with
        ' Edef_c*taAcc; the extremes start from the values a new risAcc holds, so with no bars
        ' those values are what gets stored.
        For i As Integer = 0 To afer.Numero - 1
            N_res = defopia.Defo(0, afer(i).Y)
            Mx_res = N_res * Edef_c * taAcc
            If N_res > risAcc.DefoMassima Then risAcc.DefoMassima = N_res
            If N_res < risAcc.DefoMinima Then risAcc.DefoMinima = N_res
            If Mx_res > risAcc.TensioneMassima Then risAcc.TensioneMassima = Mx_res
            If Mx_res < risAcc.TensioneMinima Then risAcc.TensioneMinima = Mx_res
        Next
        ris.Aggiungi(acc.Nome, risAcc)
        Return True
    End Function
    ''' <summary>Calcola deformazione sezione rettangolare con asse neutro parallelo ad asse Y e verifica
    ''' </summary>
    ''' <remarks>Il centro di rotazione è al centro della sezione</remarks>
    Public Function CalcolaDefoSezRettaSLU(ByVal basx As Double, ByVal alty As Double, ByVal afer As SdcInsAreeFerri, _
                                           ByVal cls As ISezVerMomNorClsSLU, ByVal acc As ISezVerMomNorBarreSLU, _
                                           ByVal Norz As Double, ByVal Momx As Double, ByVal ris As SezInsRisVerMNSLU) As Boolean
        ' cls fills Ecu, Ec2, Lam, fcd and bxfak, acc fills fyd_co, fyd_tr, Esyd, Esu and Emod_a;
        ' they feed every reaction call and the stress laws applied after convergence.
        Dim Ecu As Double
        Dim Ec2 As Double
        Dim Lam As Double
        Dim fcd As Double
        Dim bxfak As Double
        Dim Esu As Double
        Dim Esyd As Double
        Dim fyd_tr As Double
        Dim fyd_co As Double
        Dim Emod_a As Double
        cls.DatiVerMomNorSLU(Ecu, Ec2, Lam, fcd, bxfak)
        acc.DatiVerMomNorSLU(fyd_co, fyd_tr, Esyd, Esu, Emod_a)
        Dim Aref As Double
        ' Built as in the allowable-stress solver, but each bar weighs Emod_a/bxfak times its
        ' area, and bxfak is the stiffness used in both correction steps.
        Aref = basx * alty
        Dim Jref As Double = G2d.MomJRettangolo(basx, alty)
        For i As Integer = 0 To afer.Numero - 1
            Dim Af As Double = afer(i).Area
            Dim yy As Double = afer(i).Y
            Aref += Af * (Emod_a / bxfak)
            Jref += Af * (Emod_a / bxfak) * yy * yy
        Next

        ' Lam takes the place of the allowable stress here, so both tolerances grow in proportion
        ' to it.
        Dim Dam As Double = 0.000001 * Lam * Aref
        Dim Dfi As Double = 0.000001 * Lam * Jref / (0.5 * alty)


        Dim k As Integer
        Dim j As Integer
        Dim Defa As Double = 0
        Dim Defk As Double = 0
        Dim NN As Double
        Dim MM As Double
        Dim N_res As Double
        Dim Mx_res As Double
        ' Same two-level iteration as CalcolaDefoSezRettaTA, with CalcolaReazioneSezRettaSL given
        ' the ultimate-state parameters and its resultants compared through NN and MM.
        For j = 0 To 499
            CalcolaReazioneSezRettaSL(basx, alty, Ecu, Ec2, Lam, fcd, afer, _
                                    fyd_co, Esyd, fyd_tr, Esu, Defa, Defk, NN, MM)
            If Abs(Norz - NN) < Dam And Abs(Momx - MM) < Dfi Then Exit For 'ok
            Defk = Defk + (Momx - MM) / (Jref * bxfak)
            For k = 0 To 99
                CalcolaReazioneSezRettaSL(basx, alty, Ecu, Ec2, Lam, fcd, afer, _
                                        fyd_co, Esyd, fyd_tr, Esu, Defa, Defk, NN, MM)
                If Abs(Norz - NN) < Dam Then Exit For 'ok
                Defa = Defa + (Norz - NN) / (Aref * bxfak)
            Next
        Next
        ' j = 500 means no outer pass met both tolerances; ris is then left unchanged.
        If j >= 500 Then Return False
        Dim defopia As New SdcDefoPiana(Defa, Defk, 0)
        ris.DefoSezione = defopia
        Dim risCls As New SezRisVerMNSLU(cls.Nome)
        ' The concrete gets only a negative strain limit, -Ec2; the positive one is switched off
        ' and set to infinity.
        risCls.DefoLimPositiva = Double.PositiveInfinity
        risCls.HaDefoLimPositiva = False
        risCls.DefoLimNegativa = -Ec2 'ok
        risCls.HaDefoLimNegativa = True
        N_res = defopia.Defo(0, 0.5 * alty)
        Mx_res = defopia.Defo(0, -0.5 * alty)
        If N_res > Mx_res Then Scambia(N_res, Mx_res)
        risCls.DefoMinima = N_res
        risCls.DefoMassima = Mx_res
        ' CsdParaRettSigma is applied to the negated edge strains and its result negated back; the
        ' second swap keeps the smaller stress in N_res whatever order the mapping yields.
        N_res = -CsdParaRettSigma(-N_res, Ecu, Ec2, Lam, fcd, True)
        Mx_res = -CsdParaRettSigma(-Mx_res, Ecu, Ec2, Lam, fcd, True)
        If N_res > Mx_res Then Scambia(N_res, Mx_res)
        risCls.TensioneMinima = N_res
        risCls.TensioneMassima = Mx_res
        ris.Aggiungi(cls.Nome, risCls)
        Dim risAcc As New SezRisVerMNSLU(acc.Nome)
        ' Bars get symmetric strain limits of plus and minus Esyd.
        risAcc.DefoLimPositiva = Esyd
        risAcc.HaDefoLimPositiva = True
        risAcc.DefoLimNegativa = -Esyd
        risAcc.HaDefoLimNegativa = True
        For i As Integer = 0 To afer.Numero - 1
            N_res = defopia.Defo(0, afer(i).Y)
            ' Bar stress comes from CsdBilatInclSigma at the bar's strain; extremes accumulate
            ' from the initial values of the new risAcc, as in the allowable-stress solver.
            Mx_res = CsdBilatInclSigma(N_res, fyd_co, Esyd, fyd_tr, Esu, True)
            If N_res > risAcc.DefoMassima Then risAcc.DefoMassima = N_res
            If N_res < risAcc.DefoMinima Then risAcc.DefoMinima = N_res
            If Mx_res > risAcc.TensioneMassima Then risAcc.TensioneMassima = Mx_res
            If Mx_res < risAcc.TensioneMinima Then risAcc.TensioneMinima = Mx_res
        Next
        ris.Aggiungi(acc.Nome, risAcc)
        Return True
    End Function
End Module

#Region "Classi che gestiscono le INSIEME delle INSIEME delle DEFINIZIONI dei materiali e risultati forze unitarie membranali/momenti unitari flettenti/torcente"
#Region "Risultati  sezioni rettangolari (verifica)"

#Region "Tensioni ammissibili"
''' <summary>Insieme dei risultati della verifica a tensioni ammissibili di sezione rettangolare per tutti gli Materiali. Gestisce la chiave nome Materiale</summary>
Public Class SezInsRisVerMNTA
    Inherits SDaInsMappa(Of String, SezRisVerMNTA)
    Implements ICloneable
    Implements IXmlConvertibile


#Region "Campi"
    ''' <summary>
    ''' Section strain plane kept beside the per-material entries; Svuota replaces it, and Clone,
    ''' ConvertiInXml and ConvertiDaXml carry it along.
    ''' </summary>
    Private m_defo As New SdcDefoPiana   ' deformazione sezione se non eccezzionale
#End Region

#Region "Costanti"
    Private Const Nome_Elemento As String = "SezInsRisVerMNTA"
    Private Const Att_Versione As String = "versione"
    ''' <summary>
    ''' Entry count attribute; ConvertiDaXml requires it immediately after versione.
    ''' </summary>
    Private Const Att_Numero As String = "n"
#End Region

#Region "Costruttori"
    Public Sub New()
        MyBase.New()
    End Sub
#End Region

#Region "Proprietà"
    ''' <summary>
    ''' Default indexer by material name, forwarded to the base map's Valore.
    ''' </summary>
    Default Public Overloads Property DatiMateriale(ByVal nommat As String) As SezRisVerMNTA
        Get
            Return MyBase.Valore(nommat)
        End Get
        Set(ByVal value As SezRisVerMNTA)
            MyBase.Valore(nommat) = value
        End Set
    End Property
    ''' <summary>
    ''' Returns and stores the plane by reference, so changing the returned object changes this set.
    ''' </summary>
    Public Property DefoSezione() As SdcDefoPiana
        Get
            Return m_defo
        End Get
        Set(ByVal value As SdcDefoPiana)
            m_defo = value
        End Set
    End Property

#End Region

#Region "Metodi Pubblici"

    ''' <summary>
    ''' Resets the strain plane as well as the entries, so no strain from an earlier result survives
    ''' emptying.
    ''' </summary>
    Public Overrides Sub Svuota()
        MyBase.Svuota()
        m_defo = New SdcDefoPiana
    End Sub
    Private Function ICloneable_Clone() As Object Implements ICloneable.Clone
        Return Me.Clone()
    End Function

    'Clona
    Public Shadows Function Clone() As SezInsRisVerMNTA
        ' Deep copy: the strain plane and every value are cloned while the keys are shared
        ' strings, so edits to the copy do not reach this set.
        Dim copia As New SezInsRisVerMNTA
        copia.m_defo = m_defo.Clone()
        For Each coppia As KeyValuePair(Of String, SezRisVerMNTA) In Dati
            copia.Dati.Add(coppia.Key, coppia.Value.Clone)
        Next
        Return copia
    End Function

    ''' <summary>
    ''' Passes only if MyBase.Equals agrees, then needs the same count and, for each key here, an
    ''' equal value under the same key in obj; equal counts make the key sets match. The strain
    ''' plane is not compared.
    ''' </summary>
    Public Overloads Overrides Function Equals(ByVal obj As Object) As Boolean
        If Not MyBase.Equals(obj) Then Return False
        If obj Is Nothing Then Return False
        If Not TypeOf obj Is SezInsRisVerMNTA Then Return False
        Dim altro As SezInsRisVerMNTA = DirectCast(obj, SezInsRisVerMNTA)
        If Numero <> altro.Numero Then Return False
        For Each coppia As KeyValuePair(Of String, SezRisVerMNTA) In Dati
            Dim valAltro As SezRisVerMNTA = Nothing
            If Not altro.Dati.TryGetValue(coppia.Key, valAltro) Then Return False
            If Not Object.Equals(coppia.Value, valAltro) Then Return False
        Next
        Return True
    End Function
    ''' <summary> overload operatore di confronto</summary>
    Public Shared Operator =(ByVal a As SezInsRisVerMNTA, ByVal b As SezInsRisVerMNTA) As Boolean
        ' A Nothing left operand equals only a Nothing right operand, so Nothing = Nothing is True.
        If a Is Nothing Then Return b Is Nothing
        Return a.Equals(b)
    End Operator
    ''' <summary> overload operatore di confronto</summary>
    Public Shared Operator <>(ByVal a As SezInsRisVerMNTA, ByVal b As SezInsRisVerMNTA) As Boolean
        Return Not (a = b)
    End Operator

#End Region

#Region "Metodi Piubblici IXmlconvertibile"

    ''' <summary> Scrive su Stream i dati nel formato Xml</summary>
    ''' <param name="wrt">Stream di scrittura Xml</param>
    '''<param name="ns_uri">Namespace Uri</param>
    Public Sub ConvertiInXml(ByVal wrt As System.Xml.XmlWriter, ByVal ns_uri As String) Implements IXmlConvertibile.ConvertiInXml
        wrt.WriteStartElement(Nome_Elemento, ns_uri)
        wrt.WriteAttributeString(Att_Versione, ns_uri, "1.0")
        ' n is the number of pairs. Each pair is a key element holding the material name, followed
        ' by the value's own element, then the section strain, and ConvertiDaXml reads them back in
        ' that order.
        wrt.WriteAttributeString(Att_Numero, ns_uri, XmlConvert.ToString(Numero))
        ' Pairs go out in the map's enumeration order; reading relies only on each key element
        ' directly preceding its value element.
        For Each coppia As KeyValuePair(Of String, SezRisVerMNTA) In Dati
            XmlConv.XmlEleStringSalva(wrt, ns_uri, coppia.Key)
            coppia.Value.ConvertiInXml(wrt, ns_uri)
        Next
        m_defo.ConvertiInXml(wrt, ns_uri)
        wrt.WriteEndElement() ' esce da me stesso
    End Sub

    ''' <summary> Legge da Stream i dati nel formato Xml, deve essere posizionato sull'elemento iniziale</summary>
    ''' <param name="ns_uri">Namespace Uri</param>
    ''' <param name="rdr">Stream di lettura Xml</param>
    Public Sub ConvertiDaXml(ByVal rdr As System.Xml.XmlReader, ByVal ns_uri As String) Implements IXmlConvertibile.ConvertiDaXml
        ' Attribute order matters: versione must be the first attribute and n the second,
        ' otherwise the matching exception is thrown.
        If (rdr.NodeType <> XmlNodeType.Element OrElse rdr.LocalName <> Nome_Elemento) Then Throw New ErrXmlConvNomeElementoException(Nome_Elemento, rdr.LocalName)
        If (rdr.MoveToFirstAttribute = False OrElse rdr.LocalName <> Att_Versione) Then Throw New ErrXmlConvAttributoMancanteException(Nome_Elemento, Att_Versione)
        If rdr.Value <> "1.0" Then Throw New ErrXmlConvVersioneException(Nome_Elemento, rdr.Value)
        If (rdr.MoveToNextAttribute = False OrElse rdr.LocalName <> Att_Numero) Then Throw New ErrXmlConvAttributoMancanteException(Nome_Elemento, Att_Numero)
        Dim num As Integer = XmlConvert.ToInt32(rdr.Value)
        ' Back on the element node, Depth is this element's own level; prof then marks when
        ' reading has left it.
        rdr.MoveToElement()
        Dim prof As Integer = rdr.Depth
        rdr.Read()
        ' An element with nothing nested returns here before Dati.Clear, so the entries already
        ' held are kept.
        If rdr.Depth <= prof Then Exit Sub
        Dati.Clear()
        ' Reads exactly num pairs, skipping whitespace and other non-element nodes; reaching this
        ' element's end early returns at once, keeping the pairs added so far and leaving the
        ' reader on that node.
        For i As Integer = 0 To num - 1
            While rdr.NodeType <> XmlNodeType.Element
                rdr.Read()
                If rdr.Depth <= prof Then Exit Sub
            End While
            Dim chiave As String = XmlConv.XmlEleStringLeggi(rdr, ns_uri)    ' nome materiale

            While rdr.NodeType <> XmlNodeType.Element
                rdr.Read()
                If rdr.Depth <= prof Then Exit Sub
            End While
            ' The value starts with an empty name and its ConvertiDaXml reads the rest; Dati.Add
            ' then stores it under the key read just before it.
            Dim valore As New SezRisVerMNTA(String.Empty)
            valore.ConvertiDaXml(rdr, ns_uri)
            Dati.Add(chiave, valore)
        Next
        ' The section strain follows the pairs; a file written without it keeps the present one.
        While rdr.NodeType <> XmlNodeType.Element AndAlso rdr.Depth > prof AndAlso rdr.Read()
        End While
        ' Only an element with the unprefixed SdcDefoPiana name replaces the strain, using a fresh
        ' instance read from it.
        If rdr.Depth > prof AndAlso rdr.LocalName = SdcDefoPiana.NomeElementoXml(Nothing) Then
            m_defo = New SdcDefoPiana
            m_defo.ConvertiDaXml(rdr, ns_uri)
        End If
        'Pulisce fino a fine mio Element
        XmlConv.XmlEsciDaElemento(rdr, prof)
    End Sub
#Region "Metodi Pubblici statici"

    ''' <summary> Ritorna il nome dell'elemento XML</summary>
    ''' <param name="ns_prefix">Il prefisso da anteporre al nome dell'elemento stesso</param>
    Public Shared Function NomeElementoXml(ByVal ns_prefix As String) As String
        If String.IsNullOrEmpty(ns_prefix) Then Return Nome_Elemento
        Return ns_prefix & ":" & Nome_Elemento
    End Function

#End Region
#End Region

End Class
#End Region
#End Region
#Region "Risultati  sezioni rettangolari(verifica)"
#Region "Tensioni ultime"
''' <summary>Insieme dei risultati delle deformazioni ultime di sezione rettangolare  per tutti gli Materiali. Gestisce la chiave nome Materiale</summary>
Public Class SezInsRisVerMNSLU
    Inherits SDaInsMappa(Of String, SezRisVerMNSLU)
    Implements ICloneable
    Implements IXmlConvertibile


#Region "Campi"
    ''' <summary>
    ''' Strain plane of the ultimate-state solution; reset by Svuota, deep-copied by Clone and
    ''' written after the entries.
    ''' </summary>
    Private m_defo As New SdcDefoPiana   ' deformazione sezione se non eccezzionale

#End Region

#Region "Costanti"
    Private Const Nome_Elemento As String = "SezInsRisVerMNSLU"
    Private Const Att_Versione As String = "versione"
    ''' <summary>
    ''' Entry count attribute, which the reader expects right after versione.
    ''' </summary>
    Private Const Att_Numero As String = "n"
#End Region

#Region "Costruttori"
    Public Sub New()
        MyBase.New()
    End Sub
#End Region

#Region "Proprietà"
    ''' <summary>
    ''' Default indexer by material name, passed through to the base map's Valore.
    ''' </summary>
    Default Public Overloads Property DatiMateriale(ByVal nommat As String) As SezRisVerMNSLU
        Get
            Return MyBase.Valore(nommat)
        End Get
        Set(ByVal value As SezRisVerMNSLU)
            MyBase.Valore(nommat) = value
        End Set
    End Property
    ''' <summary>
    ''' No copy is made either way; the caller shares the stored plane.
    ''' </summary>
    Public Property DefoSezione() As SdcDefoPiana
        Get
            Return m_defo
        End Get
        Set(ByVal value As SdcDefoPiana)
            m_defo = value
        End Set
    End Property

#End Region

#Region "Metodi Pubblici"

    ''' <summary>
    ''' Empties the map and gives the set a new strain plane in one step.
    ''' </summary>
    Public Overrides Sub Svuota()
        MyBase.Svuota()
        m_defo = New SdcDefoPiana
    End Sub
    Private Function ICloneable_Clone() As Object Implements ICloneable.Clone
        Return Me.Clone()
    End Function

    'Clona
    Public Shadows Function Clone() As SezInsRisVerMNSLU
        ' Every value and the strain plane are cloned; only the key strings are shared.
        Dim copia As New SezInsRisVerMNSLU
        copia.m_defo = m_defo.Clone()
        For Each coppia As KeyValuePair(Of String, SezRisVerMNSLU) In Dati
            copia.Dati.Add(coppia.Key, coppia.Value.Clone)
        Next
        Return copia
    End Function

    ''' <summary>
    ''' Same rule as the allowable-stress set: base equality, equal counts, then an equal value
    ''' under each key; the strain plane takes no part.
    ''' </summary>
    Public Overloads Overrides Function Equals(ByVal obj As Object) As Boolean
        If Not MyBase.Equals(obj) Then Return False
        If obj Is Nothing Then Return False
        If Not TypeOf obj Is SezInsRisVerMNSLU Then Return False
        Dim altro As SezInsRisVerMNSLU = DirectCast(obj, SezInsRisVerMNSLU)
        If Numero <> altro.Numero Then Return False
        For Each coppia As KeyValuePair(Of String, SezRisVerMNSLU) In Dati
            Dim valAltro As SezRisVerMNSLU = Nothing
            If Not altro.Dati.TryGetValue(coppia.Key, valAltro) Then Return False
            If Not Object.Equals(coppia.Value, valAltro) Then Return False
        Next
        Return True
    End Function
    ''' <summary> overload operatore di confronto</summary>
    Public Shared Operator =(ByVal a As SezInsRisVerMNSLU, ByVal b As SezInsRisVerMNSLU) As Boolean
        ' A Nothing left operand equals only a Nothing right operand, so Nothing = Nothing is True.
        If a Is Nothing Then Return b Is Nothing
        Return a.Equals(b)
    End Operator
    ''' <summary> overload operatore di confronto</summary>
    Public Shared Operator <>(ByVal a As SezInsRisVerMNSLU, ByVal b As SezInsRisVerMNSLU) As Boolean
        Return Not (a = b)
    End Operator

#End Region

#Region "Metodi Piubblici IXmlconvertibile"

    ''' <summary> Scrive su Stream i dati nel formato Xml</summary>
    ''' <param name="wrt">Stream di scrittura Xml</param>
    '''<param name="ns_uri">Namespace Uri</param>
    Public Sub ConvertiInXml(ByVal wrt As System.Xml.XmlWriter, ByVal ns_uri As String) Implements IXmlConvertibile.ConvertiInXml
        wrt.WriteStartElement(Nome_Elemento, ns_uri)
        wrt.WriteAttributeString(Att_Versione, ns_uri, "1.0")
        ' Same layout as SezInsRisVerMNTA: n, then for each material a key element followed by the
        ' SezRisVerMNSLU element, then the section strain.
        wrt.WriteAttributeString(Att_Numero, ns_uri, XmlConvert.ToString(Numero))
        ' The order here (key element, value element, then the strain after all pairs) is the
        ' order ConvertiDaXml consumes.
        For Each coppia As KeyValuePair(Of String, SezRisVerMNSLU) In Dati
            XmlConv.XmlEleStringSalva(wrt, ns_uri, coppia.Key)
            coppia.Value.ConvertiInXml(wrt, ns_uri)
        Next
        m_defo.ConvertiInXml(wrt, ns_uri)
        wrt.WriteEndElement() ' esce da me stesso
    End Sub

    ''' <summary> Legge da Stream i dati nel formato Xml, deve essere posizionato sull'elemento iniziale</summary>
    ''' <param name="ns_uri">Namespace Uri</param>
    ''' <param name="rdr">Stream di lettura Xml</param>
    Public Sub ConvertiDaXml(ByVal rdr As System.Xml.XmlReader, ByVal ns_uri As String) Implements IXmlConvertibile.ConvertiDaXml
        ' Fails on a wrong element name, a first attribute other than versione, a version other
        ' than 1.0, or a second attribute other than n.
        If (rdr.NodeType <> XmlNodeType.Element OrElse rdr.LocalName <> Nome_Elemento) Then Throw New ErrXmlConvNomeElementoException(Nome_Elemento, rdr.LocalName)
        If (rdr.MoveToFirstAttribute = False OrElse rdr.LocalName <> Att_Versione) Then Throw New ErrXmlConvAttributoMancanteException(Nome_Elemento, Att_Versione)
        If rdr.Value <> "1.0" Then Throw New ErrXmlConvVersioneException(Nome_Elemento, rdr.Value)
        If (rdr.MoveToNextAttribute = False OrElse rdr.LocalName <> Att_Numero) Then Throw New ErrXmlConvAttributoMancanteException(Nome_Elemento, Att_Numero)
        Dim num As Integer = XmlConvert.ToInt32(rdr.Value)
        rdr.MoveToElement()
        Dim prof As Integer = rdr.Depth
        rdr.Read()
        ' Nothing nested under the element: return before clearing, keeping the present entries.
        If rdr.Depth <= prof Then Exit Sub
        Dati.Clear()
        ' Stops early, without clearing up to the end of the element, if the element closes before
        ' num pairs are read.
        For i As Integer = 0 To num - 1
            While rdr.NodeType <> XmlNodeType.Element
                rdr.Read()
                If rdr.Depth <= prof Then Exit Sub
            End While
            Dim chiave As String = XmlConv.XmlEleStringLeggi(rdr, ns_uri)    ' nome materiale

            While rdr.NodeType <> XmlNodeType.Element
                rdr.Read()
                If rdr.Depth <= prof Then Exit Sub
            End While
            ' Created with an empty name for its ConvertiDaXml to fill, then added under the
            ' preceding key.
            Dim valore As New SezRisVerMNSLU(String.Empty)
            valore.ConvertiDaXml(rdr, ns_uri)
            Dati.Add(chiave, valore)
        Next
        ' The section strain follows the pairs; a file written without it keeps the present one.
        While rdr.NodeType <> XmlNodeType.Element AndAlso rdr.Depth > prof AndAlso rdr.Read()
        End While
        ' The strain is replaced only when the next nested element carries the unprefixed
        ' SdcDefoPiana name.
        If rdr.Depth > prof AndAlso rdr.LocalName = SdcDefoPiana.NomeElementoXml(Nothing) Then
            m_defo = New SdcDefoPiana
            m_defo.ConvertiDaXml(rdr, ns_uri)
        End If
        'Pulisce fino a fine mio Element
        XmlConv.XmlEsciDaElemento(rdr, prof)
    End Sub
#Region "Metodi Pubblici statici"

    ''' <summary> Ritorna il nome dell'elemento XML</summary>
    ''' <param name="ns_prefix">Il prefisso da anteporre al nome dell'elemento stesso</param>
    Public Shared Function NomeElementoXml(ByVal ns_prefix As String) As String
        If String.IsNullOrEmpty(ns_prefix) Then Return Nome_Elemento
        Return ns_prefix & ":" & Nome_Elemento
    End Function

#End Region
#End Region

End Class
#End Region
#End Region
#End Region
