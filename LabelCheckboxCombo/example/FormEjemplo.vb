' Example: a form that hosts LabelCheckboxCombo, names some rows, fills some combos and shows
' the row and column that the control's events report.
Public Class FormEjemplo
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' WithEvents is what lets the Handles clauses below subscribe to the control's events.
    ''' </summary>
    Friend WithEvents Grilla As LabelCheckboxCombo.LabelCheckboxCombo
    Friend Informe As Label

    Public Sub New()
        Grilla = New LabelCheckboxCombo.LabelCheckboxCombo
        Grilla.Location = New Point(8, 8)
        Grilla.Size = New Size(500, 210)
        Informe = New Label
        Informe.Location = New Point(8, 226)
        Informe.Size = New Size(500, 20)
        Informe.Text = "Marque una casilla o elija en un combo."
        Controls.Add(Grilla)
        Controls.Add(Informe)
        ClientSize = New Size(516, 254)
        Text = "Ejemplo de LabelCheckboxCombo"
    End Sub

    Private Sub FormEjemplo_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' The arguments are text, tag and row; rows count from 1, so these calls name the first
        ' three rows.
        Grilla.SetText("Lunes", "lun", 1)
        Grilla.SetText("Martes", "mar", 2)
        Grilla.SetText("Miércoles", "mie", 3)
        ' Row comes first, then the combo column, 1 or 2: row 1 gets letters in its first combo
        ' and numbers in its second.
        Grilla.comboBoxAt(1, 1).Items.AddRange(New Object() {"A", "B", "C"})
        Grilla.comboBoxAt(1, 2).Items.AddRange(New Object() {"1", "2", "3"})
    End Sub

    ''' <summary>
    ''' The control's events pass the row and column of the checkbox or combo that changed, both
    ''' counted from 1.
    ''' </summary>
    Private Sub Grilla_CheckedChanged(ByVal sender As Object, ByVal fila As Integer, ByVal columna As Integer) Handles Grilla.CheckedChanged
        Informe.Text = "Casilla: fila " & fila & ", columna " & columna
    End Sub

    Private Sub Grilla_SelectedIndexChanged(ByVal sender As Object, ByVal fila As Integer, ByVal columna As Integer) Handles Grilla.SelectedIndexChanged
        Informe.Text = "Combo: fila " & fila & ", columna " & columna
    End Sub

End Class
