<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class FrmMsgEsecuzioneBgt
    Inherits System.Windows.Forms.Form

    'Form esegue l'override del metodo Dispose per pulire l'elenco dei componenti.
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
    'Non modificarla nell'editor del codice.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(FrmMsgEsecuzioneBgt))
        Me.c_tim = New System.Windows.Forms.Timer(Me.components)
        Me.c_bkw = New System.ComponentModel.BackgroundWorker()
        Me.c_rtb = New System.Windows.Forms.RichTextBox()
        Me.c_ck_err = New System.Windows.Forms.CheckBox()
        Me.c_ck_avv = New System.Windows.Forms.CheckBox()
        Me.c_ck_msg = New System.Windows.Forms.CheckBox()
        Me.c_txt = New System.Windows.Forms.Label()
        Me.c_flp = New System.Windows.Forms.FlowLayoutPanel()
        Me.c_ok = New MideVan.CtrTastoTondo()
        Me.c_prt = New MideVan.CtrProgressoTondo()
        Me.c_ma = New MideVan.AppMsgRichTextBox(Me.components)
        Me.c_flp.SuspendLayout()
        Me.SuspendLayout()
        '
        'c_tim
        '
        '
        'c_bkw
        '
        Me.c_bkw.WorkerReportsProgress = True
        Me.c_bkw.WorkerSupportsCancellation = True
        '
        'c_rtb
        '
        Me.c_rtb.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.c_rtb.Location = New System.Drawing.Point(12, 48)
        Me.c_rtb.Name = "c_rtb"
        Me.c_rtb.ReadOnly = True
        Me.c_rtb.Size = New System.Drawing.Size(389, 217)
        Me.c_rtb.TabIndex = 4
        Me.c_rtb.Text = ""
        '
        'c_ck_err
        '
        Me.c_ck_err.Appearance = System.Windows.Forms.Appearance.Button
        Me.c_ck_err.AutoSize = True
        Me.c_ck_err.Checked = True
        Me.c_ck_err.CheckState = System.Windows.Forms.CheckState.Checked
        Me.c_ck_err.Image = CType(resources.GetObject("c_ck_err.Image"), System.Drawing.Image)
        Me.c_ck_err.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.c_ck_err.Location = New System.Drawing.Point(3, 3)
        Me.c_ck_err.Name = "c_ck_err"
        Me.c_ck_err.Size = New System.Drawing.Size(72, 23)
        Me.c_ck_err.TabIndex = 7
        Me.c_ck_err.Text = "Errori (0)"
        Me.c_ck_err.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageBeforeText
        Me.c_ck_err.UseVisualStyleBackColor = True
        '
        'c_ck_avv
        '
        Me.c_ck_avv.Appearance = System.Windows.Forms.Appearance.Button
        Me.c_ck_avv.AutoSize = True
        Me.c_ck_avv.Checked = True
        Me.c_ck_avv.CheckState = System.Windows.Forms.CheckState.Checked
        Me.c_ck_avv.Image = CType(resources.GetObject("c_ck_avv.Image"), System.Drawing.Image)
        Me.c_ck_avv.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.c_ck_avv.Location = New System.Drawing.Point(81, 3)
        Me.c_ck_avv.Name = "c_ck_avv"
        Me.c_ck_avv.Size = New System.Drawing.Size(76, 23)
        Me.c_ck_avv.TabIndex = 8
        Me.c_ck_avv.Text = "Avvisi (0)"
        Me.c_ck_avv.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageBeforeText
        Me.c_ck_avv.UseVisualStyleBackColor = True
        '
        'c_ck_msg
        '
        Me.c_ck_msg.Appearance = System.Windows.Forms.Appearance.Button
        Me.c_ck_msg.AutoSize = True
        Me.c_ck_msg.Image = CType(resources.GetObject("c_ck_msg.Image"), System.Drawing.Image)
        Me.c_ck_msg.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.c_ck_msg.Location = New System.Drawing.Point(163, 3)
        Me.c_ck_msg.Name = "c_ck_msg"
        Me.c_ck_msg.Size = New System.Drawing.Size(93, 23)
        Me.c_ck_msg.TabIndex = 9
        Me.c_ck_msg.Text = "Messaggi (0)"
        Me.c_ck_msg.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageBeforeText
        Me.c_ck_msg.UseVisualStyleBackColor = True
        '
        'c_txt
        '
        Me.c_txt.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.c_txt.AutoSize = True
        Me.c_txt.Location = New System.Drawing.Point(12, 268)
        Me.c_txt.Name = "c_txt"
        Me.c_txt.Size = New System.Drawing.Size(90, 13)
        Me.c_txt.TabIndex = 10
        Me.c_txt.Text = "Stato Esecuzione"
        '
        'c_flp
        '
        Me.c_flp.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.c_flp.Controls.Add(Me.c_ck_err)
        Me.c_flp.Controls.Add(Me.c_ck_avv)
        Me.c_flp.Controls.Add(Me.c_ck_msg)
        Me.c_flp.Location = New System.Drawing.Point(12, 12)
        Me.c_flp.Name = "c_flp"
        Me.c_flp.Size = New System.Drawing.Size(389, 30)
        Me.c_flp.TabIndex = 11
        '
        'c_ok
        '
        Me.c_ok.AltezzaSmussatura = 2
        Me.c_ok.Anchor = System.Windows.Forms.AnchorStyles.Bottom
        Me.c_ok.Cupola = True
        Me.c_ok.Location = New System.Drawing.Point(149, 293)
        Me.c_ok.Name = "c_ok"
        Me.c_ok.Nicchia = 4
        Me.c_ok.Size = New System.Drawing.Size(115, 35)
        Me.c_ok.TabIndex = 6
        Me.c_ok.Text = "Chiudi"
        Me.c_ok.UseVisualStyleBackColor = True
        '
        'c_prt
        '
        Me.c_prt.Anchor = System.Windows.Forms.AnchorStyles.Bottom
        Me.c_prt.Location = New System.Drawing.Point(131, 287)
        Me.c_prt.Name = "c_prt"
        Me.c_prt.ProColoreAttivo0 = System.Drawing.Color.Red
        Me.c_prt.ProColoreAttivo1 = System.Drawing.Color.Yellow
        Me.c_prt.ProDimensioneCorona = MideVan.CtrProgressoTondo.DimCorona.Grande
        Me.c_prt.ProNumeroPassi = 12
        Me.c_prt.Size = New System.Drawing.Size(150, 45)
        Me.c_prt.TabIndex = 5
        '
        'c_ma
        '
        Me.c_ma.MsgRichTextBox = Me.c_rtb
        Me.c_ma.MsgUsaRigaSeparazione = False
        '
        'FrmMsgEsecuzioneBgt
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(413, 342)
        Me.ControlBox = False
        Me.Controls.Add(Me.c_flp)
        Me.Controls.Add(Me.c_ok)
        Me.Controls.Add(Me.c_prt)
        Me.Controls.Add(Me.c_txt)
        Me.Controls.Add(Me.c_rtb)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.SizableToolWindow
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "FrmMsgEsecuzioneBgt"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "mideVan - messaggi"
        Me.c_flp.ResumeLayout(False)
        Me.c_flp.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents c_tim As System.Windows.Forms.Timer
    Friend WithEvents c_bkw As System.ComponentModel.BackgroundWorker
    Friend WithEvents c_ok As MideVan.CtrTastoTondo
    Friend WithEvents c_prt As MideVan.CtrProgressoTondo
    Friend WithEvents c_rtb As System.Windows.Forms.RichTextBox
    Friend WithEvents c_ma As MideVan.AppMsgRichTextBox
    Friend WithEvents c_ck_err As System.Windows.Forms.CheckBox
    Friend WithEvents c_ck_avv As System.Windows.Forms.CheckBox
    Friend WithEvents c_ck_msg As System.Windows.Forms.CheckBox
    Friend WithEvents c_txt As System.Windows.Forms.Label
    Friend WithEvents c_flp As System.Windows.Forms.FlowLayoutPanel
End Class
