<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class CtrCodaComandi
    Inherits System.Windows.Forms.UserControl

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
    'Non modificarla mediante l'editor del codice.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
   Me.c_nc = New System.Windows.Forms.Label()
   Me.c_cp = New System.Windows.Forms.Label()
   Me.c_ca = New System.Windows.Forms.Label()
   Me.c_cr = New System.Windows.Forms.Label()
   Me.c_lm = New System.Windows.Forms.ListBox()
   Me.GroupBox1 = New System.Windows.Forms.GroupBox()
   Me.GroupBox2 = New System.Windows.Forms.GroupBox()
   Me.c_atcmd = New System.Windows.Forms.Button()
   Me.c_chcmd = New System.Windows.Forms.Button()
   Me.c_ascmd = New System.Windows.Forms.Button()
   Me.c_svlm = New System.Windows.Forms.Button()
   Me.GroupBox1.SuspendLayout()
   Me.GroupBox2.SuspendLayout()
   Me.SuspendLayout()
   '
   'c_nc
   '
   Me.c_nc.AutoSize = True
   Me.c_nc.Location = New System.Drawing.Point(6, 19)
   Me.c_nc.Name = "c_nc"
   Me.c_nc.Size = New System.Drawing.Size(139, 13)
   Me.c_nc.TabIndex = 0
   Me.c_nc.Text = "Numero di comandi in coda:"
   '
   'c_cp
   '
   Me.c_cp.AutoSize = True
   Me.c_cp.Location = New System.Drawing.Point(6, 32)
   Me.c_cp.Name = "c_cp"
   Me.c_cp.Size = New System.Drawing.Size(84, 13)
   Me.c_cp.TabIndex = 1
   Me.c_cp.Text = "La coda è piena"
   '
   'c_ca
   '
   Me.c_ca.AutoSize = True
   Me.c_ca.Location = New System.Drawing.Point(6, 45)
   Me.c_ca.Name = "c_ca"
   Me.c_ca.Size = New System.Drawing.Size(81, 13)
   Me.c_ca.TabIndex = 2
   Me.c_ca.Text = "Comando attivo"
   '
   'c_cr
   '
   Me.c_cr.AutoSize = True
   Me.c_cr.Location = New System.Drawing.Point(6, 58)
   Me.c_cr.Name = "c_cr"
   Me.c_cr.Size = New System.Drawing.Size(51, 13)
   Me.c_cr.TabIndex = 3
   Me.c_cr.Text = "Richiesta"
   '
   'c_lm
   '
   Me.c_lm.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom)  _
               Or System.Windows.Forms.AnchorStyles.Left)  _
               Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
   Me.c_lm.FormattingEnabled = True
   Me.c_lm.Location = New System.Drawing.Point(3, 188)
   Me.c_lm.Name = "c_lm"
   Me.c_lm.Size = New System.Drawing.Size(171, 108)
   Me.c_lm.TabIndex = 4
   '
   'GroupBox1
   '
   Me.GroupBox1.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left)  _
               Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
   Me.GroupBox1.Controls.Add(Me.c_cp)
   Me.GroupBox1.Controls.Add(Me.c_cr)
   Me.GroupBox1.Controls.Add(Me.c_nc)
   Me.GroupBox1.Controls.Add(Me.c_ca)
   Me.GroupBox1.Location = New System.Drawing.Point(0, 3)
   Me.GroupBox1.Name = "GroupBox1"
   Me.GroupBox1.Size = New System.Drawing.Size(174, 94)
   Me.GroupBox1.TabIndex = 5
   Me.GroupBox1.TabStop = False
   Me.GroupBox1.Text = "Informazioni"
   '
   'GroupBox2
   '
   Me.GroupBox2.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left)  _
               Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
   Me.GroupBox2.Controls.Add(Me.c_atcmd)
   Me.GroupBox2.Controls.Add(Me.c_chcmd)
   Me.GroupBox2.Controls.Add(Me.c_ascmd)
   Me.GroupBox2.Location = New System.Drawing.Point(3, 103)
   Me.GroupBox2.Name = "GroupBox2"
   Me.GroupBox2.Size = New System.Drawing.Size(171, 79)
   Me.GroupBox2.TabIndex = 6
   Me.GroupBox2.TabStop = False
   Me.GroupBox2.Text = "Azioni"
   '
   'c_atcmd
   '
   Me.c_atcmd.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left)  _
               Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
   Me.c_atcmd.Location = New System.Drawing.Point(6, 48)
   Me.c_atcmd.Name = "c_atcmd"
   Me.c_atcmd.Size = New System.Drawing.Size(156, 23)
   Me.c_atcmd.TabIndex = 9
   Me.c_atcmd.Text = "Annulla tutti i comandi"
   Me.c_atcmd.UseVisualStyleBackColor = True
   '
   'c_chcmd
   '
   Me.c_chcmd.Location = New System.Drawing.Point(6, 19)
   Me.c_chcmd.Name = "c_chcmd"
   Me.c_chcmd.Size = New System.Drawing.Size(75, 23)
   Me.c_chcmd.TabIndex = 7
   Me.c_chcmd.Text = "Chiudi"
   Me.c_chcmd.UseVisualStyleBackColor = True
   '
   'c_ascmd
   '
   Me.c_ascmd.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left)  _
               Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
   Me.c_ascmd.Location = New System.Drawing.Point(87, 19)
   Me.c_ascmd.Name = "c_ascmd"
   Me.c_ascmd.Size = New System.Drawing.Size(75, 23)
   Me.c_ascmd.TabIndex = 8
   Me.c_ascmd.Text = "Annulla"
   Me.c_ascmd.UseVisualStyleBackColor = True
   '
   'c_svlm
   '
   Me.c_svlm.Anchor = CType(((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left)  _
               Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
   Me.c_svlm.Location = New System.Drawing.Point(3, 308)
   Me.c_svlm.Name = "c_svlm"
   Me.c_svlm.Size = New System.Drawing.Size(171, 23)
   Me.c_svlm.TabIndex = 7
   Me.c_svlm.Text = "Cancella"
   Me.c_svlm.UseVisualStyleBackColor = True
   '
   'CtrCodaComandi
   '
   Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
   Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
   Me.Controls.Add(Me.c_svlm)
   Me.Controls.Add(Me.GroupBox2)
   Me.Controls.Add(Me.GroupBox1)
   Me.Controls.Add(Me.c_lm)
   Me.Name = "CtrCodaComandi"
   Me.Size = New System.Drawing.Size(177, 334)
   Me.GroupBox1.ResumeLayout(False)
   Me.GroupBox1.PerformLayout()
   Me.GroupBox2.ResumeLayout(False)
   Me.ResumeLayout(False)

  End Sub
  Friend WithEvents c_nc As System.Windows.Forms.Label
  Friend WithEvents c_cp As System.Windows.Forms.Label
  Friend WithEvents c_ca As System.Windows.Forms.Label
  Friend WithEvents c_cr As System.Windows.Forms.Label
  Friend WithEvents c_lm As System.Windows.Forms.ListBox
  Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
 Friend WithEvents GroupBox2 As System.Windows.Forms.GroupBox
 Friend WithEvents c_atcmd As System.Windows.Forms.Button
 Friend WithEvents c_chcmd As System.Windows.Forms.Button
 Friend WithEvents c_ascmd As System.Windows.Forms.Button
 Friend WithEvents c_svlm As System.Windows.Forms.Button
End Class
