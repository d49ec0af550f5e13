Partial Class StandardToastForm
    Inherits com.hg.tools.ToastForm

    'Das Formular überschreibt den Löschvorgang, um die Komponentenliste zu bereinigen.
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing Then
            If Not (components Is Nothing) Then
                components.Dispose()
            End If
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Wird vom Windows Form-Designer benötigt.
    Private components As System.ComponentModel.IContainer

    'Hinweis: Die folgende Prozedur ist für den Windows Form-Designer erforderlich.
    'Das Bearbeiten ist mit dem Windows Form-Designer möglich.  
    'Das Bearbeiten mit dem Code-Editor ist nicht möglich.
    Friend WithEvents txtInfotext As System.Windows.Forms.Label
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.txtInfotext = New System.Windows.Forms.Label()
        Me.SuspendLayout()
        '
        'txtInfotext
        '
        Me.txtInfotext.BackColor = System.Drawing.Color.Transparent
        Me.txtInfotext.ForeColor = System.Drawing.SystemColors.ControlText
        Me.txtInfotext.Location = New System.Drawing.Point(6, 8)
        Me.txtInfotext.Name = "txtInfotext"
        Me.txtInfotext.Size = New System.Drawing.Size(136, 104)
        Me.txtInfotext.TabIndex = 1
        '
        'StandardToastForm
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
        Me.ClientSize = New System.Drawing.Size(148, 120)
        Me.Controls.AddRange(New System.Windows.Forms.Control() {Me.txtInfotext})
        Me.Name = "StandardToastForm"
        Me.ResumeLayout(False)

    End Sub

End Class
