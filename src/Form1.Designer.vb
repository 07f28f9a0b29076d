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
        Me.components = New System.ComponentModel.Container
        Me.Button1 = New System.Windows.Forms.Button
        Me.PagecdvBindingSource = New System.Windows.Forms.BindingSource(Me.components)
        Me.Carnet_de_VolDataSet = New Maj_Totaux.Carnet_de_VolDataSet
        Me.PagecdvTableAdapter = New Maj_Totaux.Carnet_de_VolDataSetTableAdapters.PagecdvTableAdapter
        Me.Label1 = New System.Windows.Forms.Label
        CType(Me.PagecdvBindingSource, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.Carnet_de_VolDataSet, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'Button1
        '
        Me.Button1.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Button1.Location = New System.Drawing.Point(63, 36)
        Me.Button1.Name = "Button1"
        Me.Button1.Size = New System.Drawing.Size(266, 37)
        Me.Button1.TabIndex = 0
        Me.Button1.Text = "Démarrer"
        Me.Button1.UseVisualStyleBackColor = True
        '
        'PagecdvBindingSource
        '
        Me.PagecdvBindingSource.DataMember = "Pagecdv"
        Me.PagecdvBindingSource.DataSource = Me.Carnet_de_VolDataSet
        '
        'Carnet_de_VolDataSet
        '
        Me.Carnet_de_VolDataSet.DataSetName = "Carnet_de_VolDataSet"
        Me.Carnet_de_VolDataSet.SchemaSerializationMode = System.Data.SchemaSerializationMode.IncludeSchema
        '
        'PagecdvTableAdapter
        '
        Me.PagecdvTableAdapter.ClearBeforeFill = True
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Font = New System.Drawing.Font("Microsoft Sans Serif", 10.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label1.ForeColor = System.Drawing.Color.Red
        Me.Label1.Location = New System.Drawing.Point(38, 90)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(322, 34)
        Me.Label1.TabIndex = 1
        Me.Label1.Text = "Le temps de traitement peut être long..." & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "Patienter jusqu'à la fermeture de la fenêtre"
        Me.Label1.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.Label1.UseWaitCursor = True
        Me.Label1.Visible = False
        '
        'Form1
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.Color.LightSkyBlue
        Me.ClientSize = New System.Drawing.Size(389, 145)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.Button1)
        Me.Name = "Form1"
        Me.Text = "Mise à jour des Totaux dans Carnet Bleu"
        CType(Me.PagecdvBindingSource, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.Carnet_de_VolDataSet, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents Button1 As System.Windows.Forms.Button
    Friend WithEvents PagecdvBindingSource As System.Windows.Forms.BindingSource
    Friend WithEvents Carnet_de_VolDataSet As Maj_Totaux.Carnet_de_VolDataSet
    Friend WithEvents PagecdvTableAdapter As Maj_Totaux.Carnet_de_VolDataSetTableAdapters.PagecdvTableAdapter
    Friend WithEvents Label1 As System.Windows.Forms.Label

End Class
