<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class FrmMsgEsecuzione
	Inherits System.Windows.Forms.Form

    'Form esegue l'override del metodo Dispose per pulire l'elenco dei componenti.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Richiesto da Progettazione Windows Form
    Private components As System.ComponentModel.IContainer

    'NOTA: la procedura che segue è richiesta da Progettazione Windows Form
    'Può essere modificata in Progettazione Windows Form.  
    'Non modificarla nell'editor del codice.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Me.c_rtb = New System.Windows.Forms.RichTextBox()
        Me.c_prt = New MideVan.CtrProgressoTondo()
        Me.c_ok = New MideVan.CtrTastoTondo()
        Me.c_tim_es = New System.Windows.Forms.Timer(Me.components)
        Me.c_ma = New MideVan.AppMsgRichTextBox(Me.components)
        Me.SuspendLayout()
        '
        'c_rtb
        '
        Me.c_rtb.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right, System.Windows.Forms.AnchorStyles)
        Me.c_rtb.Location = New System.Drawing.Point(12, 12)
        Me.c_rtb.Name = "c_rtb"
        Me.c_rtb.ReadOnly = True
        Me.c_rtb.Size = New System.Drawing.Size(389, 238)
        Me.c_rtb.TabIndex = 0
        Me.c_rtb.Text = ""
        '
        'c_prt
        '
        Me.c_prt.Anchor = System.Windows.Forms.AnchorStyles.Bottom
        Me.c_prt.Location = New System.Drawing.Point(131, 256)
        Me.c_prt.Name = "c_prt"
        Me.c_prt.ProColoreAttivo0 = System.Drawing.Color.Red
        Me.c_prt.ProColoreAttivo1 = System.Drawing.Color.Yellow
        Me.c_prt.ProDimensioneCorona = MideVan.CtrProgressoTondo.DimCorona.Grande
        Me.c_prt.ProNumeroPassi = 12
        Me.c_prt.Size = New System.Drawing.Size(150, 45)
        Me.c_prt.TabIndex = 2
        '
        'c_ok
        '
        Me.c_ok.AltezzaSmussatura = 2
        Me.c_ok.Anchor = System.Windows.Forms.AnchorStyles.Bottom
        Me.c_ok.Cupola = True
        Me.c_ok.Location = New System.Drawing.Point(149, 262)
        Me.c_ok.Name = "c_ok"
        Me.c_ok.Nicchia = 4
        Me.c_ok.Size = New System.Drawing.Size(115, 35)
        Me.c_ok.TabIndex = 3
        Me.c_ok.Text = "Chiudi"
        Me.c_ok.UseVisualStyleBackColor = True
        '
        'c_tim_es
        '
        Me.c_tim_es.Interval = 250
        '
        'c_ma
        '
        Me.c_ma.MsgRichTextBox = Me.c_rtb
        Me.c_ma.MsgUsaRigaSeparazione = False
        '
        'FrmMsgEsecuzione
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(413, 309)
        Me.ControlBox = False
        Me.Controls.Add(Me.c_ok)
        Me.Controls.Add(Me.c_prt)
        Me.Controls.Add(Me.c_rtb)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.SizableToolWindow
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "FrmMsgEsecuzione"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "mideVan - messaggi"
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents c_rtb As System.Windows.Forms.RichTextBox
    Friend WithEvents c_prt As MideVan.CtrProgressoTondo
    Friend WithEvents c_ok As MideVan.CtrTastoTondo
    Friend WithEvents c_tim_es As System.Windows.Forms.Timer
    Friend WithEvents c_ma As MideVan.AppMsgRichTextBox
End Class
