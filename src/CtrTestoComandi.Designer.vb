<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class CtrTestoComandi
    Inherits System.Windows.Forms.UserControl

    'UserControl overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    ''' <summary>
    ''' Required method for Designer support - do not modify
    ''' the contents of this method with the code editor.
    ''' </summary>
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.c_text = New System.Windows.Forms.TextBox()
        Me.c_lab = New System.Windows.Forms.Label()
        Me.c_list = New System.Windows.Forms.ListBox()
        Me.c_splcont = New System.Windows.Forms.SplitContainer()
        Me.c_splcont.Panel1.SuspendLayout()
        Me.c_splcont.Panel2.SuspendLayout()
        Me.c_splcont.SuspendLayout()
        Me.SuspendLayout()
        '
        'c_text
        '
        Me.c_text.Dock = System.Windows.Forms.DockStyle.Fill
        Me.c_text.Location = New System.Drawing.Point(72, 0)
        Me.c_text.Multiline = True
        Me.c_text.Name = "c_text"
        Me.c_text.Size = New System.Drawing.Size(234, 25)
        Me.c_text.TabIndex = 1
        '
        'c_lab
        '
        Me.c_lab.Dock = System.Windows.Forms.DockStyle.Left
        Me.c_lab.Location = New System.Drawing.Point(0, 0)
        Me.c_lab.Name = "c_lab"
        Me.c_lab.Size = New System.Drawing.Size(72, 25)
        Me.c_lab.TabIndex = 0
        Me.c_lab.Text = "Inserire i dati:"
        Me.c_lab.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'c_list
        '
        Me.c_list.Dock = System.Windows.Forms.DockStyle.Fill
        Me.c_list.DrawMode = System.Windows.Forms.DrawMode.OwnerDrawFixed
        Me.c_list.FormattingEnabled = True
        Me.c_list.IntegralHeight = False
        Me.c_list.Location = New System.Drawing.Point(0, 0)
        Me.c_list.Name = "c_list"
        Me.c_list.Size = New System.Drawing.Size(306, 42)
        Me.c_list.TabIndex = 2
        '
        'c_splcont
        '
        Me.c_splcont.Dock = System.Windows.Forms.DockStyle.Fill
        Me.c_splcont.FixedPanel = System.Windows.Forms.FixedPanel.Panel2
        Me.c_splcont.Location = New System.Drawing.Point(0, 0)
        Me.c_splcont.Name = "c_splcont"
        Me.c_splcont.Orientation = System.Windows.Forms.Orientation.Horizontal
        '
        'c_splcont.Panel1
        '
        Me.c_splcont.Panel1.Controls.Add(Me.c_list)
        '
        'c_splcont.Panel2
        '
        Me.c_splcont.Panel2.Controls.Add(Me.c_text)
        Me.c_splcont.Panel2.Controls.Add(Me.c_lab)
        Me.c_splcont.Size = New System.Drawing.Size(306, 71)
        Me.c_splcont.SplitterDistance = 42
        Me.c_splcont.TabIndex = 3
        '
        'CtrTestoComandi
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.Controls.Add(Me.c_splcont)
        Me.Name = "CtrTestoComandi"
        Me.Size = New System.Drawing.Size(306, 71)
        Me.c_splcont.Panel1.ResumeLayout(False)
        Me.c_splcont.Panel2.ResumeLayout(False)
        Me.c_splcont.Panel2.PerformLayout()
        Me.c_splcont.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents c_text As System.Windows.Forms.TextBox
    Friend WithEvents c_lab As System.Windows.Forms.Label
    Friend WithEvents c_list As System.Windows.Forms.ListBox
    Friend WithEvents c_splcont As System.Windows.Forms.SplitContainer

End Class
