''' <summary>
''' Checks LabelCheckboxCombo by hosting it on a shown Form, so that its Load builds the grid, then
''' reading the children of the panel kept as the control's first child: a label, one checkbox per
''' column and two combos for each row, plus one-pixel Panel lines between rows and columns. Helpers
''' read that panel by child type and check the counts for a grid size, 8 rows by 6 columns unless
''' changed. Tests set layout and style before and after Load, use ModoDesigner False, where the
''' panel holds only lines until a cell is asked for, and cover index ranges, events, Borra, Clear
''' and scrolling.
''' </summary>
Public Class LabelCheckboxComboTests
    Implements IDisposable

    Private forma As New Form
    ''' <summary>
    ''' One Font instance, so Assert.Same can prove that the labels got exactly this one.
    ''' </summary>
    Private ReadOnly fuente As New Font(FontFamily.GenericSansSerif, 8)

    ' Hosts the control on a shown Form, as a program does, so that its Load runs.
    Private Function Hospedar(Optional ByVal modoDesigner As Boolean = True) As LabelCheckboxCombo.LabelCheckboxCombo
        Dim control As New LabelCheckboxCombo.LabelCheckboxCombo
        If Not modoDesigner Then control.ModoDesigner = False
        forma.Controls.Add(control)
        forma.Show()
        Return control
    End Function

    Public Sub Dispose() Implements IDisposable.Dispose
        forma.Dispose()
    End Sub

    Private Shared Function Panel(ByVal control As LabelCheckboxCombo.LabelCheckboxCombo) As Control
        ' The inner panel must stay the control's first child, because every helper below reads
        ' through it.
        Return control.Controls(0)
    End Function

    Private Shared Function Etiquetas(ByVal control As LabelCheckboxCombo.LabelCheckboxCombo) As Label()
        ' Labels come in the panel's child order, so index 1 is the second row's label when labels
        ' are added row by row.
        Return Panel(control).Controls.OfType(Of Label)().ToArray
    End Function

    ' The grid lines, vertical ones first.
    Private Shared Function Lineas(ByVal control As LabelCheckboxCombo.LabelCheckboxCombo) As Rectangle()
        Return Panel(control).Controls.OfType(Of Panel)().Select(Function(p) p.Bounds).ToArray
    End Function

    ' Every row's label "etiquetaN", checkboxes and two combos, and the lines between them.
    Private Shared Sub VerificarGrilla(ByVal control As LabelCheckboxCombo.LabelCheckboxCombo, ByVal filas As Integer, ByVal columnas As Integer)
        ' The texts are compared element by element, so the defaults must come in row order:
        ' etiqueta1 to etiqueta8 for 8 rows.
        Assert.Equal(Enumerable.Range(1, filas).Select(Function(j) "etiqueta" & j), Etiquetas(control).Select(Function(l) l.Text))
        Assert.Equal(filas * columnas, Panel(control).Controls.OfType(Of CheckBox)().Count)
        Assert.Equal(filas * 2, Panel(control).Controls.OfType(Of ComboBox)().Count)
        ' There is one line between each pair of rows and of columns: 8 rows and 6 columns give 7
        ' + 5 = 12.
        Assert.Equal(filas - 1 + columnas - 1, Lineas(control).Length)
    End Sub

    <Fact>
    Public Sub MuestraLaGrilla()
        Dim control = Hospedar()
        VerificarGrilla(control, 8, 6)
        Assert.Same(Panel(control), control.checkboxAt(8, 6).Parent)
        Assert.Same(Panel(control), control.comboBoxAt(8, 2).Parent)
    End Sub

    <Fact>
    Public Sub FilasYColumnasRehacenLaGrilla()
        Dim control = Hospedar()
        control.Filas = 3
        control.Columnas = 4
        VerificarGrilla(control, 3, 4)
        Assert.NotNull(control.checkboxAt(3, 4))
        ' Past the new 3 rows or 4 columns, a lookup gives Nothing.
        Assert.Null(control.checkboxAt(4, 1))
        Assert.Null(control.checkboxAt(3, 5))
    End Sub

    <Fact>
    Public Sub SeparacionesYOrigenesMuevenLosControles()
        Dim control = Hospedar()
        control.SeparacionHorizontal = 50
        control.SeparacionVertical = 30
        control.SeparacionHorCombo = 60
        control.OrigenCheckboxes = New Point(150, 4)
        control.OrigenLabels = New Point(7, 6)
        control.OrigenCombo = New Point(460, 5)
        ' For column 3 of row 2, x = 150 + 2 × 50 = 250 and y = 4 + 1 × 30 = 34; the row-2 label
        ' and combo 2 shift the same way.
        Assert.Equal(New Point(50 * 2 + 150, 30 + 4), control.checkboxAt(2, 3).Location)
        Assert.Equal(New Point(7, 30 + 6), Etiquetas(control)(1).Location)
        Assert.Equal(New Point(60 + 460, 30 + 5), control.comboBoxAt(2, 2).Location)
        Dim movidas = Lineas(control)
        ' movidas(0) is the first vertical line, 181 across and 8 × 30 = 240 tall; with 5 vertical
        ' lines before them, movidas(5) is the first horizontal line, 300 wide for 6 columns of
        ' 50.
        Assert.Equal(New Rectangle(150 + 31, 4, 1, 8 * 30), movidas(0))
        Assert.Equal(New Rectangle(150 - 12, 4 + 27, 6 * 50, 1), movidas(5))
        ' The lines stand where a grid built anew with these settings puts them.
        control.Filas = 8
        Assert.Equal(Lineas(control), movidas)
    End Sub

    ' One style for the labels and combos, set through the control's properties.
    Private Sub FijarEstilo(ByVal control As LabelCheckboxCombo.LabelCheckboxCombo)
        control.EtiquetaColor = Color.Red
        control.EtiquetaFondo = Color.Yellow
        control.EtiquetaFuente = fuente
        control.EtiquetaSize = New Size(100, 20)
        control.ComboBoxSize = New Size(60, 21)
    End Sub

    ' That style on every label and combo.
    Private Sub VerificarEstilo(ByVal control As LabelCheckboxCombo.LabelCheckboxCombo)
        Assert.All(Etiquetas(control), Sub(l)
                                           Assert.Equal(Color.Red, l.ForeColor)
                                           Assert.Equal(Color.Yellow, l.BackColor)
                                           Assert.Same(fuente, l.Font)
                                           Assert.Equal(New Size(100, 20), l.Size)
                                       End Sub)
        ' Only the combo width is checked, because a ComboBox sizes its height from its font.
        Assert.All(Panel(control).Controls.OfType(Of ComboBox)(), Sub(c) Assert.Equal(60, c.Width))
    End Sub

    <Fact>
    Public Sub EstiloSeAplicaATodasLasEtiquetasYCombos()
        Dim control = Hospedar()
        FijarEstilo(control)
        VerificarEstilo(control)
    End Sub

    <Fact>
    Public Sub PropiedadesFijadasAntesDeLoadSeAplicanAlCargar()
        ' As a form's initialization code does: set first, then added and shown.
        Dim control As New LabelCheckboxCombo.LabelCheckboxCombo
        control.SeparacionHorizontal = 50
        control.OrigenCombo = New Point(460, 5)
        FijarEstilo(control)
        forma.Controls.Add(control)
        forma.Show()
        VerificarGrilla(control, 8, 6)
        ' Defaults fill in the rest: checkbox origin (140, 2) and a vertical step of 25 put column
        ' 3 of row 2 at (240, 27), and a combo step of 50 puts combo 2 at x 510.
        Assert.Equal(New Point(50 * 2 + 140, 25 + 2), control.checkboxAt(2, 3).Location)
        Assert.Equal(New Point(50 + 460, 25 + 5), control.comboBoxAt(2, 2).Location)
        VerificarEstilo(control)
    End Sub

    <Fact>
    Public Sub FueraDeModoDesignerSeLlenaBajoDemanda()
        Dim control = Hospedar(False)
        ' These 12 children are just the 5 + 7 lines; nothing else exists until it is asked for.
        Assert.Equal(5 + 7, Panel(control).Controls.Count)
        control.SetText("Lunes", "lun", 2)
        control.SetLabelTag("mar", 3)
        ' Row 2's label comes from SetText and row 3's is created empty by SetLabelTag, in
        ' creation order.
        Assert.Equal({"Lunes", ""}, Etiquetas(control).Select(Function(l) l.Text))
        Assert.Equal("lun", control.LabelTag(2))
        Assert.Equal("mar", control.LabelTag(3))
        Dim casilla = control.checkboxAt(4, 5)
        Dim combo = control.comboBoxAt(4, 2)
        Assert.Same(Panel(control), casilla.Parent)
        Assert.Same(casilla, control.checkboxAt(4, 5))
        Assert.Same(combo, control.comboBoxAt(4, 2))
        ' Two labels, one checkbox and one combo were added, each made once and then returned
        ' again.
        Assert.Equal(5 + 7 + 2 + 2, Panel(control).Controls.Count)
    End Sub

    <Fact>
    Public Sub CasillasSeLeen()
        Dim control = Hospedar()
        control.checkboxAt(2, 3).Checked = True
        control.checkboxAt(2, 4).Visible = False
        Assert.True(control.Checked(2, 3))
        Assert.False(control.Checked(2, 4))
        Assert.True(control.CBVisible(2, 3))
        Assert.False(control.CBVisible(2, 4))
    End Sub

    <Fact>
    Public Sub FueraDeRangoOSinCrear()
        Dim control = Hospedar(False)
        Assert.Null(control.checkboxAt(0, 1))
        Assert.Null(control.checkboxAt(9, 1))
        Assert.Null(control.checkboxAt(1, 7))
        Assert.Null(control.comboBoxAt(1, 3))
        Assert.Null(control.comboBoxAt(9, 1))
        Assert.Null(control.LabelTag(0))
        Assert.Null(control.LabelTag(9))
        ' An uncreated row in range reads "", while rows 0 and 9 read Nothing.
        Assert.Equal("", control.LabelTag(4))
        control.SetText("nada", "nada", 9)
        control.SetLabelTag("nada", 0)
        Assert.Empty(Etiquetas(control))
        ' Not created, then out of range: both read False, and neither creates a checkbox.
        Assert.False(control.Checked(1, 1))
        Assert.False(control.CBVisible(1, 1))
        Assert.False(control.Checked(1, 7))
        Assert.False(control.CBVisible(9, 1))
        Assert.Empty(Panel(control).Controls.OfType(Of CheckBox)())
    End Sub

    <Fact>
    Public Sub EventosDicenFilaYColumna()
        Dim control = Hospedar()
        Dim casilla, combo As Point
        ' The Point holds the column as X and the row as Y, so cell (3, 4) reads as (4, 3).
        AddHandler control.CheckedChanged, Sub(s, fila, columna) casilla = New Point(columna, fila)
        AddHandler control.SelectedIndexChanged, Sub(s, fila, columna) combo = New Point(columna, fila)
        control.checkboxAt(3, 4).Checked = True
        ' A combo needs an item before SelectedIndex can move from -1 to 0 and raise the event.
        control.comboBoxAt(5, 2).Items.Add("a")
        control.comboBoxAt(5, 2).SelectedIndex = 0
        Assert.Equal(New Point(4, 3), casilla)
        Assert.Equal(New Point(2, 5), combo)
    End Sub

    <Fact>
    Public Sub BorraOcultaYClearQuitaDelPanel()
        Dim control = Hospedar()
        control.Borra()
        Assert.All(Panel(control).Controls.Cast(Of Control)().Where(Function(c) Not TypeOf c Is Panel), Sub(c) Assert.False(c.Visible))
        Dim casilla = control.checkboxAt(1, 1)
        control.Clear()
        Assert.Empty(Panel(control).Controls)
        ' Clear empties the panel, but the control still returns the same checkbox instance.
        Assert.Same(casilla, control.checkboxAt(1, 1))
    End Sub

    <Fact>
    Public Sub SeparacionesYBorraConservanElEstado()
        Dim control = Hospedar()
        Dim casilla = control.checkboxAt(2, 2)
        Dim combo = control.comboBoxAt(2, 1)
        casilla.Checked = True
        combo.Items.Add("a")
        combo.SelectedIndex = 0
        control.SetText("Lunes", "lun", 2)
        control.SeparacionVertical = 40
        control.OrigenCombo = New Point(400, 0)
        ' Moving rows and combos and calling Borra keep each instance with its check, selection,
        ' text and tag.
        control.Borra()
        Assert.Same(casilla, control.checkboxAt(2, 2))
        Assert.Same(combo, control.comboBoxAt(2, 1))
        Assert.True(control.Checked(2, 2))
        Assert.Equal(0, combo.SelectedIndex)
        Assert.Equal("lun", control.LabelTag(2))
        Assert.Equal("Lunes", Etiquetas(control)(1).Text)
    End Sub

    <Fact>
    Public Sub ElPanelSigueElTamanoYDesplaza()
        Dim control = Hospedar()
        control.Size = New Size(200, 100)
        Assert.Equal(New Size(200, 100), Panel(control).Size)
        ' At 200 × 100 the 8 × 6 grid no longer fits, so the panel shows both scroll bars.
        Assert.True(CType(Panel(control), Panel).HorizontalScroll.Visible)
        Assert.True(CType(Panel(control), Panel).VerticalScroll.Visible)
    End Sub

End Class
