<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class Form1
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
    'Elle peut être modifiée à l'aide du Concepteur Windows Form.  
    'Ne la modifiez pas à l'aide de l'éditeur de code.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Me.Etat = New System.Windows.Forms.Label()
        Me.MesDebit = New System.Windows.Forms.Button()
        Me.Resultat = New System.Windows.Forms.Label()
        Me.tim10 = New System.Windows.Forms.Timer(Me.components)
        Me.SuspendLayout()
        '
        'Etat
        '
        Me.Etat.AutoSize = True
        Me.Etat.Location = New System.Drawing.Point(12, 15)
        Me.Etat.Name = "Etat"
        Me.Etat.Size = New System.Drawing.Size(110, 13)
        Me.Etat.TabIndex = 0
        Me.Etat.Text = "Recherche du banc..."
        '
        'MesDebit
        '
        Me.MesDebit.Location = New System.Drawing.Point(12, 40)
        Me.MesDebit.Name = "MesDebit"
        Me.MesDebit.Size = New System.Drawing.Size(150, 23)
        Me.MesDebit.TabIndex = 1
        Me.MesDebit.Text = "Mesure du débit"
        Me.MesDebit.UseVisualStyleBackColor = True
        '
        'Resultat
        '
        Me.Resultat.AutoSize = True
        Me.Resultat.Location = New System.Drawing.Point(12, 75)
        Me.Resultat.Name = "Resultat"
        Me.Resultat.Size = New System.Drawing.Size(0, 13)
        Me.Resultat.TabIndex = 2
        '
        'Form1
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(460, 120)
        Me.Controls.Add(Me.Resultat)
        Me.Controls.Add(Me.MesDebit)
        Me.Controls.Add(Me.Etat)
        Me.Name = "Form1"
        Me.Text = "Comparateur"
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

    Friend WithEvents Etat As Label
    Friend WithEvents MesDebit As Button
    Friend WithEvents Resultat As Label
    Friend WithEvents tim10 As Timer
End Class
