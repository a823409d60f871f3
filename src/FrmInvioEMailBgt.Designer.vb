<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class FrmInvioEMailBgt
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
    'Non modificarla mediante l'editor del codice.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(FrmInvioEMailBgt))
        Me.c_invia = New MideVan.CtrTastoTondo()
        Me.c_chiudi = New MideVan.CtrTastoTondo()
        Me.c_email_da = New System.Windows.Forms.TextBox()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.c_email_a = New System.Windows.Forms.TextBox()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.c_email_oggetto = New System.Windows.Forms.TextBox()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.c_email_allegato = New System.Windows.Forms.TextBox()
        Me.c_msg = New MideVan.CtrMsgEsecuzioneBgt()
        Me.c_email_testo = New System.Windows.Forms.TextBox()
        Me.c_cerca_allegato = New System.Windows.Forms.Button()
        Me.c_ofd = New System.Windows.Forms.OpenFileDialog()
        Me.SuspendLayout()
        '
        'c_invia
        '
        Me.c_invia.AltezzaSmussatura = 2
        Me.c_invia.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.c_invia.Cupola = True
        Me.c_invia.Location = New System.Drawing.Point(165, 362)
        Me.c_invia.Name = "c_invia"
        Me.c_invia.Nicchia = 4
        Me.c_invia.Size = New System.Drawing.Size(115, 35)
        Me.c_invia.TabIndex = 14
        Me.c_invia.Text = "Invia"
        Me.c_invia.UseVisualStyleBackColor = True
        '
        'c_chiudi
        '
        Me.c_chiudi.AltezzaSmussatura = 2
        Me.c_chiudi.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.c_chiudi.Cupola = True
        Me.c_chiudi.Location = New System.Drawing.Point(286, 362)
        Me.c_chiudi.Name = "c_chiudi"
        Me.c_chiudi.Nicchia = 4
        Me.c_chiudi.Size = New System.Drawing.Size(115, 35)
        Me.c_chiudi.TabIndex = 15
        Me.c_chiudi.Text = "Chiudi"
        Me.c_chiudi.UseVisualStyleBackColor = True
        '
        'c_email_da
        '
        Me.c_email_da.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.c_email_da.Location = New System.Drawing.Point(88, 12)
        Me.c_email_da.Name = "c_email_da"
        Me.c_email_da.Size = New System.Drawing.Size(313, 20)
        Me.c_email_da.TabIndex = 16
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(12, 15)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(24, 13)
        Me.Label1.TabIndex = 17
        Me.Label1.Text = "Da:"
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Location = New System.Drawing.Point(12, 41)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(17, 13)
        Me.Label2.TabIndex = 19
        Me.Label2.Text = "A:"
        '
        'c_email_a
        '
        Me.c_email_a.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.c_email_a.Location = New System.Drawing.Point(88, 38)
        Me.c_email_a.Name = "c_email_a"
        Me.c_email_a.Size = New System.Drawing.Size(313, 20)
        Me.c_email_a.TabIndex = 18
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.Location = New System.Drawing.Point(12, 67)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(48, 13)
        Me.Label3.TabIndex = 21
        Me.Label3.Text = "Oggetto:"
        '
        'c_email_oggetto
        '
        Me.c_email_oggetto.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.c_email_oggetto.Location = New System.Drawing.Point(88, 64)
        Me.c_email_oggetto.Name = "c_email_oggetto"
        Me.c_email_oggetto.Size = New System.Drawing.Size(313, 20)
        Me.c_email_oggetto.TabIndex = 20
        '
        'Label4
        '
        Me.Label4.AutoSize = True
        Me.Label4.Location = New System.Drawing.Point(12, 93)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(48, 13)
        Me.Label4.TabIndex = 23
        Me.Label4.Text = "Allegato:"
        '
        'c_email_allegato
        '
        Me.c_email_allegato.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.c_email_allegato.Location = New System.Drawing.Point(88, 90)
        Me.c_email_allegato.Name = "c_email_allegato"
        Me.c_email_allegato.Size = New System.Drawing.Size(284, 20)
        Me.c_email_allegato.TabIndex = 22
        '
        'c_msg
        '
        Me.c_msg.Anchor = CType(((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.c_msg.Location = New System.Drawing.Point(12, 216)
        Me.c_msg.Name = "c_msg"
        Me.c_msg.Size = New System.Drawing.Size(389, 140)
        Me.c_msg.TabIndex = 24
        '
        'c_email_testo
        '
        Me.c_email_testo.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.c_email_testo.Location = New System.Drawing.Point(12, 116)
        Me.c_email_testo.Multiline = True
        Me.c_email_testo.Name = "c_email_testo"
        Me.c_email_testo.Size = New System.Drawing.Size(389, 94)
        Me.c_email_testo.TabIndex = 25
        '
        'c_cerca_allegato
        '
        Me.c_cerca_allegato.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.c_cerca_allegato.Image = CType(resources.GetObject("c_cerca_allegato.Image"), System.Drawing.Image)
        Me.c_cerca_allegato.Location = New System.Drawing.Point(378, 88)
        Me.c_cerca_allegato.Name = "c_cerca_allegato"
        Me.c_cerca_allegato.Size = New System.Drawing.Size(23, 23)
        Me.c_cerca_allegato.TabIndex = 26
        Me.c_cerca_allegato.UseVisualStyleBackColor = True
        '
        'c_ofd
        '
        Me.c_ofd.FileName = "OpenFileDialog1"
        '
        'FrmInvioEMailBgt
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(413, 409)
        Me.ControlBox = False
        Me.Controls.Add(Me.c_cerca_allegato)
        Me.Controls.Add(Me.c_email_testo)
        Me.Controls.Add(Me.c_msg)
        Me.Controls.Add(Me.Label4)
        Me.Controls.Add(Me.c_email_allegato)
        Me.Controls.Add(Me.Label3)
        Me.Controls.Add(Me.c_email_oggetto)
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.c_email_a)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.c_email_da)
        Me.Controls.Add(Me.c_chiudi)
        Me.Controls.Add(Me.c_invia)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.SizableToolWindow
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "FrmInvioEMailBgt"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "mideVan - invio email"
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents c_invia As MideVan.CtrTastoTondo
    Friend WithEvents c_chiudi As MideVan.CtrTastoTondo
    Friend WithEvents c_email_da As System.Windows.Forms.TextBox
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents c_email_a As System.Windows.Forms.TextBox
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents c_email_oggetto As System.Windows.Forms.TextBox
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents c_email_allegato As System.Windows.Forms.TextBox
    Friend WithEvents c_msg As MideVan.CtrMsgEsecuzioneBgt
    Friend WithEvents c_email_testo As System.Windows.Forms.TextBox
    Friend WithEvents c_cerca_allegato As System.Windows.Forms.Button
    Friend WithEvents c_ofd As System.Windows.Forms.OpenFileDialog
End Class
