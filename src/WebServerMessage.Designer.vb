<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class WebServerMessage
    Inherits System.Windows.Forms.Form

    'Form remplace la méthode Dispose pour nettoyer la liste des composants.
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

    'Requise par le Concepteur Windows Form
    Private components As System.ComponentModel.IContainer

    'REMARQUE : la procédure suivante est requise par le Concepteur Windows Form
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.ProgBar = New System.Windows.Forms.ProgressBar()
        Me.Button_ProgbarFull = New System.Windows.Forms.Button()
        Me.Label_Progress = New System.Windows.Forms.Label()
        Me.ListBox_FR = New System.Windows.Forms.ListBox()
        Me.ListBox_EN = New System.Windows.Forms.ListBox()
        Me.ListBox_IT = New System.Windows.Forms.ListBox()
        Me.ListBox_ES = New System.Windows.Forms.ListBox()
        Me.ListBox_DE = New System.Windows.Forms.ListBox()
        Me.SuspendLayout()
        '
        'ProgBar
        '
        Me.ProgBar.Location = New System.Drawing.Point(12, 12)
        Me.ProgBar.Name = "ProgBar"
        Me.ProgBar.Size = New System.Drawing.Size(360, 23)
        Me.ProgBar.TabIndex = 0
        '
        'Button_ProgbarFull
        '
        Me.Button_ProgbarFull.FlatAppearance.BorderSize = 0
        Me.Button_ProgbarFull.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.Button_ProgbarFull.Location = New System.Drawing.Point(12, 12)
        Me.Button_ProgbarFull.Name = "Button_ProgbarFull"
        Me.Button_ProgbarFull.Size = New System.Drawing.Size(360, 23)
        Me.Button_ProgbarFull.TabIndex = 1
        Me.Button_ProgbarFull.Visible = False
        '
        'Label_Progress
        '
        Me.Label_Progress.Location = New System.Drawing.Point(12, 45)
        Me.Label_Progress.Name = "Label_Progress"
        Me.Label_Progress.Size = New System.Drawing.Size(360, 20)
        Me.Label_Progress.TabIndex = 2
        '
        'ListBox_FR
        '
        Me.ListBox_FR.Items.AddRange(New Object() {"", "", "", "", "", "", "", "Réception du fichier $ : £", "Fichier $ reçu : £ octets", "", "", "", "", "", "", "", "", "Le fichier n'a pas pu être reçu."})
        Me.ListBox_FR.Name = "ListBox_FR"
        Me.ListBox_FR.Visible = False
        '
        'ListBox_EN
        '
        Me.ListBox_EN.Items.AddRange(New Object() {"", "", "", "", "", "", "", "Receiving file $: £", "File $ received: £ bytes", "", "", "", "", "", "", "", "", "The file could not be received."})
        Me.ListBox_EN.Name = "ListBox_EN"
        Me.ListBox_EN.Visible = False
        '
        'ListBox_IT
        '
        Me.ListBox_IT.Items.AddRange(New Object() {"", "", "", "", "", "", "", "Ricezione del file $: £", "File $ ricevuto: £ byte", "", "", "", "", "", "", "", "", "Impossibile ricevere il file."})
        Me.ListBox_IT.Name = "ListBox_IT"
        Me.ListBox_IT.Visible = False
        '
        'ListBox_ES
        '
        Me.ListBox_ES.Items.AddRange(New Object() {"", "", "", "", "", "", "", "Recibiendo el archivo $: £", "Archivo $ recibido: £ bytes", "", "", "", "", "", "", "", "", "No se pudo recibir el archivo."})
        Me.ListBox_ES.Name = "ListBox_ES"
        Me.ListBox_ES.Visible = False
        '
        'ListBox_DE
        '
        Me.ListBox_DE.Items.AddRange(New Object() {"", "", "", "", "", "", "", "Datei $ wird empfangen: £", "Datei $ empfangen: £ Bytes", "", "", "", "", "", "", "", "", "Die Datei konnte nicht empfangen werden."})
        Me.ListBox_DE.Name = "ListBox_DE"
        Me.ListBox_DE.Visible = False
        '
        'WebServerMessage
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(384, 76)
        Me.Controls.Add(Me.Button_ProgbarFull)
        Me.Controls.Add(Me.ProgBar)
        Me.Controls.Add(Me.Label_Progress)
        Me.Controls.Add(Me.ListBox_FR)
        Me.Controls.Add(Me.ListBox_EN)
        Me.Controls.Add(Me.ListBox_IT)
        Me.Controls.Add(Me.ListBox_ES)
        Me.Controls.Add(Me.ListBox_DE)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.MaximizeBox = False
        Me.Name = "WebServerMessage"
        Me.Text = "WebServerMessage"
        Me.ResumeLayout(False)

    End Sub

    Friend WithEvents ProgBar As System.Windows.Forms.ProgressBar
    Friend WithEvents Button_ProgbarFull As System.Windows.Forms.Button
    Friend WithEvents Label_Progress As System.Windows.Forms.Label
    Friend WithEvents ListBox_FR As System.Windows.Forms.ListBox
    Friend WithEvents ListBox_EN As System.Windows.Forms.ListBox
    Friend WithEvents ListBox_IT As System.Windows.Forms.ListBox
    Friend WithEvents ListBox_ES As System.Windows.Forms.ListBox
    Friend WithEvents ListBox_DE As System.Windows.Forms.ListBox
End Class
