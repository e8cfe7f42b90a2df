<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class LabelCheckboxCombo
    Inherits System.Windows.Forms.UserControl

    'UserControl overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing Then
            If Not (components Is Nothing) Then
                components.Dispose()
            End If
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    Friend WithEvents miPanel As System.Windows.Forms.Panel
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.miPanel = New System.Windows.Forms.Panel
        Me.SuspendLayout()
        '
        'miPanel
        '
        Me.miPanel.AutoScroll = True
        Me.miPanel.BackColor = System.Drawing.Color.Transparent
        Me.miPanel.Location = New System.Drawing.Point(0, 0)
        Me.miPanel.Name = "miPanel"
        Me.miPanel.Size = New System.Drawing.Size(368, 232)
        Me.miPanel.TabIndex = 0
        '
        'LabelCheckboxCombo
        '
        Me.Controls.Add(Me.miPanel)
        Me.Name = "LabelCheckboxCombo"
        Me.Size = New System.Drawing.Size(368, 232)
        Me.ResumeLayout(False)

    End Sub
End Class
