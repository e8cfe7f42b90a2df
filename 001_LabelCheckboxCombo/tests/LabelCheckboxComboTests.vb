Public Class LabelCheckboxComboTests

    ' Hosts the control on a shown Form, as a program does, so that its Load runs.
    Private Function Hospedar(Optional ByVal modoDesigner As Boolean = True) As LabelCheckboxCombo.LabelCheckboxCombo
        Dim forma As New Form
        Dim control As New LabelCheckboxCombo.LabelCheckboxCombo
        If Not modoDesigner Then control.ModoDesigner = False
        forma.Controls.Add(control)
        forma.Show()
        Return control
    End Function

    Private Function Lineas(ByVal control As LabelCheckboxCombo.LabelCheckboxCombo) As Panel()
        Return control.Controls(0).Controls.OfType(Of Panel)().ToArray
    End Function

    <Fact>
    Public Sub MuestraLaGrilla()
        Dim control = Hospedar()
        Dim panel = control.Controls(0)
        Assert.Equal(Enumerable.Range(1, 8).Select(Function(j) "etiqueta" & j), panel.Controls.OfType(Of Label)().Select(Function(l) l.Text))
        Assert.Equal(8 * 6, panel.Controls.OfType(Of CheckBox)().Count)
        Assert.Equal(8 * 2, panel.Controls.OfType(Of ComboBox)().Count)
        Assert.Equal(5 + 7, Lineas(control).Length)
        Assert.Same(panel, control.checkboxAt(8, 6).Parent)
        Assert.Same(panel, control.comboBoxAt(8, 2).Parent)
    End Sub

End Class
