<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class SaisieClé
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
        Me.Cle = New System.Windows.Forms.TextBox()
        Me.Valider = New System.Windows.Forms.Button()
        Me.SuspendLayout()
        '
        'Cle
        '
        Me.Cle.Location = New System.Drawing.Point(12, 12)
        Me.Cle.Name = "Cle"
        Me.Cle.Size = New System.Drawing.Size(300, 20)
        Me.Cle.TabIndex = 0
        '
        'Valider
        '
        Me.Valider.Location = New System.Drawing.Point(318, 10)
        Me.Valider.Name = "Valider"
        Me.Valider.Size = New System.Drawing.Size(75, 23)
        Me.Valider.TabIndex = 1
        Me.Valider.Text = "Valider"
        Me.Valider.UseVisualStyleBackColor = True
        '
        'SaisieClé
        '
        Me.AcceptButton = Me.Valider
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(405, 45)
        Me.Controls.Add(Me.Valider)
        Me.Controls.Add(Me.Cle)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "SaisieClé"
        Me.Text = "Saisie de la clé"
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

    Friend WithEvents Cle As TextBox
    Friend WithEvents Valider As Button
End Class
