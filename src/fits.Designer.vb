<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class FiTS
    Inherits System.Windows.Forms.Form

    'Form esegue l'override del metodo Dispose per pulire l'elenco dei componenti.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
            Runtime.InteropServices.Marshal.FreeCoTaskMem(memFont)
            memFont = IntPtr.Zero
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(FiTS))
        Me.gamebox = New System.Windows.Forms.PictureBox()
        CType(Me.gamebox, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'gamebox
        '
        Me.gamebox.BackgroundImage = My.Resources.clouds
        Me.gamebox.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Stretch
        Me.gamebox.Dock = System.Windows.Forms.DockStyle.Fill
        Me.gamebox.ErrorImage = Nothing
        Me.gamebox.InitialImage = Nothing
        Me.gamebox.Location = New System.Drawing.Point(0, 0)
        Me.gamebox.Name = "gamebox"
        Me.gamebox.Size = New System.Drawing.Size(790, 564)
        Me.gamebox.TabIndex = 0
        Me.gamebox.TabStop = False
        '
        'FiTS
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.Color.FromArgb(CType(CType(174, Byte), Integer), CType(CType(207, Byte), Integer), CType(CType(249, Byte), Integer))
        Me.ClientSize = New System.Drawing.Size(790, 564)
        Me.Controls.Add(Me.gamebox)
        Me.DoubleBuffered = True
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.Fixed3D
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MaximizeBox = False
        Me.MaximumSize = New System.Drawing.Size(800, 600)
        Me.MinimumSize = New System.Drawing.Size(800, 600)
        Me.Name = "FiTS"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Flight in The Skies"
        CType(Me.gamebox, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents gamebox As System.Windows.Forms.PictureBox

End Class
