''' <summary>
''' Designer double-click on this control wires ISDatoCambiato, because it is the only event
''' declared here.
''' </summary>
<System.ComponentModel.DefaultEvent("ISDatoCambiato")>
Public Class CtrFs2DisegnoCad

    ''' <summary>
    ''' Raised only after a user edit has been written into the options object. It is not raised
    ''' during a refresh, while no object is assigned, or when the new value equals the stored one.
    ''' </summary>
    Public Event ISDatoCambiato(ByVal sender As Object, ByVal e As System.EventArgs)

    ''' <summary>
    ''' True while code is pushing values into the controls. Every handler exits first on this flag,
    ''' so loading a value is never taken for a user edit and is never written back.
    ''' </summary>
    Private m_eventoff As Boolean
    ''' <summary>
    ''' The options object being edited. The handlers write into it directly, and the Fs2Dati getter
    ''' returns this same field.
    ''' </summary>
    Private m_fdc As Fs2DisegnoCad


    ''' <summary>
    ''' Runs once per instance in a fixed order: guard on, designer build, column layout, header
    ''' colours, a refresh with no object, then guard off. Afterwards the control shows the
    ''' designer's starting values with every input disabled, and it stays that way until Fs2Dati is
    ''' given an object that is not Nothing.
    ''' </summary>
    Public Sub New()
        ' Set before InitializeComponent so any change events fired while the designer code builds
        ' the controls are ignored.
        m_eventoff = True

        ' Chiamata richiesta da Progettazione Windows Form.
        InitializeComponent()

        ' Aggiungere le eventuali istruzioni di inizializzazione dopo la chiamata a InitializeComponent().
        c_pancol.Location = New Point(3, 3)
        ' Leaves a 3 px margin on each side to match the Location above. With the designer size of
        ' 270, the column is 264 wide.
        c_pancol.Width = ClientSize.Width - 6
        ' The column stretches with the control's width. Height is left to the column itself, and
        ' AutoScroll on this control provides vertical scrolling.
        c_pancol.Anchor = AnchorStyles.Top Or AnchorStyles.Left Or AnchorStyles.Right
        ' Starting with no object makes the first refresh disable every input until Fs2Dati is
        ' assigned.
        m_fdc = Nothing
        ' Title colours are set first, then the refresh runs with m_fdc still Nothing, which only
        ' disables the inputs.
        CtrImposta()
        ' With m_fdc still Nothing, only the first branch of CtrAggiorna runs. No property of the
        ' options object is read, and no Opzioni...Base object needs to exist yet.
        CtrAggiorna()
        ' Cleared last, so every control change made above counts as a load and not an edit. From
        ' here on the handlers run, but each one still returns at its m_fdc check until an object
        ' is assigned.
        m_eventoff = False
    End Sub

    ''' <summary>
    ''' Hidden from the property grid and from designer serialization, so InitializeComponent never
    ''' gets a value for it. Assign it at run time.
    ''' </summary>
    <ComponentModel.Browsable(False), ComponentModel.DesignerSerializationVisibility(System.ComponentModel.DesignerSerializationVisibility.Hidden)>
    Public Property Fs2Dati As Fs2DisegnoCad
        Get
            ' The handlers write into this same reference. A caller that keeps the object it
            ' assigned therefore already sees every user edit, with no separate save or copy-back
            ' step. ISDatoCambiato is the signal that the object has just been changed.
            Return m_fdc
        End Get
        Set(value As Fs2DisegnoCad)
            ' Stored before the refresh so the controls read the new object. Assigning Nothing
            ' disables the inputs and leaves the last shown values in place.
            m_fdc = value
            ' Guarded so loading the new values raises no ISDatoCambiato and writes nothing back.
            m_eventoff = True
            ' This runs even when the same object is assigned again, so reassigning works as a
            ' full reload, just like Fs2Aggiorna. With a new object, every control is enabled and
            ' overwritten from it, including the values held in the nested Opzioni...Base objects.
            CtrAggiorna()
            ' Cleared only after the whole refresh, so the handlers react again only once every
            ' control already matches the new object.
            m_eventoff = False
        End Set
    End Property

    ''' <summary>
    ''' Call this after the options object was changed elsewhere. It reloads every control without
    ''' raising ISDatoCambiato.
    ''' </summary>
    Public Sub Fs2Aggiorna()
        ' Same guard, refresh and unguard sequence as the Fs2Dati setter, but m_fdc is left as it
        ' is. This is the way to show changes made to the assigned object by code outside this
        ' control.
        m_eventoff = True
        ' With no object assigned, this only disables the inputs again and leaves the shown values
        ' alone.
        CtrAggiorna()
        m_eventoff = False
    End Sub

    ''' <summary>
    ''' These run-time title colours replace the fixed ones set in the designer, so designer edits
    ''' to PanColoreSfondoTitolo0 and PanColoreSfondoTitolo1 have no effect at run time.
    ''' </summary>
    Private Sub CtrImposta()
        ' The six headers take entries 0, 3, 6, 9, 12 and 14 of Col.Arcobaleno15. Neighbouring
        ' sections get entries three apart, except for the last step, which is two. Both False
        ' arguments are the same on every call.
        c_panten1.PanColoreSfondoTitolo0 = Col.Arcobaleno15(0, False, False)
        ' Every header gets white as its second title colour; only the first title colour differs
        ' from section to section.
        c_panten1.PanColoreSfondoTitolo1 = Color.White
        c_panten2.PanColoreSfondoTitolo0 = Col.Arcobaleno15(3, False, False)
        c_panten2.PanColoreSfondoTitolo1 = Color.White
        c_panten3.PanColoreSfondoTitolo0 = Col.Arcobaleno15(6, False, False)
        c_panten3.PanColoreSfondoTitolo1 = Color.White
        c_panten4.PanColoreSfondoTitolo0 = Col.Arcobaleno15(9, False, False)
        c_panten4.PanColoreSfondoTitolo1 = Color.White
        c_panten5.PanColoreSfondoTitolo0 = Col.Arcobaleno15(12, False, False)
        c_panten5.PanColoreSfondoTitolo1 = Color.White
        c_panten6.PanColoreSfondoTitolo0 = Col.Arcobaleno15(14, False, False)
        c_panten6.PanColoreSfondoTitolo1 = Color.White
    End Sub

    ''' <summary>
    ''' Reads the options object into the controls. Callers must set m_eventoff around it; only the
    ''' constructor, Fs2Dati and Fs2Aggiorna call it, and all three do.
    ''' </summary>
    Private Sub CtrAggiorna()
        ' With no object, only Enabled changes. Checked states, numbers and swatch colours keep
        ' whatever they showed before.
        If m_fdc Is Nothing Then
            ' This branch and the Else branch list the same inputs one by one. A new input needs a
            ' line in both. Otherwise it stays enabled while no object is assigned, and its
            ' handler then does nothing because of the m_fdc check.
            c_dis_nno.Enabled = False
            c_dis_ncn.Enabled = False
            c_dis_nel.Enabled = False
            c_dis_nce.Enabled = False
            c_dis_nde.Enabled = False
            c_dis_nso.Enabled = False
            c_dis_nre.Enabled = False
            c_dim_nod.Enabled = False
            c_dim_cco.Enabled = False
            c_dim_cdi.Enabled = False
            c_dim_cde.Enabled = False
            c_dim_pde.Enabled = False
            c_dim_dso.Enabled = False
            c_dim_pso.Enabled = False
            c_dim_gso.Enabled = False
            c_car_trs.Enabled = False
            c_car_cof.Enabled = False
            c_car_coc.Enabled = False
            c_car_cod.Enabled = False
            c_car_tal.Enabled = False
            c_car_tct.Enabled = False
            c_car_tcs.Enabled = False
            c_car_tcb.Enabled = False
            c_sol_trs.Enabled = False
            c_sol_lbe.Enabled = False
            c_sol_sfe.Enabled = False
            c_sol_con.Enabled = False
            c_sol_cot.Enabled = False
            c_sol_com.Enabled = False
            c_sol_def.Enabled = False
            c_sol_tal.Enabled = False
            c_sol_tct.Enabled = False
            c_sol_tcs.Enabled = False
            c_sol_tcb.Enabled = False
            c_rev_trs.Enabled = False
            c_rev_cof.Enabled = False
            c_rev_coc.Enabled = False
            c_rev_tal.Enabled = False
            c_rev_tct.Enabled = False
            c_rev_tcs.Enabled = False
            c_rev_tcb.Enabled = False
            c_panten6_nod_dinf.Enabled = False
            c_panten6_nod_tal.Enabled = False
            c_panten6_mol_dinf.Enabled = False
            c_panten6_mol_tal.Enabled = False
            c_panten6_ast_dinf.Enabled = False
            c_panten6_ast_tal.Enabled = False
            c_panten6_trv_dinf.Enabled = False
            c_panten6_trv_tal.Enabled = False
            c_panten6_twk_dinf.Enabled = False
            c_panten6_twk_tal.Enabled = False
        Else
            ' Inputs are enabled before any value is loaded. The order of steps inside this branch
            ' has no effect on events, because every caller keeps m_eventoff True for the whole
            ' call.
            c_dis_nno.Enabled = True
            c_dis_ncn.Enabled = True
            c_dis_nel.Enabled = True
            c_dis_nce.Enabled = True
            c_dis_nde.Enabled = True
            c_dis_nso.Enabled = True
            c_dis_nre.Enabled = True
            c_dim_nod.Enabled = True
            c_dim_cco.Enabled = True
            c_dim_cdi.Enabled = True
            c_dim_cde.Enabled = True
            c_dim_pde.Enabled = True
            c_dim_dso.Enabled = True
            c_dim_pso.Enabled = True
            c_dim_gso.Enabled = True
            c_car_trs.Enabled = True
            c_car_cof.Enabled = True
            c_car_coc.Enabled = True
            c_car_cod.Enabled = True
            c_car_tal.Enabled = True
            c_car_tct.Enabled = True
            c_car_tcs.Enabled = True
            c_car_tcb.Enabled = True
            c_sol_trs.Enabled = True
            c_sol_lbe.Enabled = True
            c_sol_sfe.Enabled = True
            c_sol_con.Enabled = True
            c_sol_cot.Enabled = True
            c_sol_com.Enabled = True
            c_sol_def.Enabled = True
            c_sol_tal.Enabled = True
            c_sol_tct.Enabled = True
            c_sol_tcs.Enabled = True
            c_sol_tcb.Enabled = True
            c_rev_trs.Enabled = True
            c_rev_cof.Enabled = True
            c_rev_coc.Enabled = True
            c_rev_tal.Enabled = True
            c_rev_tct.Enabled = True
            c_rev_tcs.Enabled = True
            c_rev_tcb.Enabled = True
            c_panten6_nod_dinf.Enabled = True
            c_panten6_nod_tal.Enabled = True
            c_panten6_mol_dinf.Enabled = True
            c_panten6_mol_tal.Enabled = True
            c_panten6_ast_dinf.Enabled = True
            c_panten6_ast_tal.Enabled = True
            c_panten6_trv_dinf.Enabled = True
            c_panten6_trv_tal.Enabled = True
            c_panten6_twk_dinf.Enabled = True
            c_panten6_twk_tal.Enabled = True
            ' These checkboxes show the opposite of the Nascondi flags: checked means drawn, so a
            ' flag of True leaves the box unchecked.
            c_dis_nno.Checked = Not (m_fdc.NascondiNodi)
            c_dis_ncn.Checked = Not (m_fdc.NascondiAzioniNodali)
            c_dis_nel.Checked = Not (m_fdc.NascondiElementi)
            c_dis_nce.Checked = Not (m_fdc.NascondiAzioniElementi)
            c_dis_nde.Checked = Not (m_fdc.NascondiDeformata)
            c_dis_nso.Checked = Not (m_fdc.NascondiSollecitazioni)
            c_dis_nre.Checked = Not (m_fdc.NascondiReazioniVincolari)
            ' If assigning NumValore raises the CtrNumero events, both the ISNumTextChanging and
            ' the ISNumTextChanged handlers return at m_eventoff. A loaded value is therefore
            ' neither refused nor written back into the property it came from.
            c_dim_nod.NumValore = m_fdc.DimensioniNodi
            c_dim_cco.NumValore = m_fdc.DimensioniAzioniConcentrate
            c_dim_cdi.NumValore = m_fdc.DimensioniAzioniDistribuite
            ' The coefficient is loaded here and later stored without CSng, like every c_dim_
            ' number. Only the stroke and text sizes further down are narrowed to Single when
            ' written back.
            c_dim_cde.NumValore = m_fdc.CoefficienteDeformata
            c_dim_pde.NumValore = m_fdc.PassoDeformata
            c_dim_dso.NumValore = m_fdc.DimensioniDiagrammiSollecitazione
            c_dim_pso.NumValore = m_fdc.PassoDiagrammiSollecitazione
            ' This one is not inverted: checked maps straight to
            ' MantieniProporzioneSollecitazioni.
            c_dim_gso.Checked = m_fdc.MantieniProporzioneSollecitazioni
            ' From here on, each section repeats one layout: a stroke width as a number, then a
            ' group of colour swatches, then a text height and three text colour swatches.
            c_car_trs.NumValore = m_fdc.AzioniTrattoSpessore
            ' Colour fields are plain panels that show the colour as BackColor. They are edited
            ' through the MouseClick handlers, not by typing.
            c_car_cof.BackColor = m_fdc.AzioniColoreForze
            c_car_coc.BackColor = m_fdc.AzioniColoreCoppie
            c_car_cod.BackColor = m_fdc.AzioniColoreDistribuiti
            c_car_tal.NumValore = m_fdc.AzioniTestoAltezza
            c_car_tct.BackColor = m_fdc.AzioniTestoColore
            c_car_tcs.BackColor = m_fdc.AzioniTestoColoreSfondo
            c_car_tcb.BackColor = m_fdc.AzioniTestoColoreBordo
            c_sol_trs.NumValore = m_fdc.SollecitazioniTrattoSpessore
            c_sol_lbe.BackColor = m_fdc.SollecitazioniColoreTratti
            c_sol_sfe.BackColor = m_fdc.SollecitazioniColoreSfondo
            c_sol_con.BackColor = m_fdc.SollecitazioniColoreN
            c_sol_cot.BackColor = m_fdc.SollecitazioniColoreT
            c_sol_com.BackColor = m_fdc.SollecitazioniColoreM
            c_sol_def.BackColor = m_fdc.SollecitazioniColoreDefo
            c_sol_tal.NumValore = m_fdc.SollecitazioniTestoAltezza
            c_sol_tct.BackColor = m_fdc.SollecitazioniTestoColore
            c_sol_tcs.BackColor = m_fdc.SollecitazioniTestoColoreSfondo
            c_sol_tcb.BackColor = m_fdc.SollecitazioniTestoColoreBordo
            ' The section read from the Reazioni properties has two colour swatches before its
            ' text settings. The Azioni section has three, and the Sollecitazioni section above
            ' has six.
            c_rev_trs.NumValore = m_fdc.ReazioniTrattoSpessore
            c_rev_cof.BackColor = m_fdc.ReazioniColoreForze
            c_rev_coc.BackColor = m_fdc.ReazioniColoreCoppie
            c_rev_tal.NumValore = m_fdc.ReazioniTestoAltezza
            c_rev_tct.BackColor = m_fdc.ReazioniTestoColore
            c_rev_tcs.BackColor = m_fdc.ReazioniTestoColoreSfondo
            c_rev_tcb.BackColor = m_fdc.ReazioniTestoColoreBordo
            ' Each Opzioni...Base object is read here without a null check, so it must be set
            ' whenever m_fdc is.
            c_panten6_nod_dinf.Checked = Not (m_fdc.OpzioniNodoBase.NascondiInformazioni)
            ' Nodes use TestoAltezza, while the element options below use TestoAltezzaBase. The
            ' handlers keep the same pairing.
            c_panten6_nod_tal.NumValore = m_fdc.OpzioniNodoBase.TestoAltezza
            ' Each element options object gets the same pair of inputs as the node object: an
            ' inverted NascondiInformazioni checkbox and a height read from TestoAltezzaBase.
            c_panten6_mol_dinf.Checked = Not (m_fdc.OpzioniEleMollaBase.NascondiInformazioni)
            c_panten6_mol_tal.NumValore = m_fdc.OpzioniEleMollaBase.TestoAltezzaBase
            c_panten6_ast_dinf.Checked = Not (m_fdc.OpzioniEleAstaBase.NascondiInformazioni)
            c_panten6_ast_tal.NumValore = m_fdc.OpzioniEleAstaBase.TestoAltezzaBase
            c_panten6_trv_dinf.Checked = Not (m_fdc.OpzioniEleTraveBase.NascondiInformazioni)
            c_panten6_trv_tal.NumValore = m_fdc.OpzioniEleTraveBase.TestoAltezzaBase
            c_panten6_twk_dinf.Checked = Not (m_fdc.OpzioniEleTraveWinklerBase.NascondiInformazioni)
            c_panten6_twk_tal.NumValore = m_fdc.OpzioniEleTraveWinklerBase.TestoAltezzaBase
        End If
    End Sub

    ''' <summary>
    ''' The handlers already return when m_fdc is Nothing. This check keeps the event tied to having
    ''' an object even if a new caller skips that test.
    ''' </summary>
    Private Sub SegnalaDatoCambiato()
        If m_fdc Is Nothing Then Exit Sub
        ' The event carries Me and EventArgs.Empty, so listeners learn only that something
        ' changed, not which value. They must read Fs2Dati again to find out. Each handler calls
        ' this at most once per edit.
        RaiseEvent ISDatoCambiato(Me, System.EventArgs.Empty)
    End Sub

    ''' <summary>
    ''' Pattern shared by every handler: skip during a refresh, skip without an object, then write
    ''' and notify only if the value differs. Re-selecting the current state therefore writes
    ''' nothing and raises no event.
    ''' </summary>
    Private Sub c_dis_nno_CheckedChanged(sender As Object, e As EventArgs) Handles c_dis_nno.CheckedChanged
        If m_eventoff Then Exit Sub
        If m_fdc Is Nothing Then Exit Sub
        ' The box shows "drawn", the property stores "hidden", hence the negation on both the
        ' compare and the write.
        If m_fdc.NascondiNodi <> Not (c_dis_nno.Checked) Then
            ' Worked case: the user unticks the box, so Checked is False and Not gives True. If
            ' NascondiNodi was False, the two differ, so True is stored and ISDatoCambiato fires.
            ' Ticking the box again stores False and fires once more.
            m_fdc.NascondiNodi = Not (c_dis_nno.Checked)
            SegnalaDatoCambiato()
        End If
    End Sub

    Private Sub c_dis_ncn_CheckedChanged(sender As Object, e As EventArgs) Handles c_dis_ncn.CheckedChanged
        If m_eventoff Then Exit Sub
        If m_fdc Is Nothing Then Exit Sub
        ' Same inverted pattern as c_dis_nno, here for NascondiAzioniNodali.
        If m_fdc.NascondiAzioniNodali <> Not (c_dis_ncn.Checked) Then
            m_fdc.NascondiAzioniNodali = Not (c_dis_ncn.Checked)
            SegnalaDatoCambiato()
        End If
    End Sub

    Private Sub c_dis_nel_CheckedChanged(sender As Object, e As EventArgs) Handles c_dis_nel.CheckedChanged
        If m_eventoff Then Exit Sub
        If m_fdc Is Nothing Then Exit Sub
        ' Same inverted pattern, for NascondiElementi. A box left ticked stores False.
        If m_fdc.NascondiElementi <> Not (c_dis_nel.Checked) Then
            m_fdc.NascondiElementi = Not (c_dis_nel.Checked)
            SegnalaDatoCambiato()
        End If
    End Sub

    Private Sub c_dis_nce_CheckedChanged(sender As Object, e As EventArgs) Handles c_dis_nce.CheckedChanged
        If m_eventoff Then Exit Sub
        If m_fdc Is Nothing Then Exit Sub
        If m_fdc.NascondiAzioniElementi <> Not (c_dis_nce.Checked) Then
            m_fdc.NascondiAzioniElementi = Not (c_dis_nce.Checked)
            SegnalaDatoCambiato()
        End If
    End Sub

    Private Sub c_dis_nde_CheckedChanged(sender As Object, e As EventArgs) Handles c_dis_nde.CheckedChanged
        If m_eventoff Then Exit Sub
        If m_fdc Is Nothing Then Exit Sub
        If m_fdc.NascondiDeformata <> Not (c_dis_nde.Checked) Then
            m_fdc.NascondiDeformata = Not (c_dis_nde.Checked)
            SegnalaDatoCambiato()
        End If
    End Sub

    Private Sub c_dis_nso_CheckedChanged(sender As Object, e As EventArgs) Handles c_dis_nso.CheckedChanged
        If m_eventoff Then Exit Sub
        If m_fdc Is Nothing Then Exit Sub
        If m_fdc.NascondiSollecitazioni <> Not (c_dis_nso.Checked) Then
            m_fdc.NascondiSollecitazioni = Not (c_dis_nso.Checked)
            SegnalaDatoCambiato()
        End If
    End Sub

    Private Sub c_dis_nre_CheckedChanged(sender As Object, e As EventArgs) Handles c_dis_nre.CheckedChanged
        If m_eventoff Then Exit Sub
        If m_fdc Is Nothing Then Exit Sub
        ' This is the last of the seven inverted flags in this group. c_dim_gso below is the only
        ' checkbox in this control whose sense is not inverted.
        If m_fdc.NascondiReazioniVincolari <> Not (c_dis_nre.Checked) Then
            m_fdc.NascondiReazioniVincolari = Not (c_dis_nre.Checked)
            SegnalaDatoCambiato()
        End If
    End Sub

    ''' <summary>
    ''' ISNumTextChanging runs before the typed value is accepted. Clearing ConsentiModifica refuses
    ''' it, so zero and negative sizes never reach the options object from user input.
    ''' </summary>
    Private Sub c_dim_nod_ISNumTextChanging(sender As Object, e As CtrNumero.ISNumTextChangingEventArgs) Handles c_dim_nod.ISNumTextChanging
        ' The positive-only check is skipped while m_eventoff is set, so a value of 0 or less
        ' loaded from the object is still shown.
        If m_eventoff Then Exit Sub
        If m_fdc Is Nothing Then Exit Sub
        ' The test is strict, so typing 0 or -2 is refused while 0.001 passes. Only the refusal
        ' flag is set; ValoreNuovo is not clamped to a positive number.
        If e.ValoreNuovo <= 0.0# Then
            e.ConsentiModifica = False
        End If
    End Sub

    ''' <summary>
    ''' Writes the accepted number into the object. An edit that leaves the value unchanged, for
    ''' example retyping 1 as 1.0, raises no event.
    ''' </summary>
    Private Sub c_dim_nod_ISNumTextChanged(sender As Object, e As EventArgs) Handles c_dim_nod.ISNumTextChanged
        If m_eventoff Then Exit Sub
        If m_fdc Is Nothing Then Exit Sub
        ' DimensioniNodi receives NumValore as it is, with no CSng. Compare AzioniTrattoSpessore
        ' below, where the stored value is narrowed.
        If m_fdc.DimensioniNodi <> c_dim_nod.NumValore Then
            m_fdc.DimensioniNodi = c_dim_nod.NumValore
            SegnalaDatoCambiato()
        End If
    End Sub

    Private Sub c_dim_cco_ISNumTextChanging(sender As Object, e As CtrNumero.ISNumTextChangingEventArgs) Handles c_dim_cco.ISNumTextChanging
        If m_eventoff Then Exit Sub
        If m_fdc Is Nothing Then Exit Sub
        ' Same positive-only refusal as c_dim_nod, written as a single-line If. Every
        ' ISNumTextChanging handler below follows this form.
        If e.ValoreNuovo <= 0.0# Then e.ConsentiModifica = False
    End Sub

    Private Sub c_dim_cco_ISNumTextChanged(sender As Object, e As EventArgs) Handles c_dim_cco.ISNumTextChanged
        If m_eventoff Then Exit Sub
        If m_fdc Is Nothing Then Exit Sub
        ' Write-if-different step for DimensioniAzioniConcentrate. If the stored value already
        ' equals NumValore, nothing is written and no event fires.
        If m_fdc.DimensioniAzioniConcentrate <> c_dim_cco.NumValore Then
            m_fdc.DimensioniAzioniConcentrate = c_dim_cco.NumValore
            SegnalaDatoCambiato()
        End If
    End Sub

    Private Sub c_dim_cdi_ISNumTextChanging(sender As Object, e As CtrNumero.ISNumTextChangingEventArgs) Handles c_dim_cdi.ISNumTextChanging
        If m_eventoff Then Exit Sub
        If m_fdc Is Nothing Then Exit Sub
        If e.ValoreNuovo <= 0.0# Then e.ConsentiModifica = False
    End Sub

    Private Sub c_dim_cdi_ISNumTextChanged(sender As Object, e As EventArgs) Handles c_dim_cdi.ISNumTextChanged
        If m_eventoff Then Exit Sub
        If m_fdc Is Nothing Then Exit Sub
        If m_fdc.DimensioniAzioniDistribuite <> c_dim_cdi.NumValore Then
            m_fdc.DimensioniAzioniDistribuite = c_dim_cdi.NumValore
            SegnalaDatoCambiato()
        End If
    End Sub

    ''' <summary>
    ''' The deformed-shape coefficient follows the same positive-only rule. The designer sets it up
    ''' as Adimensionale, while the other numbers here use NoDim.
    ''' </summary>
    Private Sub c_dim_cde_ISNumTextChanging(sender As Object, e As CtrNumero.ISNumTextChangingEventArgs) Handles c_dim_cde.ISNumTextChanging
        If m_eventoff Then Exit Sub
        If m_fdc Is Nothing Then Exit Sub
        If e.ValoreNuovo <= 0.0# Then e.ConsentiModifica = False
    End Sub

    Private Sub c_dim_cde_ISNumTextChanged(sender As Object, e As EventArgs) Handles c_dim_cde.ISNumTextChanged
        If m_eventoff Then Exit Sub
        If m_fdc Is Nothing Then Exit Sub
        ' CoefficienteDeformata is stored without conversion, like the other c_dim_ numbers.
        If m_fdc.CoefficienteDeformata <> c_dim_cde.NumValore Then
            m_fdc.CoefficienteDeformata = c_dim_cde.NumValore
            SegnalaDatoCambiato()
        End If
    End Sub

    Private Sub c_dim_pde_ISNumTextChanging(sender As Object, e As CtrNumero.ISNumTextChangingEventArgs) Handles c_dim_pde.ISNumTextChanging
        If m_eventoff Then Exit Sub
        If m_fdc Is Nothing Then Exit Sub
        If e.ValoreNuovo <= 0.0# Then e.ConsentiModifica = False
    End Sub

    Private Sub c_dim_pde_ISNumTextChanged(sender As Object, e As EventArgs) Handles c_dim_pde.ISNumTextChanged
        If m_eventoff Then Exit Sub
        If m_fdc Is Nothing Then Exit Sub
        ' PassoDeformata goes through the same write-if-different step. The refusal handler above
        ' keeps typed values above zero.
        If m_fdc.PassoDeformata <> c_dim_pde.NumValore Then
            m_fdc.PassoDeformata = c_dim_pde.NumValore
            SegnalaDatoCambiato()
        End If
    End Sub

    Private Sub c_dim_dso_ISNumTextChanging(sender As Object, e As CtrNumero.ISNumTextChangingEventArgs) Handles c_dim_dso.ISNumTextChanging
        If m_eventoff Then Exit Sub
        If m_fdc Is Nothing Then Exit Sub
        If e.ValoreNuovo <= 0.0# Then e.ConsentiModifica = False
    End Sub

    Private Sub c_dim_dso_ISNumTextChanged(sender As Object, e As EventArgs) Handles c_dim_dso.ISNumTextChanged
        If m_eventoff Then Exit Sub
        If m_fdc Is Nothing Then Exit Sub
        If m_fdc.DimensioniDiagrammiSollecitazione <> c_dim_dso.NumValore Then
            m_fdc.DimensioniDiagrammiSollecitazione = c_dim_dso.NumValore
            SegnalaDatoCambiato()
        End If
    End Sub

    Private Sub c_dim_pso_ISNumTextChanging(sender As Object, e As CtrNumero.ISNumTextChangingEventArgs) Handles c_dim_pso.ISNumTextChanging
        If m_eventoff Then Exit Sub
        If m_fdc Is Nothing Then Exit Sub
        If e.ValoreNuovo <= 0.0# Then e.ConsentiModifica = False
    End Sub

    Private Sub c_dim_pso_ISNumTextChanged(sender As Object, e As EventArgs) Handles c_dim_pso.ISNumTextChanged
        If m_eventoff Then Exit Sub
        If m_fdc Is Nothing Then Exit Sub
        If m_fdc.PassoDiagrammiSollecitazione <> c_dim_pso.NumValore Then
            ' PassoDiagrammiSollecitazione is the last c_dim_ number. All seven of them are stored
            ' from NumValore without conversion.
            m_fdc.PassoDiagrammiSollecitazione = c_dim_pso.NumValore
            SegnalaDatoCambiato()
        End If
    End Sub

    Private Sub c_dim_gso_CheckedChanged(sender As Object, e As EventArgs) Handles c_dim_gso.CheckedChanged
        ' This checkbox has no refusal step: both the ticked and the unticked state are written
        ' through.
        If m_eventoff Then Exit Sub
        If m_fdc Is Nothing Then Exit Sub
        ' Not inverted: the checkbox and MantieniProporzioneSollecitazioni carry the same sense.
        If m_fdc.MantieniProporzioneSollecitazioni <> c_dim_gso.Checked Then
            m_fdc.MantieniProporzioneSollecitazioni = c_dim_gso.Checked
            SegnalaDatoCambiato()
        End If
    End Sub

    Private Sub c_car_trs_ISNumTextChanging(sender As Object, e As CtrNumero.ISNumTextChangingEventArgs) Handles c_car_trs.ISNumTextChanging
        If m_eventoff Then Exit Sub
        If m_fdc Is Nothing Then Exit Sub
        If e.ValoreNuovo <= 0.0# Then e.ConsentiModifica = False
    End Sub

    Private Sub c_car_trs_ISNumTextChanged(sender As Object, e As EventArgs) Handles c_car_trs.ISNumTextChanged
        If m_eventoff Then Exit Sub
        If m_fdc Is Nothing Then Exit Sub
        If m_fdc.AzioniTrattoSpessore <> c_car_trs.NumValore Then
            ' NumValore is narrowed with CSng before storing, so the stored value can differ
            ' slightly from the one typed. For example, 0.1 is kept as 0.100000001490116.
            m_fdc.AzioniTrattoSpessore = CSng(c_car_trs.NumValore)
            ' Raised after the narrowed value is stored, so a listener that reads
            ' AzioniTrattoSpessore sees the value after CSng, not the one typed.
            SegnalaDatoCambiato()
        End If
    End Sub

    ''' <summary>
    ''' Pattern shared by every colour swatch: the picker opens on the current colour, and only OK
    ''' commits the choice. Cancel or closing the dialog leaves both the object and the swatch
    ''' untouched.
    ''' </summary>
    Private Sub c_car_cof_MouseClick(sender As Object, e As MouseEventArgs) Handles c_car_cof.MouseClick
        ' MouseClick is raised for any mouse button, and e.Button is not checked here, so a right
        ' or middle click also opens the picker.
        If m_eventoff Then Exit Sub
        If m_fdc Is Nothing Then Exit Sub
        ' The Using block disposes the dialog whether it ends with OK, with Cancel or by being
        ' closed.
        Using f As New FrmColore
            ' The picker starts from the object's value, not from the swatch's BackColor. The two
            ' match after every refresh or edit here. After an outside change that was not
            ' followed by Fs2Aggiorna, though, the dialog shows the new colour while the swatch
            ' still shows the old one.
            f.ColColore = m_fdc.AzioniColoreForze
            ' ShowDialog is modal, so this handler waits here until the dialog closes. Only
            ' DialogResult.OK goes further.
            If f.ShowDialog() = System.Windows.Forms.DialogResult.OK Then
                ' Compared with ToArgb because Color equality also looks at the colour's name. A named
                ' colour and the same ARGB value built by FromArgb count as equal here, so picking the
                ' same shade raises no event.
                If m_fdc.AzioniColoreForze.ToArgb <> f.ColColore.ToArgb Then
                    ' The object is written first, then the swatch, then the event is raised, so a
                    ' listener already finds both updated.
                    m_fdc.AzioniColoreForze = f.ColColore
                    ' The swatch is repainted here because no refresh follows a user edit. Without
                    ' this line the panel would keep showing the old colour.
                    c_car_cof.BackColor = f.ColColore
                    SegnalaDatoCambiato()
                End If
            End If
        End Using
    End Sub

    Private Sub c_car_coc_MouseClick(sender As Object, e As MouseEventArgs) Handles c_car_coc.MouseClick
        If m_eventoff Then Exit Sub
        If m_fdc Is Nothing Then Exit Sub
        Using f As New FrmColore
            ' Same picker flow as c_car_cof, here for AzioniColoreCoppie and the c_car_coc swatch.
            f.ColColore = m_fdc.AzioniColoreCoppie
            If f.ShowDialog() = System.Windows.Forms.DialogResult.OK Then
                If m_fdc.AzioniColoreCoppie.ToArgb <> f.ColColore.ToArgb Then
                    m_fdc.AzioniColoreCoppie = f.ColColore
                    c_car_coc.BackColor = f.ColColore
                    SegnalaDatoCambiato()
                End If
            End If
        End Using
    End Sub

    Private Sub c_car_cod_MouseClick(sender As Object, e As MouseEventArgs) Handles c_car_cod.MouseClick
        If m_eventoff Then Exit Sub
        If m_fdc Is Nothing Then Exit Sub
        Using f As New FrmColore
            ' Same picker flow, for AzioniColoreDistribuiti and the c_car_cod swatch.
            f.ColColore = m_fdc.AzioniColoreDistribuiti
            If f.ShowDialog() = System.Windows.Forms.DialogResult.OK Then
                If m_fdc.AzioniColoreDistribuiti.ToArgb <> f.ColColore.ToArgb Then
                    m_fdc.AzioniColoreDistribuiti = f.ColColore
                    c_car_cod.BackColor = f.ColColore
                    SegnalaDatoCambiato()
                End If
            End If
        End Using
    End Sub

    Private Sub c_car_tal_ISNumTextChanging(sender As Object, e As CtrNumero.ISNumTextChangingEventArgs) Handles c_car_tal.ISNumTextChanging
        If m_eventoff Then Exit Sub
        If m_fdc Is Nothing Then Exit Sub
        If e.ValoreNuovo <= 0.0# Then e.ConsentiModifica = False
    End Sub

    Private Sub c_car_tal_ISNumTextChanged(sender As Object, e As EventArgs) Handles c_car_tal.ISNumTextChanged
        If m_eventoff Then Exit Sub
        If m_fdc Is Nothing Then Exit Sub
        If m_fdc.AzioniTestoAltezza <> c_car_tal.NumValore Then
            ' AzioniTestoAltezza is narrowed with CSng, like AzioniTrattoSpessore. A height of 2.5
            ' is stored exactly because Single can hold it, while 0.1 is not.
            m_fdc.AzioniTestoAltezza = CSng(c_car_tal.NumValore)
            SegnalaDatoCambiato()
        End If
    End Sub

    Private Sub c_car_tct_MouseClick(sender As Object, e As MouseEventArgs) Handles c_car_tct.MouseClick
        If m_eventoff Then Exit Sub
        If m_fdc Is Nothing Then Exit Sub
        Using f As New FrmColore
            ' The three text swatches of this section edit AzioniTestoColore,
            ' AzioniTestoColoreSfondo and AzioniTestoColoreBordo, each through its own picker.
            f.ColColore = m_fdc.AzioniTestoColore
            If f.ShowDialog() = System.Windows.Forms.DialogResult.OK Then
                If m_fdc.AzioniTestoColore.ToArgb <> f.ColColore.ToArgb Then
                    m_fdc.AzioniTestoColore = f.ColColore
                    c_car_tct.BackColor = f.ColColore
                    SegnalaDatoCambiato()
                End If
            End If
        End Using
    End Sub

    Private Sub c_car_tcs_MouseClick(sender As Object, e As MouseEventArgs) Handles c_car_tcs.MouseClick
        If m_eventoff Then Exit Sub
        If m_fdc Is Nothing Then Exit Sub
        Using f As New FrmColore
            f.ColColore = m_fdc.AzioniTestoColoreSfondo
            If f.ShowDialog() = System.Windows.Forms.DialogResult.OK Then
                If m_fdc.AzioniTestoColoreSfondo.ToArgb <> f.ColColore.ToArgb Then
                    m_fdc.AzioniTestoColoreSfondo = f.ColColore
                    c_car_tcs.BackColor = f.ColColore
                    SegnalaDatoCambiato()
                End If
            End If
        End Using
    End Sub

    Private Sub c_car_tcb_MouseClick(sender As Object, e As MouseEventArgs) Handles c_car_tcb.MouseClick
        If m_eventoff Then Exit Sub
        If m_fdc Is Nothing Then Exit Sub
        Using f As New FrmColore
            f.ColColore = m_fdc.AzioniTestoColoreBordo
            If f.ShowDialog() = System.Windows.Forms.DialogResult.OK Then
                If m_fdc.AzioniTestoColoreBordo.ToArgb <> f.ColColore.ToArgb Then
                    m_fdc.AzioniTestoColoreBordo = f.ColColore
                    c_car_tcb.BackColor = f.ColColore
                    SegnalaDatoCambiato()
                End If
            End If
        End Using
    End Sub

    Private Sub c_sol_trs_ISNumTextChanging(sender As Object, e As CtrNumero.ISNumTextChangingEventArgs) Handles c_sol_trs.ISNumTextChanging
        If m_eventoff Then Exit Sub
        If m_fdc Is Nothing Then Exit Sub
        If e.ValoreNuovo <= 0.0# Then e.ConsentiModifica = False
    End Sub

    Private Sub c_sol_trs_ISNumTextChanged(sender As Object, e As EventArgs) Handles c_sol_trs.ISNumTextChanged
        If m_eventoff Then Exit Sub
        If m_fdc Is Nothing Then Exit Sub
        If m_fdc.SollecitazioniTrattoSpessore <> c_sol_trs.NumValore Then
            ' Same positive-only, narrowed write as c_car_trs, here for
            ' SollecitazioniTrattoSpessore.
            m_fdc.SollecitazioniTrattoSpessore = CSng(c_sol_trs.NumValore)
            SegnalaDatoCambiato()
        End If
    End Sub

    Private Sub c_sol_lbe_MouseClick(sender As Object, e As MouseEventArgs) Handles c_sol_lbe.MouseClick
        If m_eventoff Then Exit Sub
        If m_fdc Is Nothing Then Exit Sub
        Using f As New FrmColore
            ' c_sol_lbe edits SollecitazioniColoreTratti, and c_sol_sfe below edits
            ' SollecitazioniColoreSfondo. The control names do not follow the property names, so
            ' check this pairing before renaming either.
            f.ColColore = m_fdc.SollecitazioniColoreTratti
            If f.ShowDialog() = System.Windows.Forms.DialogResult.OK Then
                If m_fdc.SollecitazioniColoreTratti.ToArgb <> f.ColColore.ToArgb Then
                    m_fdc.SollecitazioniColoreTratti = f.ColColore
                    c_sol_lbe.BackColor = f.ColColore
                    SegnalaDatoCambiato()
                End If
            End If
        End Using
    End Sub

    Private Sub c_sol_sfe_MouseClick(sender As Object, e As MouseEventArgs) Handles c_sol_sfe.MouseClick
        If m_eventoff Then Exit Sub
        If m_fdc Is Nothing Then Exit Sub
        Using f As New FrmColore
            f.ColColore = m_fdc.SollecitazioniColoreSfondo
            If f.ShowDialog() = System.Windows.Forms.DialogResult.OK Then
                If m_fdc.SollecitazioniColoreSfondo.ToArgb <> f.ColColore.ToArgb Then
                    m_fdc.SollecitazioniColoreSfondo = f.ColColore
                    c_sol_sfe.BackColor = f.ColColore
                    SegnalaDatoCambiato()
                End If
            End If
        End Using
    End Sub

    Private Sub c_sol_con_MouseClick(sender As Object, e As MouseEventArgs) Handles c_sol_con.MouseClick
        If m_eventoff Then Exit Sub
        If m_fdc Is Nothing Then Exit Sub
        Using f As New FrmColore
            ' c_sol_con, c_sol_cot and c_sol_com edit SollecitazioniColoreN, SollecitazioniColoreT
            ' and SollecitazioniColoreM, in that order.
            f.ColColore = m_fdc.SollecitazioniColoreN
            If f.ShowDialog() = System.Windows.Forms.DialogResult.OK Then
                If m_fdc.SollecitazioniColoreN.ToArgb <> f.ColColore.ToArgb Then
                    m_fdc.SollecitazioniColoreN = f.ColColore
                    c_sol_con.BackColor = f.ColColore
                    SegnalaDatoCambiato()
                End If
            End If
        End Using
    End Sub

    Private Sub c_sol_cot_MouseClick(sender As Object, e As MouseEventArgs) Handles c_sol_cot.MouseClick
        If m_eventoff Then Exit Sub
        If m_fdc Is Nothing Then Exit Sub
        Using f As New FrmColore
            f.ColColore = m_fdc.SollecitazioniColoreT
            If f.ShowDialog() = System.Windows.Forms.DialogResult.OK Then
                If m_fdc.SollecitazioniColoreT.ToArgb <> f.ColColore.ToArgb Then
                    m_fdc.SollecitazioniColoreT = f.ColColore
                    c_sol_cot.BackColor = f.ColColore
                    SegnalaDatoCambiato()
                End If
            End If
        End Using
    End Sub

    Private Sub c_sol_com_MouseClick(sender As Object, e As MouseEventArgs) Handles c_sol_com.MouseClick
        If m_eventoff Then Exit Sub
        If m_fdc Is Nothing Then Exit Sub
        Using f As New FrmColore
            f.ColColore = m_fdc.SollecitazioniColoreM
            If f.ShowDialog() = System.Windows.Forms.DialogResult.OK Then
                If m_fdc.SollecitazioniColoreM.ToArgb <> f.ColColore.ToArgb Then
                    m_fdc.SollecitazioniColoreM = f.ColColore
                    c_sol_com.BackColor = f.ColColore
                    SegnalaDatoCambiato()
                End If
            End If
        End Using
    End Sub

    Private Sub c_sol_def_MouseClick(sender As Object, e As MouseEventArgs) Handles c_sol_def.MouseClick
        If m_eventoff Then Exit Sub
        If m_fdc Is Nothing Then Exit Sub
        Using f As New FrmColore
            ' SollecitazioniColoreDefo is the sixth and last colour swatch of this section before
            ' its text settings.
            f.ColColore = m_fdc.SollecitazioniColoreDefo
            If f.ShowDialog() = System.Windows.Forms.DialogResult.OK Then
                If m_fdc.SollecitazioniColoreDefo.ToArgb <> f.ColColore.ToArgb Then
                    m_fdc.SollecitazioniColoreDefo = f.ColColore
                    c_sol_def.BackColor = f.ColColore
                    SegnalaDatoCambiato()
                End If
            End If
        End Using
    End Sub

    Private Sub c_sol_tal_ISNumTextChanging(sender As Object, e As CtrNumero.ISNumTextChangingEventArgs) Handles c_sol_tal.ISNumTextChanging
        If m_eventoff Then Exit Sub
        If m_fdc Is Nothing Then Exit Sub
        If e.ValoreNuovo <= 0.0# Then e.ConsentiModifica = False
    End Sub

    Private Sub c_sol_tal_ISNumTextChanged(sender As Object, e As EventArgs) Handles c_sol_tal.ISNumTextChanged
        If m_eventoff Then Exit Sub
        If m_fdc Is Nothing Then Exit Sub
        If m_fdc.SollecitazioniTestoAltezza <> c_sol_tal.NumValore Then
            ' Narrowed with CSng, like the other text heights. Zero and negative values were
            ' already refused by c_sol_tal_ISNumTextChanging.
            m_fdc.SollecitazioniTestoAltezza = CSng(c_sol_tal.NumValore)
            SegnalaDatoCambiato()
        End If
    End Sub

    Private Sub c_sol_tct_MouseClick(sender As Object, e As MouseEventArgs) Handles c_sol_tct.MouseClick
        If m_eventoff Then Exit Sub
        If m_fdc Is Nothing Then Exit Sub
        Using f As New FrmColore
            ' The text swatches of this section edit the SollecitazioniTesto colour properties,
            ' following the same order as in the Azioni section.
            f.ColColore = m_fdc.SollecitazioniTestoColore
            If f.ShowDialog() = System.Windows.Forms.DialogResult.OK Then
                If m_fdc.SollecitazioniTestoColore.ToArgb <> f.ColColore.ToArgb Then
                    m_fdc.SollecitazioniTestoColore = f.ColColore
                    c_sol_tct.BackColor = f.ColColore
                    SegnalaDatoCambiato()
                End If
            End If
        End Using
    End Sub

    Private Sub c_sol_tcs_MouseClick(sender As Object, e As MouseEventArgs) Handles c_sol_tcs.MouseClick
        If m_eventoff Then Exit Sub
        If m_fdc Is Nothing Then Exit Sub
        Using f As New FrmColore
            f.ColColore = m_fdc.SollecitazioniTestoColoreSfondo
            If f.ShowDialog() = System.Windows.Forms.DialogResult.OK Then
                If m_fdc.SollecitazioniTestoColoreSfondo.ToArgb <> f.ColColore.ToArgb Then
                    m_fdc.SollecitazioniTestoColoreSfondo = f.ColColore
                    c_sol_tcs.BackColor = f.ColColore
                    SegnalaDatoCambiato()
                End If
            End If
        End Using
    End Sub

    Private Sub c_sol_tcb_MouseClick(sender As Object, e As MouseEventArgs) Handles c_sol_tcb.MouseClick
        If m_eventoff Then Exit Sub
        If m_fdc Is Nothing Then Exit Sub
        Using f As New FrmColore
            f.ColColore = m_fdc.SollecitazioniTestoColoreBordo
            If f.ShowDialog() = System.Windows.Forms.DialogResult.OK Then
                If m_fdc.SollecitazioniTestoColoreBordo.ToArgb <> f.ColColore.ToArgb Then
                    m_fdc.SollecitazioniTestoColoreBordo = f.ColColore
                    c_sol_tcb.BackColor = f.ColColore
                    SegnalaDatoCambiato()
                End If
            End If
        End Using
    End Sub

    Private Sub c_rev_trs_ISNumTextChanging(sender As Object, e As CtrNumero.ISNumTextChangingEventArgs) Handles c_rev_trs.ISNumTextChanging
        If m_eventoff Then Exit Sub
        If m_fdc Is Nothing Then Exit Sub
        If e.ValoreNuovo <= 0.0# Then e.ConsentiModifica = False
    End Sub

    Private Sub c_rev_trs_ISNumTextChanged(sender As Object, e As EventArgs) Handles c_rev_trs.ISNumTextChanged
        If m_eventoff Then Exit Sub
        If m_fdc Is Nothing Then Exit Sub
        If m_fdc.ReazioniTrattoSpessore <> c_rev_trs.NumValore Then
            ' The Reazioni section uses the same stroke, colour and text pattern as the Azioni
            ' section, but with two colour swatches instead of three.
            m_fdc.ReazioniTrattoSpessore = CSng(c_rev_trs.NumValore)
            SegnalaDatoCambiato()
        End If
    End Sub

    Private Sub c_rev_cof_MouseClick(sender As Object, e As MouseEventArgs) Handles c_rev_cof.MouseClick
        If m_eventoff Then Exit Sub
        If m_fdc Is Nothing Then Exit Sub
        Using f As New FrmColore
            ' ReazioniColoreForze and ReazioniColoreCoppie are separate properties from their
            ' Azioni counterparts, so editing one set leaves the other unchanged.
            f.ColColore = m_fdc.ReazioniColoreForze
            If f.ShowDialog() = System.Windows.Forms.DialogResult.OK Then
                If m_fdc.ReazioniColoreForze.ToArgb <> f.ColColore.ToArgb Then
                    m_fdc.ReazioniColoreForze = f.ColColore
                    c_rev_cof.BackColor = f.ColColore
                    SegnalaDatoCambiato()
                End If
            End If
        End Using
    End Sub

    Private Sub c_rev_coc_MouseClick(sender As Object, e As MouseEventArgs) Handles c_rev_coc.MouseClick
        If m_eventoff Then Exit Sub
        If m_fdc Is Nothing Then Exit Sub
        Using f As New FrmColore
            f.ColColore = m_fdc.ReazioniColoreCoppie
            If f.ShowDialog() = System.Windows.Forms.DialogResult.OK Then
                If m_fdc.ReazioniColoreCoppie.ToArgb <> f.ColColore.ToArgb Then
                    m_fdc.ReazioniColoreCoppie = f.ColColore
                    c_rev_coc.BackColor = f.ColColore
                    SegnalaDatoCambiato()
                End If
            End If
        End Using
    End Sub

    Private Sub c_rev_tal_ISNumTextChanging(sender As Object, e As CtrNumero.ISNumTextChangingEventArgs) Handles c_rev_tal.ISNumTextChanging
        If m_eventoff Then Exit Sub
        If m_fdc Is Nothing Then Exit Sub
        If e.ValoreNuovo <= 0.0# Then e.ConsentiModifica = False
    End Sub

    Private Sub c_rev_tal_ISNumTextChanged(sender As Object, e As EventArgs) Handles c_rev_tal.ISNumTextChanged
        If m_eventoff Then Exit Sub
        If m_fdc Is Nothing Then Exit Sub
        If m_fdc.ReazioniTestoAltezza <> c_rev_tal.NumValore Then
            ' ReazioniTestoAltezza is narrowed with CSng, like every text height in this control.
            m_fdc.ReazioniTestoAltezza = CSng(c_rev_tal.NumValore)
            SegnalaDatoCambiato()
        End If
    End Sub

    Private Sub c_rev_tct_MouseClick(sender As Object, e As MouseEventArgs) Handles c_rev_tct.MouseClick
        If m_eventoff Then Exit Sub
        If m_fdc Is Nothing Then Exit Sub
        Using f As New FrmColore
            f.ColColore = m_fdc.ReazioniTestoColore
            If f.ShowDialog() = System.Windows.Forms.DialogResult.OK Then
                If m_fdc.ReazioniTestoColore.ToArgb <> f.ColColore.ToArgb Then
                    m_fdc.ReazioniTestoColore = f.ColColore
                    c_rev_tct.BackColor = f.ColColore
                    SegnalaDatoCambiato()
                End If
            End If
        End Using
    End Sub

    Private Sub c_rev_tcs_MouseClick(sender As Object, e As MouseEventArgs) Handles c_rev_tcs.MouseClick
        If m_eventoff Then Exit Sub
        If m_fdc Is Nothing Then Exit Sub
        Using f As New FrmColore
            f.ColColore = m_fdc.ReazioniTestoColoreSfondo
            If f.ShowDialog() = System.Windows.Forms.DialogResult.OK Then
                If m_fdc.ReazioniTestoColoreSfondo.ToArgb <> f.ColColore.ToArgb Then
                    m_fdc.ReazioniTestoColoreSfondo = f.ColColore
                    c_rev_tcs.BackColor = f.ColColore
                    SegnalaDatoCambiato()
                End If
            End If
        End Using
    End Sub

    Private Sub c_rev_tcb_MouseClick(sender As Object, e As MouseEventArgs) Handles c_rev_tcb.MouseClick
        If m_eventoff Then Exit Sub
        If m_fdc Is Nothing Then Exit Sub
        Using f As New FrmColore
            ' This is the last colour handler. Like the others, it repaints only its own swatch
            ' and leaves every other control as it was.
            f.ColColore = m_fdc.ReazioniTestoColoreBordo
            If f.ShowDialog() = System.Windows.Forms.DialogResult.OK Then
                If m_fdc.ReazioniTestoColoreBordo.ToArgb <> f.ColColore.ToArgb Then
                    m_fdc.ReazioniTestoColoreBordo = f.ColColore
                    c_rev_tcb.BackColor = f.ColColore
                    SegnalaDatoCambiato()
                End If
            End If
        End Using
    End Sub

    ''' <summary>
    ''' Per-type display options live in nested objects of m_fdc. The edit goes into that nested
    ''' object, with the same inverted "drawn" sense as the checkboxes above.
    ''' </summary>
    Private Sub c_panten6_nod_dinf_CheckedChanged(sender As Object, e As EventArgs) Handles c_panten6_nod_dinf.CheckedChanged
        If m_eventoff Then Exit Sub
        If m_fdc Is Nothing Then Exit Sub
        ' OpzioniNodoBase is read afresh on every edit. If m_fdc later holds a different nested
        ' object, edits go to that one even before a refresh.
        If m_fdc.OpzioniNodoBase.NascondiInformazioni <> Not (c_panten6_nod_dinf.Checked) Then
            m_fdc.OpzioniNodoBase.NascondiInformazioni = Not (c_panten6_nod_dinf.Checked)
            SegnalaDatoCambiato()
        End If
    End Sub

    Private Sub c_panten6_nod_tal_ISNumTextChanging(sender As Object, e As CtrNumero.ISNumTextChangingEventArgs) Handles c_panten6_nod_tal.ISNumTextChanging
        If m_eventoff Then Exit Sub
        If m_fdc Is Nothing Then Exit Sub
        ' Node text height gets the same positive-only refusal as every other number here.
        If e.ValoreNuovo <= 0.0# Then e.ConsentiModifica = False
    End Sub

    Private Sub c_panten6_nod_tal_ISNumTextChanged(sender As Object, e As EventArgs) Handles c_panten6_nod_tal.ISNumTextChanged
        If m_eventoff Then Exit Sub
        If m_fdc Is Nothing Then Exit Sub
        If m_fdc.OpzioniNodoBase.TestoAltezza <> c_panten6_nod_tal.NumValore Then
            ' Text heights for nodes and elements are narrowed to Single like the other stroke and
            ' text sizes. Zero and negative values are already refused by the matching
            ' ISNumTextChanging handler.
            m_fdc.OpzioniNodoBase.TestoAltezza = CSng(c_panten6_nod_tal.NumValore)
            SegnalaDatoCambiato()
        End If
    End Sub

    Private Sub c_panten6_mol_dinf_CheckedChanged(sender As Object, e As EventArgs) Handles c_panten6_mol_dinf.CheckedChanged
        If m_eventoff Then Exit Sub
        If m_fdc Is Nothing Then Exit Sub
        ' The handlers for OpzioniEleMollaBase, OpzioniEleAstaBase, OpzioniEleTraveBase and
        ' OpzioniEleTraveWinklerBase repeat the node pair, using TestoAltezzaBase in place of
        ' TestoAltezza.
        If m_fdc.OpzioniEleMollaBase.NascondiInformazioni <> Not (c_panten6_mol_dinf.Checked) Then
            m_fdc.OpzioniEleMollaBase.NascondiInformazioni = Not (c_panten6_mol_dinf.Checked)
            SegnalaDatoCambiato()
        End If
    End Sub

    Private Sub c_panten6_mol_tal_ISNumTextChanging(sender As Object, e As CtrNumero.ISNumTextChangingEventArgs) Handles c_panten6_mol_tal.ISNumTextChanging
        If m_eventoff Then Exit Sub
        If m_fdc Is Nothing Then Exit Sub
        If e.ValoreNuovo <= 0.0# Then e.ConsentiModifica = False
    End Sub

    Private Sub c_panten6_mol_tal_ISNumTextChanged(sender As Object, e As EventArgs) Handles c_panten6_mol_tal.ISNumTextChanged
        If m_eventoff Then Exit Sub
        If m_fdc Is Nothing Then Exit Sub
        If m_fdc.OpzioniEleMollaBase.TestoAltezzaBase <> c_panten6_mol_tal.NumValore Then
            ' Written to TestoAltezzaBase, the same property CtrAggiorna loads into
            ' c_panten6_mol_tal, so a reload shows what was stored here.
            m_fdc.OpzioniEleMollaBase.TestoAltezzaBase = CSng(c_panten6_mol_tal.NumValore)
            SegnalaDatoCambiato()
        End If
    End Sub

    Private Sub c_panten6_ast_dinf_CheckedChanged(sender As Object, e As EventArgs) Handles c_panten6_ast_dinf.CheckedChanged
        If m_eventoff Then Exit Sub
        If m_fdc Is Nothing Then Exit Sub
        If m_fdc.OpzioniEleAstaBase.NascondiInformazioni <> Not (c_panten6_ast_dinf.Checked) Then
            m_fdc.OpzioniEleAstaBase.NascondiInformazioni = Not (c_panten6_ast_dinf.Checked)
            SegnalaDatoCambiato()
        End If
    End Sub

    Private Sub c_panten6_ast_tal_ISNumTextChanging(sender As Object, e As CtrNumero.ISNumTextChangingEventArgs) Handles c_panten6_ast_tal.ISNumTextChanging
        If m_eventoff Then Exit Sub
        If m_fdc Is Nothing Then Exit Sub
        If e.ValoreNuovo <= 0.0# Then e.ConsentiModifica = False
    End Sub

    Private Sub c_panten6_ast_tal_ISNumTextChanged(sender As Object, e As EventArgs) Handles c_panten6_ast_tal.ISNumTextChanged
        If m_eventoff Then Exit Sub
        If m_fdc Is Nothing Then Exit Sub
        If m_fdc.OpzioniEleAstaBase.TestoAltezzaBase <> c_panten6_ast_tal.NumValore Then
            ' Same narrowed write for OpzioniEleAstaBase. Its refusal handler above keeps the
            ' typed value above zero.
            m_fdc.OpzioniEleAstaBase.TestoAltezzaBase = CSng(c_panten6_ast_tal.NumValore)
            SegnalaDatoCambiato()
        End If
    End Sub

    Private Sub c_panten6_trv_dinf_CheckedChanged(sender As Object, e As EventArgs) Handles c_panten6_trv_dinf.CheckedChanged
        If m_eventoff Then Exit Sub
        If m_fdc Is Nothing Then Exit Sub
        If m_fdc.OpzioniEleTraveBase.NascondiInformazioni <> Not (c_panten6_trv_dinf.Checked) Then
            m_fdc.OpzioniEleTraveBase.NascondiInformazioni = Not (c_panten6_trv_dinf.Checked)
            SegnalaDatoCambiato()
        End If
    End Sub

    Private Sub c_panten6_trv_tal_ISNumTextChanging(sender As Object, e As CtrNumero.ISNumTextChangingEventArgs) Handles c_panten6_trv_tal.ISNumTextChanging
        If m_eventoff Then Exit Sub
        If m_fdc Is Nothing Then Exit Sub
        If e.ValoreNuovo <= 0.0# Then e.ConsentiModifica = False
    End Sub

    Private Sub c_panten6_trv_tal_ISNumTextChanged(sender As Object, e As EventArgs) Handles c_panten6_trv_tal.ISNumTextChanged
        If m_eventoff Then Exit Sub
        If m_fdc Is Nothing Then Exit Sub
        If m_fdc.OpzioniEleTraveBase.TestoAltezzaBase <> c_panten6_trv_tal.NumValore Then
            ' Same narrowed write for OpzioniEleTraveBase.TestoAltezzaBase.
            m_fdc.OpzioniEleTraveBase.TestoAltezzaBase = CSng(c_panten6_trv_tal.NumValore)
            SegnalaDatoCambiato()
        End If
    End Sub

    Private Sub c_panten6_twk_dinf_CheckedChanged(sender As Object, e As EventArgs) Handles c_panten6_twk_dinf.CheckedChanged
        If m_eventoff Then Exit Sub
        If m_fdc Is Nothing Then Exit Sub
        If m_fdc.OpzioniEleTraveWinklerBase.NascondiInformazioni <> Not (c_panten6_twk_dinf.Checked) Then
            m_fdc.OpzioniEleTraveWinklerBase.NascondiInformazioni = Not (c_panten6_twk_dinf.Checked)
            SegnalaDatoCambiato()
        End If
    End Sub

    Private Sub c_panten6_twk_tal_ISNumTextChanging(sender As Object, e As CtrNumero.ISNumTextChangingEventArgs) Handles c_panten6_twk_tal.ISNumTextChanging
        If m_eventoff Then Exit Sub
        If m_fdc Is Nothing Then Exit Sub
        ' Like every refusal handler here, it applies only to typed input, not to values loaded by
        ' CtrAggiorna while m_eventoff is set.
        If e.ValoreNuovo <= 0.0# Then e.ConsentiModifica = False
    End Sub

    Private Sub c_panten6_twk_tal_ISNumTextChanged(sender As Object, e As EventArgs) Handles c_panten6_twk_tal.ISNumTextChanged
        If m_eventoff Then Exit Sub
        If m_fdc Is Nothing Then Exit Sub
        If m_fdc.OpzioniEleTraveWinklerBase.TestoAltezzaBase <> c_panten6_twk_tal.NumValore Then
            ' The Winkler text height is narrowed, written into OpzioniEleTraveWinklerBase and
            ' then announced through ISDatoCambiato, the same as every other edit.
            m_fdc.OpzioniEleTraveWinklerBase.TestoAltezzaBase = CSng(c_panten6_twk_tal.NumValore)
            SegnalaDatoCambiato()
        End If
    End Sub

End Class
