<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class CtrFs2DisegnoCad
    Inherits System.Windows.Forms.UserControl

    'UserControl esegue l'override del metodo Dispose per pulire l'elenco dei componenti.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

    'Richiesto da Progettazione Windows Form
    Private components As System.ComponentModel.IContainer

    'NOTA: la procedura che segue è richiesta da Progettazione Windows Form
    'Può essere modificata in Progettazione Windows Form.  
    'Non modificarla mediante l'editor del codice.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        c_dis_nno = New System.Windows.Forms.CheckBox()
        c_dis_ncn = New System.Windows.Forms.CheckBox()
        c_dis_nel = New System.Windows.Forms.CheckBox()
        c_dis_nce = New System.Windows.Forms.CheckBox()
        c_dis_nde = New System.Windows.Forms.CheckBox()
        c_dis_nre = New System.Windows.Forms.CheckBox()
        c_dis_nso = New System.Windows.Forms.CheckBox()
        c_pancol = New MideVan.CtrPanColonna()
        c_panten1 = New MideVan.CtrPanTendina()
        c_panten1_pan = New System.Windows.Forms.Panel()
        c_panten2 = New MideVan.CtrPanTendina()
        c_panten2_pan = New System.Windows.Forms.Panel()
        c_dim_gso = New System.Windows.Forms.CheckBox()
        Label6 = New System.Windows.Forms.Label()
        c_dim_pso = New MideVan.CtrNumero()
        Label8 = New System.Windows.Forms.Label()
        c_dim_dso = New MideVan.CtrNumero()
        Label5 = New System.Windows.Forms.Label()
        c_dim_pde = New MideVan.CtrNumero()
        Label4 = New System.Windows.Forms.Label()
        c_dim_cde = New MideVan.CtrNumero()
        Label1 = New System.Windows.Forms.Label()
        c_dim_nod = New MideVan.CtrNumero()
        c_dim_cco = New MideVan.CtrNumero()
        Label3 = New System.Windows.Forms.Label()
        c_dim_cdi = New MideVan.CtrNumero()
        Label2 = New System.Windows.Forms.Label()
        c_panten3 = New MideVan.CtrPanTendina()
        c_panten3_pan = New System.Windows.Forms.Panel()
        Label13 = New System.Windows.Forms.Label()
        c_car_tcb = New System.Windows.Forms.Panel()
        Label14 = New System.Windows.Forms.Label()
        c_car_tcs = New System.Windows.Forms.Panel()
        Label15 = New System.Windows.Forms.Label()
        c_car_tct = New System.Windows.Forms.Panel()
        c_car_tal = New MideVan.CtrNumero()
        Label12 = New System.Windows.Forms.Label()
        Label11 = New System.Windows.Forms.Label()
        c_car_cod = New System.Windows.Forms.Panel()
        Label10 = New System.Windows.Forms.Label()
        c_car_coc = New System.Windows.Forms.Panel()
        Label9 = New System.Windows.Forms.Label()
        c_car_cof = New System.Windows.Forms.Panel()
        c_car_trs = New MideVan.CtrNumero()
        Label7 = New System.Windows.Forms.Label()
        c_panten4 = New MideVan.CtrPanTendina()
        c_panten4_pan = New System.Windows.Forms.Panel()
        Label24 = New System.Windows.Forms.Label()
        c_sol_def = New System.Windows.Forms.Panel()
        Label25 = New System.Windows.Forms.Label()
        c_sol_com = New System.Windows.Forms.Panel()
        Label26 = New System.Windows.Forms.Label()
        c_sol_cot = New System.Windows.Forms.Panel()
        Label16 = New System.Windows.Forms.Label()
        c_sol_tcb = New System.Windows.Forms.Panel()
        Label17 = New System.Windows.Forms.Label()
        c_sol_tcs = New System.Windows.Forms.Panel()
        Label18 = New System.Windows.Forms.Label()
        c_sol_tct = New System.Windows.Forms.Panel()
        c_sol_tal = New MideVan.CtrNumero()
        Label19 = New System.Windows.Forms.Label()
        Label20 = New System.Windows.Forms.Label()
        c_sol_con = New System.Windows.Forms.Panel()
        Label21 = New System.Windows.Forms.Label()
        c_sol_sfe = New System.Windows.Forms.Panel()
        Label22 = New System.Windows.Forms.Label()
        c_sol_lbe = New System.Windows.Forms.Panel()
        c_sol_trs = New MideVan.CtrNumero()
        Label23 = New System.Windows.Forms.Label()
        c_panten5 = New MideVan.CtrPanTendina()
        c_panten5_pan = New System.Windows.Forms.Panel()
        Label27 = New System.Windows.Forms.Label()
        c_rev_tcb = New System.Windows.Forms.Panel()
        Label28 = New System.Windows.Forms.Label()
        c_rev_tcs = New System.Windows.Forms.Panel()
        Label29 = New System.Windows.Forms.Label()
        c_rev_tct = New System.Windows.Forms.Panel()
        c_rev_tal = New MideVan.CtrNumero()
        Label30 = New System.Windows.Forms.Label()
        Label32 = New System.Windows.Forms.Label()
        c_rev_coc = New System.Windows.Forms.Panel()
        Label33 = New System.Windows.Forms.Label()
        c_rev_cof = New System.Windows.Forms.Panel()
        c_rev_trs = New MideVan.CtrNumero()
        Label34 = New System.Windows.Forms.Label()
        c_panten6 = New MideVan.CtrPanTendina()
        c_panten6_pan = New System.Windows.Forms.Panel()
        c_panten6_nod_tal = New MideVan.CtrNumero()
        Label37 = New System.Windows.Forms.Label()
        c_panten6_gnod = New System.Windows.Forms.GroupBox()
        c_panten6_nod_dinf = New System.Windows.Forms.CheckBox()
        c_panten6_gmol = New System.Windows.Forms.GroupBox()
        c_panten6_mol_dinf = New System.Windows.Forms.CheckBox()
        c_panten6_mol_tal = New MideVan.CtrNumero()
        Label31 = New System.Windows.Forms.Label()
        c_panten6_gast = New System.Windows.Forms.GroupBox()
        c_panten6_ast_dinf = New System.Windows.Forms.CheckBox()
        c_panten6_ast_tal = New MideVan.CtrNumero()
        Label35 = New System.Windows.Forms.Label()
        c_panten6_gtrv = New System.Windows.Forms.GroupBox()
        c_panten6_trv_dinf = New System.Windows.Forms.CheckBox()
        c_panten6_trv_tal = New MideVan.CtrNumero()
        Label36 = New System.Windows.Forms.Label()
        c_panten6_gtwk = New System.Windows.Forms.GroupBox()
        c_panten6_twk_dinf = New System.Windows.Forms.CheckBox()
        c_panten6_twk_tal = New MideVan.CtrNumero()
        Label38 = New System.Windows.Forms.Label()
        c_pancol.SuspendLayout()
        c_panten1.SuspendLayout()
        c_panten1_pan.SuspendLayout()
        c_panten2.SuspendLayout()
        c_panten2_pan.SuspendLayout()
        c_panten3.SuspendLayout()
        c_panten3_pan.SuspendLayout()
        c_panten4.SuspendLayout()
        c_panten4_pan.SuspendLayout()
        c_panten5.SuspendLayout()
        c_panten5_pan.SuspendLayout()
        c_panten6.SuspendLayout()
        c_panten6_pan.SuspendLayout()
        c_panten6_gnod.SuspendLayout()
        c_panten6_gmol.SuspendLayout()
        c_panten6_gast.SuspendLayout()
        c_panten6_gtrv.SuspendLayout()
        c_panten6_gtwk.SuspendLayout()
        SuspendLayout()
        ' 
        ' c_dis_nno
        ' 
        c_dis_nno.AutoSize = True
        c_dis_nno.Location = New System.Drawing.Point(5, 5)
        c_dis_nno.Name = "c_dis_nno"
        c_dis_nno.Size = New System.Drawing.Size(93, 17)
        c_dis_nno.TabIndex = 0
        c_dis_nno.Text = "Disegna i nodi"
        c_dis_nno.UseVisualStyleBackColor = True
        ' 
        ' c_dis_ncn
        ' 
        c_dis_ncn.AutoSize = True
        c_dis_ncn.Location = New System.Drawing.Point(5, 28)
        c_dis_ncn.Name = "c_dis_ncn"
        c_dis_ncn.Size = New System.Drawing.Size(135, 17)
        c_dis_ncn.TabIndex = 1
        c_dis_ncn.Text = "Disegna i carichi nodali"
        c_dis_ncn.UseVisualStyleBackColor = True
        ' 
        ' c_dis_nel
        ' 
        c_dis_nel.AutoSize = True
        c_dis_nel.Location = New System.Drawing.Point(5, 51)
        c_dis_nel.Name = "c_dis_nel"
        c_dis_nel.Size = New System.Drawing.Size(120, 17)
        c_dis_nel.TabIndex = 2
        c_dis_nel.Text = "Disegna gli elementi"
        c_dis_nel.UseVisualStyleBackColor = True
        ' 
        ' c_dis_nce
        ' 
        c_dis_nce.AutoSize = True
        c_dis_nce.Location = New System.Drawing.Point(5, 74)
        c_dis_nce.Name = "c_dis_nce"
        c_dis_nce.Size = New System.Drawing.Size(170, 17)
        c_dis_nce.TabIndex = 3
        c_dis_nce.Text = "Disegna i carichi sugli elementi"
        c_dis_nce.UseVisualStyleBackColor = True
        ' 
        ' c_dis_nde
        ' 
        c_dis_nde.AutoSize = True
        c_dis_nde.Location = New System.Drawing.Point(5, 97)
        c_dis_nde.Name = "c_dis_nde"
        c_dis_nde.Size = New System.Drawing.Size(126, 17)
        c_dis_nde.TabIndex = 4
        c_dis_nde.Text = "Disegna la deformata"
        c_dis_nde.UseVisualStyleBackColor = True
        ' 
        ' c_dis_nre
        ' 
        c_dis_nre.AutoSize = True
        c_dis_nre.Location = New System.Drawing.Point(5, 143)
        c_dis_nre.Name = "c_dis_nre"
        c_dis_nre.Size = New System.Drawing.Size(157, 17)
        c_dis_nre.TabIndex = 6
        c_dis_nre.Text = "Disegna le reazioni vincolari"
        c_dis_nre.UseVisualStyleBackColor = True
        ' 
        ' c_dis_nso
        ' 
        c_dis_nso.AutoSize = True
        c_dis_nso.Location = New System.Drawing.Point(5, 120)
        c_dis_nso.Name = "c_dis_nso"
        c_dis_nso.Size = New System.Drawing.Size(138, 17)
        c_dis_nso.TabIndex = 5
        c_dis_nso.Text = "Disegna le sollecitazioni"
        c_dis_nso.UseVisualStyleBackColor = True
        ' 
        ' c_pancol
        ' 
        c_pancol.AutoSize = True
        c_pancol.Controls.Add(c_panten1)
        c_pancol.Controls.Add(c_panten2)
        c_pancol.Controls.Add(c_panten3)
        c_pancol.Controls.Add(c_panten4)
        c_pancol.Controls.Add(c_panten5)
        c_pancol.Controls.Add(c_panten6)
        c_pancol.Location = New System.Drawing.Point(3, 3)
        c_pancol.Name = "c_pancol"
        c_pancol.Size = New System.Drawing.Size(263, 1613)
        c_pancol.TabIndex = 7
        ' 
        ' c_panten1
        ' 
        c_panten1.Controls.Add(c_panten1_pan)
        c_panten1.Location = New System.Drawing.Point(3, 3)
        c_panten1.Name = "c_panten1"
        c_panten1.PanColoreSfondoTitolo0 = Color.FromArgb(CByte(206), CByte(255), CByte(206))
        c_panten1.PanColoreSfondoTitolo1 = Color.White
        c_panten1.PanColoreTestoTitolo = Color.Black
        c_panten1.PanImmagine = Nothing
        c_panten1.PanTitolo = "Elementi rappresentati"
        c_panten1.Size = New System.Drawing.Size(257, 188)
        c_panten1.TabIndex = 9
        ' 
        ' c_panten1_pan
        ' 
        c_panten1_pan.Controls.Add(c_dis_nno)
        c_panten1_pan.Controls.Add(c_dis_nre)
        c_panten1_pan.Controls.Add(c_dis_nel)
        c_panten1_pan.Controls.Add(c_dis_nde)
        c_panten1_pan.Controls.Add(c_dis_ncn)
        c_panten1_pan.Controls.Add(c_dis_nso)
        c_panten1_pan.Controls.Add(c_dis_nce)
        c_panten1_pan.Dock = DockStyle.Fill
        c_panten1_pan.Location = New System.Drawing.Point(0, 20)
        c_panten1_pan.Name = "c_panten1_pan"
        c_panten1_pan.Size = New System.Drawing.Size(257, 168)
        c_panten1_pan.TabIndex = 8
        ' 
        ' c_panten2
        ' 
        c_panten2.Controls.Add(c_panten2_pan)
        c_panten2.Location = New System.Drawing.Point(3, 197)
        c_panten2.Name = "c_panten2"
        c_panten2.PanColoreSfondoTitolo0 = Color.FromArgb(CByte(206), CByte(255), CByte(206))
        c_panten2.PanColoreSfondoTitolo1 = Color.White
        c_panten2.PanColoreTestoTitolo = Color.Black
        c_panten2.PanImmagine = Nothing
        c_panten2.PanTitolo = "Dimensioni per la rappresentazione schematica"
        c_panten2.Size = New System.Drawing.Size(257, 227)
        c_panten2.TabIndex = 8
        ' 
        ' c_panten2_pan
        ' 
        c_panten2_pan.Controls.Add(c_dim_gso)
        c_panten2_pan.Controls.Add(Label6)
        c_panten2_pan.Controls.Add(c_dim_pso)
        c_panten2_pan.Controls.Add(Label8)
        c_panten2_pan.Controls.Add(c_dim_dso)
        c_panten2_pan.Controls.Add(Label5)
        c_panten2_pan.Controls.Add(c_dim_pde)
        c_panten2_pan.Controls.Add(Label4)
        c_panten2_pan.Controls.Add(c_dim_cde)
        c_panten2_pan.Controls.Add(Label1)
        c_panten2_pan.Controls.Add(c_dim_nod)
        c_panten2_pan.Controls.Add(c_dim_cco)
        c_panten2_pan.Controls.Add(Label3)
        c_panten2_pan.Controls.Add(c_dim_cdi)
        c_panten2_pan.Controls.Add(Label2)
        c_panten2_pan.Dock = DockStyle.Fill
        c_panten2_pan.Location = New System.Drawing.Point(0, 20)
        c_panten2_pan.Name = "c_panten2_pan"
        c_panten2_pan.Size = New System.Drawing.Size(257, 207)
        c_panten2_pan.TabIndex = 8
        ' 
        ' c_dim_gso
        ' 
        c_dim_gso.AutoSize = True
        c_dim_gso.Location = New System.Drawing.Point(6, 187)
        c_dim_gso.Name = "c_dim_gso"
        c_dim_gso.Size = New System.Drawing.Size(239, 17)
        c_dim_gso.TabIndex = 16
        c_dim_gso.Text = "Usa dimensioni proporzionali per sollecitazioni"
        c_dim_gso.UseVisualStyleBackColor = True
        ' 
        ' Label6
        ' 
        Label6.AutoSize = True
        Label6.Location = New System.Drawing.Point(3, 165)
        Label6.Name = "Label6"
        Label6.Size = New System.Drawing.Size(146, 13)
        Label6.TabIndex = 15
        Label6.Text = "Passo di calcolo sollecitazioni"
        ' 
        ' c_dim_pso
        ' 
        c_dim_pso.Location = New System.Drawing.Point(181, 161)
        c_dim_pso.Name = "c_dim_pso"
        c_dim_pso.NumGrandezza = New UMisGrandezza("", UMis.Dimensione.NoDim, UMis.TipoDimensione.Nessuno, 1R)
        c_dim_pso.Size = New System.Drawing.Size(72, 20)
        c_dim_pso.TabIndex = 14
        ' 
        ' Label8
        ' 
        Label8.AutoSize = True
        Label8.Location = New System.Drawing.Point(3, 139)
        Label8.Name = "Label8"
        Label8.Size = New System.Drawing.Size(157, 13)
        Label8.TabIndex = 11
        Label8.Text = "Altezza diagrammi sollecitazione"
        ' 
        ' c_dim_dso
        ' 
        c_dim_dso.Location = New System.Drawing.Point(181, 135)
        c_dim_dso.Name = "c_dim_dso"
        c_dim_dso.NumGrandezza = New UMisGrandezza("", UMis.Dimensione.NoDim, UMis.TipoDimensione.Nessuno, 1R)
        c_dim_dso.Size = New System.Drawing.Size(72, 20)
        c_dim_dso.TabIndex = 10
        ' 
        ' Label5
        ' 
        Label5.AutoSize = True
        Label5.Location = New System.Drawing.Point(3, 113)
        Label5.Name = "Label5"
        Label5.Size = New System.Drawing.Size(152, 13)
        Label5.TabIndex = 9
        Label5.Text = "Passo di calcolo per deformata"
        ' 
        ' c_dim_pde
        ' 
        c_dim_pde.Location = New System.Drawing.Point(181, 109)
        c_dim_pde.Name = "c_dim_pde"
        c_dim_pde.NumGrandezza = New UMisGrandezza("", UMis.Dimensione.NoDim, UMis.TipoDimensione.Nessuno, 1R)
        c_dim_pde.Size = New System.Drawing.Size(72, 20)
        c_dim_pde.TabIndex = 8
        ' 
        ' Label4
        ' 
        Label4.AutoSize = True
        Label4.Location = New System.Drawing.Point(3, 87)
        Label4.Name = "Label4"
        Label4.Size = New System.Drawing.Size(131, 13)
        Label4.TabIndex = 7
        Label4.Text = "Coefficiente per deformata"
        ' 
        ' c_dim_cde
        ' 
        c_dim_cde.Location = New System.Drawing.Point(181, 83)
        c_dim_cde.Name = "c_dim_cde"
        c_dim_cde.NumGrandezza = New UMisGrandezza("", UMis.Dimensione.Adimensionale, UMis.TipoDimensione.Nessuno, 1R)
        c_dim_cde.Size = New System.Drawing.Size(72, 20)
        c_dim_cde.TabIndex = 6
        ' 
        ' Label1
        ' 
        Label1.AutoSize = True
        Label1.Location = New System.Drawing.Point(3, 9)
        Label1.Name = "Label1"
        Label1.Size = New System.Drawing.Size(89, 13)
        Label1.TabIndex = 1
        Label1.Text = "Diametro dei nodi"
        ' 
        ' c_dim_nod
        ' 
        c_dim_nod.Location = New System.Drawing.Point(181, 5)
        c_dim_nod.Name = "c_dim_nod"
        c_dim_nod.NumGrandezza = New UMisGrandezza("", UMis.Dimensione.NoDim, UMis.TipoDimensione.Nessuno, 1R)
        c_dim_nod.Size = New System.Drawing.Size(72, 20)
        c_dim_nod.TabIndex = 0
        ' 
        ' c_dim_cco
        ' 
        c_dim_cco.Location = New System.Drawing.Point(181, 31)
        c_dim_cco.Name = "c_dim_cco"
        c_dim_cco.NumGrandezza = New UMisGrandezza("", UMis.Dimensione.NoDim, UMis.TipoDimensione.Nessuno, 1R)
        c_dim_cco.Size = New System.Drawing.Size(72, 20)
        c_dim_cco.TabIndex = 2
        ' 
        ' Label3
        ' 
        Label3.AutoSize = True
        Label3.Location = New System.Drawing.Point(3, 61)
        Label3.Name = "Label3"
        Label3.Size = New System.Drawing.Size(135, 13)
        Label3.TabIndex = 5
        Label3.Text = "Altezza dei carichi distribuiti"
        ' 
        ' c_dim_cdi
        ' 
        c_dim_cdi.Location = New System.Drawing.Point(181, 57)
        c_dim_cdi.Name = "c_dim_cdi"
        c_dim_cdi.NumGrandezza = New UMisGrandezza("", UMis.Dimensione.NoDim, UMis.TipoDimensione.Nessuno, 1R)
        c_dim_cdi.Size = New System.Drawing.Size(72, 20)
        c_dim_cdi.TabIndex = 4
        ' 
        ' Label2
        ' 
        Label2.AutoSize = True
        Label2.Location = New System.Drawing.Point(3, 35)
        Label2.Name = "Label2"
        Label2.Size = New System.Drawing.Size(148, 13)
        Label2.TabIndex = 3
        Label2.Text = "Altezza dei carichi concentrati"
        ' 
        ' c_panten3
        ' 
        c_panten3.Controls.Add(c_panten3_pan)
        c_panten3.Location = New System.Drawing.Point(3, 430)
        c_panten3.Name = "c_panten3"
        c_panten3.PanColoreSfondoTitolo0 = Color.FromArgb(CByte(206), CByte(255), CByte(206))
        c_panten3.PanColoreSfondoTitolo1 = Color.White
        c_panten3.PanColoreTestoTitolo = Color.Black
        c_panten3.PanImmagine = Nothing
        c_panten3.PanTitolo = "Carichi"
        c_panten3.Size = New System.Drawing.Size(257, 235)
        c_panten3.TabIndex = 7
        ' 
        ' c_panten3_pan
        ' 
        c_panten3_pan.Controls.Add(Label13)
        c_panten3_pan.Controls.Add(c_car_tcb)
        c_panten3_pan.Controls.Add(Label14)
        c_panten3_pan.Controls.Add(c_car_tcs)
        c_panten3_pan.Controls.Add(Label15)
        c_panten3_pan.Controls.Add(c_car_tct)
        c_panten3_pan.Controls.Add(c_car_tal)
        c_panten3_pan.Controls.Add(Label12)
        c_panten3_pan.Controls.Add(Label11)
        c_panten3_pan.Controls.Add(c_car_cod)
        c_panten3_pan.Controls.Add(Label10)
        c_panten3_pan.Controls.Add(c_car_coc)
        c_panten3_pan.Controls.Add(Label9)
        c_panten3_pan.Controls.Add(c_car_cof)
        c_panten3_pan.Controls.Add(c_car_trs)
        c_panten3_pan.Controls.Add(Label7)
        c_panten3_pan.Dock = DockStyle.Fill
        c_panten3_pan.Location = New System.Drawing.Point(0, 20)
        c_panten3_pan.Name = "c_panten3_pan"
        c_panten3_pan.Size = New System.Drawing.Size(257, 215)
        c_panten3_pan.TabIndex = 8
        ' 
        ' Label13
        ' 
        Label13.AutoSize = True
        Label13.Location = New System.Drawing.Point(3, 191)
        Label13.Name = "Label13"
        Label13.Size = New System.Drawing.Size(124, 13)
        Label13.TabIndex = 22
        Label13.Text = "Colore bordatura dei testi"
        ' 
        ' c_car_tcb
        ' 
        c_car_tcb.Location = New System.Drawing.Point(181, 188)
        c_car_tcb.Name = "c_car_tcb"
        c_car_tcb.Size = New System.Drawing.Size(72, 20)
        c_car_tcb.TabIndex = 21
        ' 
        ' Label14
        ' 
        Label14.AutoSize = True
        Label14.Location = New System.Drawing.Point(3, 165)
        Label14.Name = "Label14"
        Label14.Size = New System.Drawing.Size(111, 13)
        Label14.TabIndex = 20
        Label14.Text = "Colore sfondo dei testi"
        ' 
        ' c_car_tcs
        ' 
        c_car_tcs.Location = New System.Drawing.Point(181, 162)
        c_car_tcs.Name = "c_car_tcs"
        c_car_tcs.Size = New System.Drawing.Size(72, 20)
        c_car_tcs.TabIndex = 19
        ' 
        ' Label15
        ' 
        Label15.AutoSize = True
        Label15.Location = New System.Drawing.Point(3, 139)
        Label15.Name = "Label15"
        Label15.Size = New System.Drawing.Size(76, 13)
        Label15.TabIndex = 18
        Label15.Text = "Colore dei testi"
        ' 
        ' c_car_tct
        ' 
        c_car_tct.Location = New System.Drawing.Point(181, 136)
        c_car_tct.Name = "c_car_tct"
        c_car_tct.Size = New System.Drawing.Size(72, 20)
        c_car_tct.TabIndex = 17
        ' 
        ' c_car_tal
        ' 
        c_car_tal.Location = New System.Drawing.Point(181, 110)
        c_car_tal.Name = "c_car_tal"
        c_car_tal.NumGrandezza = New UMisGrandezza("", UMis.Dimensione.NoDim, UMis.TipoDimensione.Nessuno, 1R)
        c_car_tal.Size = New System.Drawing.Size(72, 20)
        c_car_tal.TabIndex = 15
        ' 
        ' Label12
        ' 
        Label12.AutoSize = True
        Label12.Location = New System.Drawing.Point(3, 114)
        Label12.Name = "Label12"
        Label12.Size = New System.Drawing.Size(80, 13)
        Label12.TabIndex = 16
        Label12.Text = "Altezza dei testi"
        ' 
        ' Label11
        ' 
        Label11.AutoSize = True
        Label11.Location = New System.Drawing.Point(3, 87)
        Label11.Name = "Label11"
        Label11.Size = New System.Drawing.Size(128, 13)
        Label11.TabIndex = 14
        Label11.Text = "Colore per forze distribuite"
        ' 
        ' c_car_cod
        ' 
        c_car_cod.Location = New System.Drawing.Point(181, 84)
        c_car_cod.Name = "c_car_cod"
        c_car_cod.Size = New System.Drawing.Size(72, 20)
        c_car_cod.TabIndex = 13
        ' 
        ' Label10
        ' 
        Label10.AutoSize = True
        Label10.Location = New System.Drawing.Point(3, 61)
        Label10.Name = "Label10"
        Label10.Size = New System.Drawing.Size(150, 13)
        Label10.TabIndex = 12
        Label10.Text = "Colore per coppie concentrate"
        ' 
        ' c_car_coc
        ' 
        c_car_coc.Location = New System.Drawing.Point(181, 58)
        c_car_coc.Name = "c_car_coc"
        c_car_coc.Size = New System.Drawing.Size(72, 20)
        c_car_coc.TabIndex = 11
        ' 
        ' Label9
        ' 
        Label9.AutoSize = True
        Label9.Location = New System.Drawing.Point(3, 35)
        Label9.Name = "Label9"
        Label9.Size = New System.Drawing.Size(141, 13)
        Label9.TabIndex = 10
        Label9.Text = "Colore per forze concentrate"
        ' 
        ' c_car_cof
        ' 
        c_car_cof.Location = New System.Drawing.Point(181, 32)
        c_car_cof.Name = "c_car_cof"
        c_car_cof.Size = New System.Drawing.Size(72, 20)
        c_car_cof.TabIndex = 8
        ' 
        ' c_car_trs
        ' 
        c_car_trs.Location = New System.Drawing.Point(181, 6)
        c_car_trs.Name = "c_car_trs"
        c_car_trs.NumGrandezza = New UMisGrandezza("", UMis.Dimensione.NoDim, UMis.TipoDimensione.Nessuno, 1R)
        c_car_trs.Size = New System.Drawing.Size(72, 20)
        c_car_trs.TabIndex = 6
        ' 
        ' Label7
        ' 
        Label7.AutoSize = True
        Label7.Location = New System.Drawing.Point(3, 10)
        Label7.Name = "Label7"
        Label7.Size = New System.Drawing.Size(148, 13)
        Label7.TabIndex = 7
        Label7.Text = "Spessore dei tratti del disegno"
        ' 
        ' c_panten4
        ' 
        c_panten4.Controls.Add(c_panten4_pan)
        c_panten4.Location = New System.Drawing.Point(3, 671)
        c_panten4.Name = "c_panten4"
        c_panten4.PanColoreSfondoTitolo0 = Color.FromArgb(CByte(206), CByte(255), CByte(206))
        c_panten4.PanColoreSfondoTitolo1 = Color.White
        c_panten4.PanColoreTestoTitolo = Color.Black
        c_panten4.PanImmagine = Nothing
        c_panten4.PanTitolo = "Deformata e Sollecitazioni"
        c_panten4.Size = New System.Drawing.Size(257, 312)
        c_panten4.TabIndex = 6
        ' 
        ' c_panten4_pan
        ' 
        c_panten4_pan.Controls.Add(Label24)
        c_panten4_pan.Controls.Add(c_sol_def)
        c_panten4_pan.Controls.Add(Label25)
        c_panten4_pan.Controls.Add(c_sol_com)
        c_panten4_pan.Controls.Add(Label26)
        c_panten4_pan.Controls.Add(c_sol_cot)
        c_panten4_pan.Controls.Add(Label16)
        c_panten4_pan.Controls.Add(c_sol_tcb)
        c_panten4_pan.Controls.Add(Label17)
        c_panten4_pan.Controls.Add(c_sol_tcs)
        c_panten4_pan.Controls.Add(Label18)
        c_panten4_pan.Controls.Add(c_sol_tct)
        c_panten4_pan.Controls.Add(c_sol_tal)
        c_panten4_pan.Controls.Add(Label19)
        c_panten4_pan.Controls.Add(Label20)
        c_panten4_pan.Controls.Add(c_sol_con)
        c_panten4_pan.Controls.Add(Label21)
        c_panten4_pan.Controls.Add(c_sol_sfe)
        c_panten4_pan.Controls.Add(Label22)
        c_panten4_pan.Controls.Add(c_sol_lbe)
        c_panten4_pan.Controls.Add(c_sol_trs)
        c_panten4_pan.Controls.Add(Label23)
        c_panten4_pan.Dock = DockStyle.Fill
        c_panten4_pan.Location = New System.Drawing.Point(0, 20)
        c_panten4_pan.Name = "c_panten4_pan"
        c_panten4_pan.Size = New System.Drawing.Size(257, 292)
        c_panten4_pan.TabIndex = 8
        ' 
        ' Label24
        ' 
        Label24.AutoSize = True
        Label24.Location = New System.Drawing.Point(3, 164)
        Label24.Name = "Label24"
        Label24.Size = New System.Drawing.Size(105, 13)
        Label24.TabIndex = 44
        Label24.Text = "Colore per deformata"
        ' 
        ' c_sol_def
        ' 
        c_sol_def.Location = New System.Drawing.Point(181, 161)
        c_sol_def.Name = "c_sol_def"
        c_sol_def.Size = New System.Drawing.Size(72, 20)
        c_sol_def.TabIndex = 43
        ' 
        ' Label25
        ' 
        Label25.AutoSize = True
        Label25.Location = New System.Drawing.Point(3, 138)
        Label25.Name = "Label25"
        Label25.Size = New System.Drawing.Size(119, 13)
        Label25.TabIndex = 42
        Label25.Text = "Colore per momento (M)"
        ' 
        ' c_sol_com
        ' 
        c_sol_com.Location = New System.Drawing.Point(181, 135)
        c_sol_com.Name = "c_sol_com"
        c_sol_com.Size = New System.Drawing.Size(72, 20)
        c_sol_com.TabIndex = 41
        ' 
        ' Label26
        ' 
        Label26.AutoSize = True
        Label26.Location = New System.Drawing.Point(3, 112)
        Label26.Name = "Label26"
        Label26.Size = New System.Drawing.Size(99, 13)
        Label26.TabIndex = 40
        Label26.Text = "Colore per taglio (T)"
        ' 
        ' c_sol_cot
        ' 
        c_sol_cot.Location = New System.Drawing.Point(181, 109)
        c_sol_cot.Name = "c_sol_cot"
        c_sol_cot.Size = New System.Drawing.Size(72, 20)
        c_sol_cot.TabIndex = 39
        ' 
        ' Label16
        ' 
        Label16.AutoSize = True
        Label16.Location = New System.Drawing.Point(3, 268)
        Label16.Name = "Label16"
        Label16.Size = New System.Drawing.Size(124, 13)
        Label16.TabIndex = 38
        Label16.Text = "Colore bordatura dei testi"
        ' 
        ' c_sol_tcb
        ' 
        c_sol_tcb.Location = New System.Drawing.Point(181, 265)
        c_sol_tcb.Name = "c_sol_tcb"
        c_sol_tcb.Size = New System.Drawing.Size(72, 20)
        c_sol_tcb.TabIndex = 37
        ' 
        ' Label17
        ' 
        Label17.AutoSize = True
        Label17.Location = New System.Drawing.Point(3, 242)
        Label17.Name = "Label17"
        Label17.Size = New System.Drawing.Size(111, 13)
        Label17.TabIndex = 36
        Label17.Text = "Colore sfondo dei testi"
        ' 
        ' c_sol_tcs
        ' 
        c_sol_tcs.Location = New System.Drawing.Point(181, 239)
        c_sol_tcs.Name = "c_sol_tcs"
        c_sol_tcs.Size = New System.Drawing.Size(72, 20)
        c_sol_tcs.TabIndex = 35
        ' 
        ' Label18
        ' 
        Label18.AutoSize = True
        Label18.Location = New System.Drawing.Point(3, 216)
        Label18.Name = "Label18"
        Label18.Size = New System.Drawing.Size(76, 13)
        Label18.TabIndex = 34
        Label18.Text = "Colore dei testi"
        ' 
        ' c_sol_tct
        ' 
        c_sol_tct.Location = New System.Drawing.Point(181, 213)
        c_sol_tct.Name = "c_sol_tct"
        c_sol_tct.Size = New System.Drawing.Size(72, 20)
        c_sol_tct.TabIndex = 33
        ' 
        ' c_sol_tal
        ' 
        c_sol_tal.Location = New System.Drawing.Point(181, 187)
        c_sol_tal.Name = "c_sol_tal"
        c_sol_tal.NumGrandezza = New UMisGrandezza("", UMis.Dimensione.NoDim, UMis.TipoDimensione.Nessuno, 1R)
        c_sol_tal.Size = New System.Drawing.Size(72, 20)
        c_sol_tal.TabIndex = 31
        ' 
        ' Label19
        ' 
        Label19.AutoSize = True
        Label19.Location = New System.Drawing.Point(3, 191)
        Label19.Name = "Label19"
        Label19.Size = New System.Drawing.Size(80, 13)
        Label19.TabIndex = 32
        Label19.Text = "Altezza dei testi"
        ' 
        ' Label20
        ' 
        Label20.AutoSize = True
        Label20.Location = New System.Drawing.Point(3, 86)
        Label20.Name = "Label20"
        Label20.Size = New System.Drawing.Size(143, 13)
        Label20.TabIndex = 30
        Label20.Text = "Colore per sforzo normale (N)"
        ' 
        ' c_sol_con
        ' 
        c_sol_con.Location = New System.Drawing.Point(181, 83)
        c_sol_con.Name = "c_sol_con"
        c_sol_con.Size = New System.Drawing.Size(72, 20)
        c_sol_con.TabIndex = 29
        ' 
        ' Label21
        ' 
        Label21.AutoSize = True
        Label21.Location = New System.Drawing.Point(3, 60)
        Label21.Name = "Label21"
        Label21.Size = New System.Drawing.Size(86, 13)
        Label21.TabIndex = 28
        Label21.Text = "Colore per sfondi"
        ' 
        ' c_sol_sfe
        ' 
        c_sol_sfe.Location = New System.Drawing.Point(181, 57)
        c_sol_sfe.Name = "c_sol_sfe"
        c_sol_sfe.Size = New System.Drawing.Size(72, 20)
        c_sol_sfe.TabIndex = 27
        ' 
        ' Label22
        ' 
        Label22.AutoSize = True
        Label22.Location = New System.Drawing.Point(3, 34)
        Label22.Name = "Label22"
        Label22.Size = New System.Drawing.Size(137, 13)
        Label22.TabIndex = 26
        Label22.Text = "Colore per linee e bordature"
        ' 
        ' c_sol_lbe
        ' 
        c_sol_lbe.Location = New System.Drawing.Point(181, 31)
        c_sol_lbe.Name = "c_sol_lbe"
        c_sol_lbe.Size = New System.Drawing.Size(72, 20)
        c_sol_lbe.TabIndex = 25
        ' 
        ' c_sol_trs
        ' 
        c_sol_trs.Location = New System.Drawing.Point(181, 5)
        c_sol_trs.Name = "c_sol_trs"
        c_sol_trs.NumGrandezza = New UMisGrandezza("", UMis.Dimensione.NoDim, UMis.TipoDimensione.Nessuno, 1R)
        c_sol_trs.Size = New System.Drawing.Size(72, 20)
        c_sol_trs.TabIndex = 23
        ' 
        ' Label23
        ' 
        Label23.AutoSize = True
        Label23.Location = New System.Drawing.Point(3, 9)
        Label23.Name = "Label23"
        Label23.Size = New System.Drawing.Size(148, 13)
        Label23.TabIndex = 24
        Label23.Text = "Spessore dei tratti del disegno"
        ' 
        ' c_panten5
        ' 
        c_panten5.Controls.Add(c_panten5_pan)
        c_panten5.Location = New System.Drawing.Point(3, 989)
        c_panten5.Name = "c_panten5"
        c_panten5.PanColoreSfondoTitolo0 = Color.FromArgb(CByte(206), CByte(255), CByte(206))
        c_panten5.PanColoreSfondoTitolo1 = Color.White
        c_panten5.PanColoreTestoTitolo = Color.Black
        c_panten5.PanImmagine = Nothing
        c_panten5.PanTitolo = "Reazioni vincolari"
        c_panten5.Size = New System.Drawing.Size(257, 209)
        c_panten5.TabIndex = 5
        ' 
        ' c_panten5_pan
        ' 
        c_panten5_pan.Controls.Add(Label27)
        c_panten5_pan.Controls.Add(c_rev_tcb)
        c_panten5_pan.Controls.Add(Label28)
        c_panten5_pan.Controls.Add(c_rev_tcs)
        c_panten5_pan.Controls.Add(Label29)
        c_panten5_pan.Controls.Add(c_rev_tct)
        c_panten5_pan.Controls.Add(c_rev_tal)
        c_panten5_pan.Controls.Add(Label30)
        c_panten5_pan.Controls.Add(Label32)
        c_panten5_pan.Controls.Add(c_rev_coc)
        c_panten5_pan.Controls.Add(Label33)
        c_panten5_pan.Controls.Add(c_rev_cof)
        c_panten5_pan.Controls.Add(c_rev_trs)
        c_panten5_pan.Controls.Add(Label34)
        c_panten5_pan.Dock = DockStyle.Fill
        c_panten5_pan.Location = New System.Drawing.Point(0, 20)
        c_panten5_pan.Name = "c_panten5_pan"
        c_panten5_pan.Size = New System.Drawing.Size(257, 189)
        c_panten5_pan.TabIndex = 8
        ' 
        ' Label27
        ' 
        Label27.AutoSize = True
        Label27.Location = New System.Drawing.Point(3, 166)
        Label27.Name = "Label27"
        Label27.Size = New System.Drawing.Size(124, 13)
        Label27.TabIndex = 38
        Label27.Text = "Colore bordatura dei testi"
        ' 
        ' c_rev_tcb
        ' 
        c_rev_tcb.Location = New System.Drawing.Point(181, 163)
        c_rev_tcb.Name = "c_rev_tcb"
        c_rev_tcb.Size = New System.Drawing.Size(72, 20)
        c_rev_tcb.TabIndex = 37
        ' 
        ' Label28
        ' 
        Label28.AutoSize = True
        Label28.Location = New System.Drawing.Point(3, 140)
        Label28.Name = "Label28"
        Label28.Size = New System.Drawing.Size(111, 13)
        Label28.TabIndex = 36
        Label28.Text = "Colore sfondo dei testi"
        ' 
        ' c_rev_tcs
        ' 
        c_rev_tcs.Location = New System.Drawing.Point(181, 137)
        c_rev_tcs.Name = "c_rev_tcs"
        c_rev_tcs.Size = New System.Drawing.Size(72, 20)
        c_rev_tcs.TabIndex = 35
        ' 
        ' Label29
        ' 
        Label29.AutoSize = True
        Label29.Location = New System.Drawing.Point(3, 114)
        Label29.Name = "Label29"
        Label29.Size = New System.Drawing.Size(76, 13)
        Label29.TabIndex = 34
        Label29.Text = "Colore dei testi"
        ' 
        ' c_rev_tct
        ' 
        c_rev_tct.Location = New System.Drawing.Point(181, 111)
        c_rev_tct.Name = "c_rev_tct"
        c_rev_tct.Size = New System.Drawing.Size(72, 20)
        c_rev_tct.TabIndex = 33
        ' 
        ' c_rev_tal
        ' 
        c_rev_tal.Location = New System.Drawing.Point(181, 85)
        c_rev_tal.Name = "c_rev_tal"
        c_rev_tal.NumGrandezza = New UMisGrandezza("", UMis.Dimensione.NoDim, UMis.TipoDimensione.Nessuno, 1R)
        c_rev_tal.Size = New System.Drawing.Size(72, 20)
        c_rev_tal.TabIndex = 31
        ' 
        ' Label30
        ' 
        Label30.AutoSize = True
        Label30.Location = New System.Drawing.Point(3, 89)
        Label30.Name = "Label30"
        Label30.Size = New System.Drawing.Size(80, 13)
        Label30.TabIndex = 32
        Label30.Text = "Altezza dei testi"
        ' 
        ' Label32
        ' 
        Label32.AutoSize = True
        Label32.Location = New System.Drawing.Point(3, 62)
        Label32.Name = "Label32"
        Label32.Size = New System.Drawing.Size(150, 13)
        Label32.TabIndex = 28
        Label32.Text = "Colore per coppie concentrate"
        ' 
        ' c_rev_coc
        ' 
        c_rev_coc.Location = New System.Drawing.Point(181, 59)
        c_rev_coc.Name = "c_rev_coc"
        c_rev_coc.Size = New System.Drawing.Size(72, 20)
        c_rev_coc.TabIndex = 27
        ' 
        ' Label33
        ' 
        Label33.AutoSize = True
        Label33.Location = New System.Drawing.Point(3, 36)
        Label33.Name = "Label33"
        Label33.Size = New System.Drawing.Size(141, 13)
        Label33.TabIndex = 26
        Label33.Text = "Colore per forze concentrate"
        ' 
        ' c_rev_cof
        ' 
        c_rev_cof.Location = New System.Drawing.Point(181, 33)
        c_rev_cof.Name = "c_rev_cof"
        c_rev_cof.Size = New System.Drawing.Size(72, 20)
        c_rev_cof.TabIndex = 25
        ' 
        ' c_rev_trs
        ' 
        c_rev_trs.Location = New System.Drawing.Point(181, 7)
        c_rev_trs.Name = "c_rev_trs"
        c_rev_trs.NumGrandezza = New UMisGrandezza("", UMis.Dimensione.NoDim, UMis.TipoDimensione.Nessuno, 1R)
        c_rev_trs.Size = New System.Drawing.Size(72, 20)
        c_rev_trs.TabIndex = 23
        ' 
        ' Label34
        ' 
        Label34.AutoSize = True
        Label34.Location = New System.Drawing.Point(3, 11)
        Label34.Name = "Label34"
        Label34.Size = New System.Drawing.Size(148, 13)
        Label34.TabIndex = 24
        Label34.Text = "Spessore dei tratti del disegno"
        ' 
        ' c_panten6
        ' 
        c_panten6.Controls.Add(c_panten6_pan)
        c_panten6.Location = New System.Drawing.Point(3, 1204)
        c_panten6.Name = "c_panten6"
        c_panten6.PanColoreSfondoTitolo0 = Color.FromArgb(CByte(206), CByte(255), CByte(206))
        c_panten6.PanColoreSfondoTitolo1 = Color.White
        c_panten6.PanColoreTestoTitolo = Color.Black
        c_panten6.PanImmagine = Nothing
        c_panten6.PanTitolo = "Informazioni elementi"
        c_panten6.Size = New System.Drawing.Size(257, 406)
        c_panten6.TabIndex = 10
        ' 
        ' c_panten6_pan
        ' 
        c_panten6_pan.Controls.Add(c_panten6_gtwk)
        c_panten6_pan.Controls.Add(c_panten6_gtrv)
        c_panten6_pan.Controls.Add(c_panten6_gast)
        c_panten6_pan.Controls.Add(c_panten6_gmol)
        c_panten6_pan.Controls.Add(c_panten6_gnod)
        c_panten6_pan.Dock = DockStyle.Fill
        c_panten6_pan.Location = New System.Drawing.Point(0, 20)
        c_panten6_pan.Name = "c_panten6_pan"
        c_panten6_pan.Size = New System.Drawing.Size(257, 386)
        c_panten6_pan.TabIndex = 8
        ' 
        ' c_panten6_nod_tal
        ' 
        c_panten6_nod_tal.Location = New System.Drawing.Point(181, 42)
        c_panten6_nod_tal.Name = "c_panten6_nod_tal"
        c_panten6_nod_tal.NumGrandezza = New UMisGrandezza("", UMis.Dimensione.NoDim, UMis.TipoDimensione.Nessuno, 1R)
        c_panten6_nod_tal.Size = New System.Drawing.Size(72, 20)
        c_panten6_nod_tal.TabIndex = 31
        ' 
        ' Label37
        ' 
        Label37.AutoSize = True
        Label37.Location = New System.Drawing.Point(3, 46)
        Label37.Name = "Label37"
        Label37.Size = New System.Drawing.Size(80, 13)
        Label37.TabIndex = 32
        Label37.Text = "Altezza dei testi"
        ' 
        ' c_panten6_gnod
        ' 
        c_panten6_gnod.Anchor = AnchorStyles.Top Or AnchorStyles.Left Or AnchorStyles.Right
        c_panten6_gnod.Controls.Add(c_panten6_nod_dinf)
        c_panten6_gnod.Controls.Add(c_panten6_nod_tal)
        c_panten6_gnod.Controls.Add(Label37)
        c_panten6_gnod.Location = New System.Drawing.Point(0, 3)
        c_panten6_gnod.Name = "c_panten6_gnod"
        c_panten6_gnod.Size = New System.Drawing.Size(257, 71)
        c_panten6_gnod.TabIndex = 33
        c_panten6_gnod.TabStop = False
        c_panten6_gnod.Text = "Nodi"
        ' 
        ' c_panten6_nod_dinf
        ' 
        c_panten6_nod_dinf.AutoSize = True
        c_panten6_nod_dinf.Location = New System.Drawing.Point(5, 19)
        c_panten6_nod_dinf.Name = "c_panten6_nod_dinf"
        c_panten6_nod_dinf.Size = New System.Drawing.Size(168, 17)
        c_panten6_nod_dinf.TabIndex = 33
        c_panten6_nod_dinf.Text = "Disegna le informazioni estese"
        c_panten6_nod_dinf.UseVisualStyleBackColor = True
        ' 
        ' c_panten6_gmol
        ' 
        c_panten6_gmol.Anchor = AnchorStyles.Top Or AnchorStyles.Left Or AnchorStyles.Right
        c_panten6_gmol.Controls.Add(c_panten6_mol_dinf)
        c_panten6_gmol.Controls.Add(c_panten6_mol_tal)
        c_panten6_gmol.Controls.Add(Label31)
        c_panten6_gmol.Location = New System.Drawing.Point(0, 80)
        c_panten6_gmol.Name = "c_panten6_gmol"
        c_panten6_gmol.Size = New System.Drawing.Size(257, 71)
        c_panten6_gmol.TabIndex = 34
        c_panten6_gmol.TabStop = False
        c_panten6_gmol.Text = "Molle"
        ' 
        ' c_panten6_mol_dinf
        ' 
        c_panten6_mol_dinf.AutoSize = True
        c_panten6_mol_dinf.Location = New System.Drawing.Point(5, 19)
        c_panten6_mol_dinf.Name = "c_panten6_mol_dinf"
        c_panten6_mol_dinf.Size = New System.Drawing.Size(168, 17)
        c_panten6_mol_dinf.TabIndex = 33
        c_panten6_mol_dinf.Text = "Disegna le informazioni estese"
        c_panten6_mol_dinf.UseVisualStyleBackColor = True
        ' 
        ' c_panten6_mol_tal
        ' 
        c_panten6_mol_tal.Location = New System.Drawing.Point(181, 42)
        c_panten6_mol_tal.Name = "c_panten6_mol_tal"
        c_panten6_mol_tal.NumGrandezza = New UMisGrandezza("", UMis.Dimensione.NoDim, UMis.TipoDimensione.Nessuno, 1R)
        c_panten6_mol_tal.Size = New System.Drawing.Size(72, 20)
        c_panten6_mol_tal.TabIndex = 31
        ' 
        ' Label31
        ' 
        Label31.AutoSize = True
        Label31.Location = New System.Drawing.Point(3, 46)
        Label31.Name = "Label31"
        Label31.Size = New System.Drawing.Size(80, 13)
        Label31.TabIndex = 32
        Label31.Text = "Altezza dei testi"
        ' 
        ' c_panten6_gast
        ' 
        c_panten6_gast.Anchor = AnchorStyles.Top Or AnchorStyles.Left Or AnchorStyles.Right
        c_panten6_gast.Controls.Add(c_panten6_ast_dinf)
        c_panten6_gast.Controls.Add(c_panten6_ast_tal)
        c_panten6_gast.Controls.Add(Label35)
        c_panten6_gast.Location = New System.Drawing.Point(0, 157)
        c_panten6_gast.Name = "c_panten6_gast"
        c_panten6_gast.Size = New System.Drawing.Size(257, 71)
        c_panten6_gast.TabIndex = 35
        c_panten6_gast.TabStop = False
        c_panten6_gast.Text = "Aste"
        ' 
        ' c_panten6_ast_dinf
        ' 
        c_panten6_ast_dinf.AutoSize = True
        c_panten6_ast_dinf.Location = New System.Drawing.Point(5, 19)
        c_panten6_ast_dinf.Name = "c_panten6_ast_dinf"
        c_panten6_ast_dinf.Size = New System.Drawing.Size(168, 17)
        c_panten6_ast_dinf.TabIndex = 33
        c_panten6_ast_dinf.Text = "Disegna le informazioni estese"
        c_panten6_ast_dinf.UseVisualStyleBackColor = True
        ' 
        ' c_panten6_ast_tal
        ' 
        c_panten6_ast_tal.Location = New System.Drawing.Point(181, 42)
        c_panten6_ast_tal.Name = "c_panten6_ast_tal"
        c_panten6_ast_tal.NumGrandezza = New UMisGrandezza("", UMis.Dimensione.NoDim, UMis.TipoDimensione.Nessuno, 1R)
        c_panten6_ast_tal.Size = New System.Drawing.Size(72, 20)
        c_panten6_ast_tal.TabIndex = 31
        ' 
        ' Label35
        ' 
        Label35.AutoSize = True
        Label35.Location = New System.Drawing.Point(3, 46)
        Label35.Name = "Label35"
        Label35.Size = New System.Drawing.Size(80, 13)
        Label35.TabIndex = 32
        Label35.Text = "Altezza dei testi"
        ' 
        ' c_panten6_gtrv
        ' 
        c_panten6_gtrv.Anchor = AnchorStyles.Top Or AnchorStyles.Left Or AnchorStyles.Right
        c_panten6_gtrv.Controls.Add(c_panten6_trv_dinf)
        c_panten6_gtrv.Controls.Add(c_panten6_trv_tal)
        c_panten6_gtrv.Controls.Add(Label36)
        c_panten6_gtrv.Location = New System.Drawing.Point(0, 234)
        c_panten6_gtrv.Name = "c_panten6_gtrv"
        c_panten6_gtrv.Size = New System.Drawing.Size(257, 71)
        c_panten6_gtrv.TabIndex = 36
        c_panten6_gtrv.TabStop = False
        c_panten6_gtrv.Text = "Travi"
        ' 
        ' c_panten6_trv_dinf
        ' 
        c_panten6_trv_dinf.AutoSize = True
        c_panten6_trv_dinf.Location = New System.Drawing.Point(5, 19)
        c_panten6_trv_dinf.Name = "c_panten6_trv_dinf"
        c_panten6_trv_dinf.Size = New System.Drawing.Size(168, 17)
        c_panten6_trv_dinf.TabIndex = 33
        c_panten6_trv_dinf.Text = "Disegna le informazioni estese"
        c_panten6_trv_dinf.UseVisualStyleBackColor = True
        ' 
        ' c_panten6_trv_tal
        ' 
        c_panten6_trv_tal.Location = New System.Drawing.Point(181, 42)
        c_panten6_trv_tal.Name = "c_panten6_trv_tal"
        c_panten6_trv_tal.NumGrandezza = New UMisGrandezza("", UMis.Dimensione.NoDim, UMis.TipoDimensione.Nessuno, 1R)
        c_panten6_trv_tal.Size = New System.Drawing.Size(72, 20)
        c_panten6_trv_tal.TabIndex = 31
        ' 
        ' Label36
        ' 
        Label36.AutoSize = True
        Label36.Location = New System.Drawing.Point(3, 46)
        Label36.Name = "Label36"
        Label36.Size = New System.Drawing.Size(80, 13)
        Label36.TabIndex = 32
        Label36.Text = "Altezza dei testi"
        ' 
        ' c_panten6_gtwk
        ' 
        c_panten6_gtwk.Anchor = AnchorStyles.Top Or AnchorStyles.Left Or AnchorStyles.Right
        c_panten6_gtwk.Controls.Add(c_panten6_twk_dinf)
        c_panten6_gtwk.Controls.Add(c_panten6_twk_tal)
        c_panten6_gtwk.Controls.Add(Label38)
        c_panten6_gtwk.Location = New System.Drawing.Point(0, 311)
        c_panten6_gtwk.Name = "c_panten6_gtwk"
        c_panten6_gtwk.Size = New System.Drawing.Size(257, 71)
        c_panten6_gtwk.TabIndex = 37
        c_panten6_gtwk.TabStop = False
        c_panten6_gtwk.Text = "Travi su suolo elastico"
        ' 
        ' c_panten6_twk_dinf
        ' 
        c_panten6_twk_dinf.AutoSize = True
        c_panten6_twk_dinf.Location = New System.Drawing.Point(5, 19)
        c_panten6_twk_dinf.Name = "c_panten6_twk_dinf"
        c_panten6_twk_dinf.Size = New System.Drawing.Size(168, 17)
        c_panten6_twk_dinf.TabIndex = 33
        c_panten6_twk_dinf.Text = "Disegna le informazioni estese"
        c_panten6_twk_dinf.UseVisualStyleBackColor = True
        ' 
        ' c_panten6_twk_tal
        ' 
        c_panten6_twk_tal.Location = New System.Drawing.Point(181, 42)
        c_panten6_twk_tal.Name = "c_panten6_twk_tal"
        c_panten6_twk_tal.NumGrandezza = New UMisGrandezza("", UMis.Dimensione.NoDim, UMis.TipoDimensione.Nessuno, 1R)
        c_panten6_twk_tal.Size = New System.Drawing.Size(72, 20)
        c_panten6_twk_tal.TabIndex = 31
        ' 
        ' Label38
        ' 
        Label38.AutoSize = True
        Label38.Location = New System.Drawing.Point(3, 46)
        Label38.Name = "Label38"
        Label38.Size = New System.Drawing.Size(80, 13)
        Label38.TabIndex = 32
        Label38.Text = "Altezza dei testi"
        ' 
        ' CtrFs2DisegnoCad
        ' 
        AutoScaleDimensions = New System.Drawing.SizeF(6F, 13F)
        AutoScaleMode = AutoScaleMode.Font
        AutoScroll = True
        Controls.Add(c_pancol)
        Name = "CtrFs2DisegnoCad"
        Size = New System.Drawing.Size(270, 527)
        c_pancol.ResumeLayout(False)
        c_panten1.ResumeLayout(False)
        c_panten1_pan.ResumeLayout(False)
        c_panten1_pan.PerformLayout()
        c_panten2.ResumeLayout(False)
        c_panten2_pan.ResumeLayout(False)
        c_panten2_pan.PerformLayout()
        c_panten3.ResumeLayout(False)
        c_panten3_pan.ResumeLayout(False)
        c_panten3_pan.PerformLayout()
        c_panten4.ResumeLayout(False)
        c_panten4_pan.ResumeLayout(False)
        c_panten4_pan.PerformLayout()
        c_panten5.ResumeLayout(False)
        c_panten5_pan.ResumeLayout(False)
        c_panten5_pan.PerformLayout()
        c_panten6.ResumeLayout(False)
        c_panten6_pan.ResumeLayout(False)
        c_panten6_gnod.ResumeLayout(False)
        c_panten6_gnod.PerformLayout()
        c_panten6_gmol.ResumeLayout(False)
        c_panten6_gmol.PerformLayout()
        c_panten6_gast.ResumeLayout(False)
        c_panten6_gast.PerformLayout()
        c_panten6_gtrv.ResumeLayout(False)
        c_panten6_gtrv.PerformLayout()
        c_panten6_gtwk.ResumeLayout(False)
        c_panten6_gtwk.PerformLayout()
        ResumeLayout(False)
        PerformLayout()
    End Sub
    Friend WithEvents c_dis_nno As System.Windows.Forms.CheckBox
    Friend WithEvents c_dis_ncn As System.Windows.Forms.CheckBox
    Friend WithEvents c_dis_nel As System.Windows.Forms.CheckBox
    Friend WithEvents c_dis_nce As System.Windows.Forms.CheckBox
    Friend WithEvents c_dis_nde As System.Windows.Forms.CheckBox
    Friend WithEvents c_dis_nre As System.Windows.Forms.CheckBox
    Friend WithEvents c_dis_nso As System.Windows.Forms.CheckBox
    Friend WithEvents c_pancol As CtrPanColonna
    Friend WithEvents c_panten5 As CtrPanTendina
    Friend WithEvents c_panten5_pan As System.Windows.Forms.Panel
    Friend WithEvents c_panten1 As CtrPanTendina
    Friend WithEvents c_panten1_pan As System.Windows.Forms.Panel
    Friend WithEvents c_panten2 As CtrPanTendina
    Friend WithEvents c_panten2_pan As System.Windows.Forms.Panel
    Friend WithEvents c_panten3 As CtrPanTendina
    Friend WithEvents c_panten3_pan As System.Windows.Forms.Panel
    Friend WithEvents c_panten4 As CtrPanTendina
    Friend WithEvents c_panten4_pan As System.Windows.Forms.Panel
    Friend WithEvents c_dim_nod As CtrNumero
    Friend WithEvents c_dim_gso As System.Windows.Forms.CheckBox
    Friend WithEvents Label6 As System.Windows.Forms.Label
    Friend WithEvents c_dim_pso As CtrNumero
    Friend WithEvents Label8 As System.Windows.Forms.Label
    Friend WithEvents c_dim_dso As CtrNumero
    Friend WithEvents Label5 As System.Windows.Forms.Label
    Friend WithEvents c_dim_pde As CtrNumero
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents c_dim_cde As CtrNumero
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents c_dim_cdi As CtrNumero
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents c_dim_cco As CtrNumero
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents c_car_trs As CtrNumero
    Friend WithEvents Label7 As System.Windows.Forms.Label
    Friend WithEvents c_car_tal As CtrNumero
    Friend WithEvents Label12 As System.Windows.Forms.Label
    Friend WithEvents Label11 As System.Windows.Forms.Label
    Friend WithEvents c_car_cod As System.Windows.Forms.Panel
    Friend WithEvents Label10 As System.Windows.Forms.Label
    Friend WithEvents c_car_coc As System.Windows.Forms.Panel
    Friend WithEvents Label9 As System.Windows.Forms.Label
    Friend WithEvents c_car_cof As System.Windows.Forms.Panel
    Friend WithEvents Label13 As System.Windows.Forms.Label
    Friend WithEvents c_car_tcb As System.Windows.Forms.Panel
    Friend WithEvents Label14 As System.Windows.Forms.Label
    Friend WithEvents c_car_tcs As System.Windows.Forms.Panel
    Friend WithEvents Label15 As System.Windows.Forms.Label
    Friend WithEvents c_car_tct As System.Windows.Forms.Panel
    Friend WithEvents Label16 As System.Windows.Forms.Label
    Friend WithEvents c_sol_tcb As System.Windows.Forms.Panel
    Friend WithEvents Label17 As System.Windows.Forms.Label
    Friend WithEvents c_sol_tcs As System.Windows.Forms.Panel
    Friend WithEvents Label18 As System.Windows.Forms.Label
    Friend WithEvents c_sol_tct As System.Windows.Forms.Panel
    Friend WithEvents c_sol_tal As CtrNumero
    Friend WithEvents Label19 As System.Windows.Forms.Label
    Friend WithEvents Label20 As System.Windows.Forms.Label
    Friend WithEvents c_sol_con As System.Windows.Forms.Panel
    Friend WithEvents Label21 As System.Windows.Forms.Label
    Friend WithEvents c_sol_sfe As System.Windows.Forms.Panel
    Friend WithEvents Label22 As System.Windows.Forms.Label
    Friend WithEvents c_sol_lbe As System.Windows.Forms.Panel
    Friend WithEvents c_sol_trs As CtrNumero
    Friend WithEvents Label23 As System.Windows.Forms.Label
    Friend WithEvents Label24 As System.Windows.Forms.Label
    Friend WithEvents c_sol_def As System.Windows.Forms.Panel
    Friend WithEvents Label25 As System.Windows.Forms.Label
    Friend WithEvents c_sol_com As System.Windows.Forms.Panel
    Friend WithEvents Label26 As System.Windows.Forms.Label
    Friend WithEvents c_sol_cot As System.Windows.Forms.Panel
    Friend WithEvents Label27 As System.Windows.Forms.Label
    Friend WithEvents c_rev_tcb As System.Windows.Forms.Panel
    Friend WithEvents Label28 As System.Windows.Forms.Label
    Friend WithEvents c_rev_tcs As System.Windows.Forms.Panel
    Friend WithEvents Label29 As System.Windows.Forms.Label
    Friend WithEvents c_rev_tct As System.Windows.Forms.Panel
    Friend WithEvents c_rev_tal As CtrNumero
    Friend WithEvents Label30 As System.Windows.Forms.Label
    Friend WithEvents Label32 As System.Windows.Forms.Label
    Friend WithEvents c_rev_coc As System.Windows.Forms.Panel
    Friend WithEvents Label33 As System.Windows.Forms.Label
    Friend WithEvents c_rev_cof As System.Windows.Forms.Panel
    Friend WithEvents c_rev_trs As CtrNumero
    Friend WithEvents Label34 As System.Windows.Forms.Label
    Friend WithEvents c_panten6 As CtrPanTendina
    Friend WithEvents c_panten6_pan As System.Windows.Forms.Panel
    Friend WithEvents c_panten6_nod_tal As CtrNumero
    Friend WithEvents Label37 As System.Windows.Forms.Label
    Friend WithEvents c_panten6_gnod As System.Windows.Forms.GroupBox
    Friend WithEvents c_panten6_nod_dinf As System.Windows.Forms.CheckBox
    Friend WithEvents c_panten6_gmol As System.Windows.Forms.GroupBox
    Friend WithEvents c_panten6_mol_dinf As System.Windows.Forms.CheckBox
    Friend WithEvents c_panten6_mol_tal As CtrNumero
    Friend WithEvents Label31 As System.Windows.Forms.Label
    Friend WithEvents c_panten6_gtwk As System.Windows.Forms.GroupBox
    Friend WithEvents c_panten6_twk_dinf As System.Windows.Forms.CheckBox
    Friend WithEvents c_panten6_twk_tal As CtrNumero
    Friend WithEvents Label38 As System.Windows.Forms.Label
    Friend WithEvents c_panten6_gtrv As System.Windows.Forms.GroupBox
    Friend WithEvents c_panten6_trv_dinf As System.Windows.Forms.CheckBox
    Friend WithEvents c_panten6_trv_tal As CtrNumero
    Friend WithEvents Label36 As System.Windows.Forms.Label
    Friend WithEvents c_panten6_gast As System.Windows.Forms.GroupBox
    Friend WithEvents c_panten6_ast_dinf As System.Windows.Forms.CheckBox
    Friend WithEvents c_panten6_ast_tal As CtrNumero
    Friend WithEvents Label35 As System.Windows.Forms.Label

End Class
