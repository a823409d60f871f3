<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class CtrMsgEsecuzioneBgt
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
    'Non modificarla nell'editor del codice.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Me.c_ma = New MideVan.AppMsgRichTextBox(Me.components)
        Me.c_rtb = New System.Windows.Forms.RichTextBox()
        Me.c_bkw = New System.ComponentModel.BackgroundWorker()
        Me.c_tim = New System.Windows.Forms.Timer(Me.components)
        Me.c_prt = New MideVan.CtrProgressoTondo()
        Me.c_txt = New System.Windows.Forms.Label()
        Me.c_num = New System.Windows.Forms.Label()
        Me.SuspendLayout()
        '
        'c_ma
        '
        Me.c_ma.MsgRichTextBox = Me.c_rtb
        Me.c_ma.MsgUsaRigaSeparazione = False
        '
        'c_rtb
        '
        Me.c_rtb.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.c_rtb.Location = New System.Drawing.Point(3, 3)
        Me.c_rtb.Name = "c_rtb"
        Me.c_rtb.ReadOnly = True
        Me.c_rtb.Size = New System.Drawing.Size(364, 173)
        Me.c_rtb.TabIndex = 13
        Me.c_rtb.Text = ""
        '
        'c_bkw
        '
        Me.c_bkw.WorkerReportsProgress = True
        Me.c_bkw.WorkerSupportsCancellation = True
        '
        'c_prt
        '
        Me.c_prt.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.c_prt.Location = New System.Drawing.Point(334, 182)
        Me.c_prt.Name = "c_prt"
        Me.c_prt.ProColoreAttivo0 = System.Drawing.Color.Red
        Me.c_prt.ProColoreAttivo1 = System.Drawing.Color.Yellow
        Me.c_prt.ProColoreSfondoCentrale = System.Drawing.SystemColors.Control
        Me.c_prt.ProNumeroPassi = 12
        Me.c_prt.Size = New System.Drawing.Size(33, 35)
        Me.c_prt.TabIndex = 14
        '
        'c_txt
        '
        Me.c_txt.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.c_txt.AutoSize = True
        Me.c_txt.Location = New System.Drawing.Point(3, 182)
        Me.c_txt.Name = "c_txt"
        Me.c_txt.Size = New System.Drawing.Size(90, 13)
        Me.c_txt.TabIndex = 15
        Me.c_txt.Text = "Stato Esecuzione"
        '
        'c_num
        '
        Me.c_num.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.c_num.AutoSize = True
        Me.c_num.Location = New System.Drawing.Point(3, 204)
        Me.c_num.Name = "c_num"
        Me.c_num.Size = New System.Drawing.Size(103, 13)
        Me.c_num.TabIndex = 16
        Me.c_num.Text = "Numero di Messaggi"
        '
        'CtrMsgEsecuzioneBgt
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.Controls.Add(Me.c_prt)
        Me.Controls.Add(Me.c_num)
        Me.Controls.Add(Me.c_txt)
        Me.Controls.Add(Me.c_rtb)
        Me.Name = "CtrMsgEsecuzioneBgt"
        Me.Size = New System.Drawing.Size(370, 220)
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents c_ma As AppMsgRichTextBox
    Friend WithEvents c_bkw As System.ComponentModel.BackgroundWorker
    Friend WithEvents c_tim As System.Windows.Forms.Timer
    Friend WithEvents c_prt As CtrProgressoTondo
    Friend WithEvents c_rtb As System.Windows.Forms.RichTextBox
    Friend WithEvents c_txt As System.Windows.Forms.Label
    Friend WithEvents c_num As System.Windows.Forms.Label

End Class
