''' <summary>
''' A user control that lays out a grid inside miPanel: one label per row, a checkbox per row and
''' column, two drop-down combos per row, and one-pixel panels drawn as lines between checkbox
''' columns and rows. Every control is kept in 1-based arrays whose index 0 is unused, and each
''' position comes from an origin plus a row or column pitch, so Load, Recrear, AjustarSeparacion
''' and the Crear helpers must share the same formulas. Setting the count properties or ModoDesigner
''' rebuilds everything through Recrear, while spacing and origin properties only move existing
''' controls. In designer mode every cell is created at once; otherwise only the lines are, and
''' cells appear on demand through SetText, SetLabelTag, checkboxAt and comboBoxAt. Child events are
''' relayed with the row and column found by searching the arrays.
''' </summary>
Public Class LabelCheckboxCombo
    Inherits System.Windows.Forms.UserControl

    'DECLARACION DE EVENTOS 

    Public Event CheckedChanged(ByVal sender As Object, ByVal fila As Integer, ByVal columna As Integer)
    ''' <summary>
    ''' Both events relay a child control's change together with its 1-based row and column; for
    ''' SelectedIndexChanged the column is 1 or 2. When the sender is not found in the current
    ''' arrays, both numbers come out as 0.
    ''' </summary>
    Public Event SelectedIndexChanged(ByVal sender As Object, ByVal fila As Integer, ByVal columna As Integer)

    'DEFINICION DE VARIABLES GLOBALES PARA USAR EN LAS PROPIEDADES
    Private Const numInicialCol As Integer = 6
    ''' <summary>
    ''' Upper bounds for the initial arrays below; they match the starting counts, and Recrear
    ''' resizes the arrays whenever the counts change.
    ''' </summary>
    Private Const numInicialFilas As Integer = 8

    'Cantidad de OBJETOS
    Private numColumnas As Integer = numInicialCol
    ''' <summary>
    ''' Current counts; every loop runs from 1 to these, so indices 1..numFilas and 1..numColumnas
    ''' must always be valid in the arrays.
    ''' </summary>
    Private numFilas As Integer = numInicialFilas

    ''' <summary>
    ''' True builds all cells at once with placeholder text; False leaves them Nothing until a
    ''' public accessor creates them.
    ''' </summary>
    Private designerMode As Boolean = True

    'OBJETOS A USAR
    Private checkboxes(numInicialFilas, numInicialCol) As CheckBox
    ''' <summary>
    ''' Pitch between checkbox columns (X) and between rows (Y); the row pitch is shared by labels,
    ''' checkboxes and combos so that each row lines up across all three.
    ''' </summary>
    Private separacionX As Integer = 40, separacionY As Integer = 25

    'Origen
    Private comienzoCheckBoxes As Point = New Point(140, 2)
    ''' <summary>
    ''' Used both as each checkbox's size and in the midpoint formula that places the separator
    ''' lines.
    ''' </summary>
    Private checkboxSize As Size = New Size(12, 24)
    ''' <summary>
    ''' One vertical line per gap between columns, so only indices 1..numColumnas-1 are filled;
    ''' panelesH works the same way for rows.
    ''' </summary>
    Private panelesV(numInicialCol) As Panel
    Private panelesH(numInicialFilas) As Panel

    'Combo
    Private comboBoxes(numInicialFilas, 2) As ComboBox, separacionXCombo As Integer = 50
    Private comienzoCombo As Point = New Point(380, 3), comboSize As Size = New Size(48, 21)

    'Etiquetas
    Private etiquetas(numInicialFilas) As Label, comienzoEtiq As Point = New Point(5, 5), etiqSize As Size = New Size(128, 16)
    ''' <summary>
    ''' Label appearance is kept in fields so labels created later in CrearEtiqueta pick up the
    ''' current values.
    ''' </summary>
    Private etiqFont As Font = New Font("Microsoft Sans Serif", 10, FontStyle.Regular), etiqColor As System.Drawing.Color = System.Drawing.SystemColors.ControlText, etiqFondo As System.Drawing.Color = System.Drawing.SystemColors.Control

    ''' <summary>
    ''' Builds the grid from the current fields, including anything set before loading. The array
    ''' bounds already match numFilas and numColumnas, because Recrear resizes them whenever the
    ''' counts change, so the clearing loop can reach every cell.
    ''' </summary>
    Private Sub LabelCheckboxCombo_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load

        Dim i As Integer, j As Integer

        'Borro todos los objetos que pueda haber actualmente

        miPanel.Controls.Clear() 'BORRO TODOS LOS CONTROLES DEL PANEL QUE HABIA ANTES. NO PUEDO EMPEZAR A BORRAR ELEMENTOS INDIVIDUALES
        'YA QUE PUEDEN HABERSE CREADO MAS COLUMNAS O FILAS QUE LAS QUE HABIA ANTES Y NO SABRIA CREAR O BORRAR

        For j = 1 To numFilas 'POR SI LO QUE HABIA ANTES ERAN MAS FILAS
            etiquetas(j) = Nothing
            For i = 1 To numColumnas 'O MAS O MENOS COLUMNAS
                checkboxes(j, i) = Nothing
            Next
            comboBoxes(j, 1) = Nothing
            comboBoxes(j, 2) = Nothing
        Next

        'Agrego los paneles="BORDES" iniciales, ajustándolos al tamaño
        For i = 1 To numColumnas - 1
            CrearPanelV(i)
        Next

        For j = 1 To numFilas - 1
            CrearPanelH(j)
        Next

        'Agrego los objetos comunes iniciales (etiquetas, checks y combos)
        If designerMode Then
            ' Designer mode fills every cell now; outside it cells stay Nothing, and the lines
            ' added above are the only controls.
            For j = 1 To numFilas
                CrearEtiqueta(j)
                etiquetas(j).Text = "etiqueta" & j
                For i = 1 To numColumnas
                    CrearCheckbox(j, i)
                Next

                CrearCombo(j, 1)
                CrearCombo(j, 2)

            Next
        End If

    End Sub
    Private Sub LabelCheckboxCombo_Resize(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Resize

        ' Keeps miPanel the same size as the control so the grid area follows it on resize.
        miPanel.Size = Size

    End Sub

    ''' <summary>
    ''' Changing the column count rebuilds the whole grid through Recrear, so existing controls,
    ''' checked states, combo items and label texts are discarded. No range check is made; a value
    ''' of 0 leaves the column loops empty.
    ''' </summary>
    Public Property Columnas() As Integer
        Get
            Return numColumnas
        End Get
        Set(ByVal Value As Integer)
            numColumnas = Value
            Recrear()
        End Set
    End Property

    ''' <summary>
    ''' Works like Columnas but for rows: any change is a full rebuild.
    ''' </summary>
    Public Property Filas() As Integer

        Get
            Return numFilas
        End Get
        Set(ByVal Value As Integer)
            numFilas = Value
            Recrear()
        End Set
    End Property

    ''' <summary>
    ''' Spacing and origin properties only move controls through AjustarSeparacion; nothing is
    ''' recreated, and before the control is created the value is simply stored for Load to use.
    ''' </summary>
    Public Property SeparacionHorizontal() As Integer
        Get
            Return separacionX
        End Get
        Set(ByVal Value As Integer)
            separacionX = Value
            AjustarSeparacion()
        End Set
    End Property


    Public Property SeparacionVertical() As Integer

        Get
            Return separacionY
        End Get
        Set(ByVal Value As Integer)
            separacionY = Value
            AjustarSeparacion()
        End Set
    End Property

    ''' <summary>
    ''' Only the second combo of each row moves; the first stays at comienzoCombo.X.
    ''' </summary>
    Public Property SeparacionHorCombo() As Integer
        Get
            Return separacionXCombo
        End Get
        Set(ByVal Value As Integer)
            separacionXCombo = Value
            AjustarSeparacion()
        End Set
    End Property


    ''' <summary>
    ''' Moves the checkboxes and both sets of lines, since the line positions are computed from this
    ''' origin.
    ''' </summary>
    Public Property OrigenCheckboxes() As Point

        Get
            Return comienzoCheckBoxes
        End Get
        Set(ByVal Value As Point)
            comienzoCheckBoxes = Value
            AjustarSeparacion()
        End Set
    End Property


    ''' <summary>
    ''' Moves only the labels; checkbox and combo positions do not depend on it.
    ''' </summary>
    Public Property OrigenLabels() As Point

        Get
            Return comienzoEtiq
        End Get
        Set(ByVal Value As Point)
            comienzoEtiq = Value
            AjustarSeparacion()
        End Set
    End Property

    Public Property OrigenCombo() As Point

        Get
            Return comienzoCombo
        End Get
        Set(ByVal Value As Point)
            comienzoCombo = Value
            AjustarSeparacion()
        End Set
    End Property

    ''' <summary>
    ''' The label appearance properties share one pattern: store the value, and in designer mode
    ''' after creation push it to every label, all of which exist at that point.
    ''' </summary>
    Public Property EtiquetaColor() As System.Drawing.Color
        Get
            Return etiqColor
        End Get
        Set(ByVal value As System.Drawing.Color)
            etiqColor = value

            ' Outside designer mode only the value is stored, and labels created later pick it up
            ' in CrearEtiqueta. Before Load too, as no label exists yet, and Load applies it.
            If designerMode And Created Then
                Dim i As Integer
                For i = 1 To numFilas
                    etiquetas(i).ForeColor = etiqColor
                Next
                Refresh()
            End If
        End Set
    End Property

    Public Property EtiquetaFondo() As System.Drawing.Color
        Get
            Return etiqFondo
        End Get
        Set(ByVal value As System.Drawing.Color)
            etiqFondo = value

            If designerMode And Created Then
                Dim i As Integer
                For i = 1 To numFilas
                    etiquetas(i).BackColor = etiqFondo
                Next
                Refresh()
            End If
        End Set
    End Property

    ''' <summary>
    ''' The same Font object is assigned to every label.
    ''' </summary>
    Public Property EtiquetaFuente() As System.Drawing.Font
        Get
            Return etiqFont
        End Get
        Set(ByVal value As System.Drawing.Font)
            etiqFont = value

            If designerMode And Created Then
                Dim i As Integer
                For i = 1 To numFilas
                    etiquetas(i).Font = etiqFont
                Next
                Refresh()
            End If
        End Set
    End Property

    Public Property EtiquetaSize() As System.Drawing.Size
        Get
            Return etiqSize
        End Get
        Set(ByVal value As System.Drawing.Size)
            etiqSize = value

            If designerMode And Created Then
                Dim i As Integer
                For i = 1 To numFilas
                    etiquetas(i).Size = etiqSize
                Next
                Refresh()
            End If
        End Set
    End Property


    ''' <summary>
    ''' Both combo columns share this size, while the second combo's offset is set separately by
    ''' SeparacionHorCombo, so a width above that offset makes the two combos overlap.
    ''' </summary>
    Public Property ComboBoxSize() As System.Drawing.Size
        Get
            Return comboSize
        End Get
        Set(ByVal value As System.Drawing.Size)
            comboSize = value

            ' Both combos of every row exist in designer mode once Load has run.
            If designerMode And Created Then
                Dim i As Integer
                For i = 1 To numFilas
                    comboBoxes(i, 1).Size = comboSize
                    comboBoxes(i, 2).Size = comboSize
                Next
                Refresh()
            End If
        End Set
    End Property


    ''' <summary>
    ''' Switching mode rebuilds through Recrear; switching to False discards every cell, leaving
    ''' only the lines.
    ''' </summary>
    Public Property ModoDesigner() As Boolean

        Get
            Return designerMode
        End Get
        Set(ByVal Value As Boolean)
            designerMode = Value
            Recrear()
        End Set
    End Property

    'Procedimientos privados
    Private Sub Recrear()

        ' Resizes every array to the current counts without Preserve, dropping all old references,
        ' and the Clear below takes the old controls off the panel; this is what lets the Crear
        ' helpers index up to numFilas and numColumnas.
        Dim i As Integer, j As Integer

        'Dimensiono los arreglos de Objetos en tiempo de ejecucion para trabajar con la cantidad que necesito
        ReDim checkboxes(numFilas, numColumnas)
        ReDim etiquetas(numFilas)
        ReDim comboBoxes(numFilas, 2)
        ReDim panelesV(numColumnas)
        ReDim panelesH(numFilas)

        miPanel.Controls.Clear()

        'Agrego los objetos comunes iniciales (etiquetas, checks y combos)

        If designerMode Then
            For j = 1 To numFilas
                CrearEtiqueta(j)
                etiquetas(j).Text = "etiqueta" & j

                For i = 1 To numColumnas
                    CrearCheckbox(j, i)
                Next
                CrearCombo(j, 1)
                CrearCombo(j, 2)
            Next
        End If

        'Ocupo nuevamente los paneles, por borde
        For i = 1 To numColumnas - 1
            CrearPanelV(i)
        Next

        For j = 1 To numFilas - 1
            CrearPanelH(j)
        Next

        Me.Refresh()

    End Sub

    ''' <summary>
    ''' Repositions without recreating, using the same formulas as CrearCheckbox, CrearCombo,
    ''' CrearEtiqueta, CrearPanelV and CrearPanelH; changing one set of formulas without the other
    ''' makes moved controls disagree with newly created ones.
    ''' </summary>
    Private Sub AjustarSeparacion()

        Dim i As Integer, j As Integer
        Dim laSeparacionH As Integer, laSeparacionV As Integer, posY As Integer, posX As Integer, elLargo As Integer, elAlto As Integer

        ' Before Load nothing may exist yet: Load places everything from the fields. After it,
        ' outside designer mode some cells may be Nothing, so only the lines are moved.
        If Not Created Then Return
        If designerMode Then

            For j = 1 To numFilas
                etiquetas(j).Location = New Point(comienzoEtiq.X, (j - 1) * separacionY + comienzoEtiq.Y)
                For i = 1 To numColumnas
                    checkboxes(j, i).Location = New Point((i - 1) * separacionX + comienzoCheckBoxes.X, (j - 1) * separacionY + comienzoCheckBoxes.Y)
                Next
                comboBoxes(j, 1).Location = New Point(comienzoCombo.X, (j - 1) * separacionY + comienzoCombo.Y)
                comboBoxes(j, 2).Location = New Point((separacionXCombo) + comienzoCombo.X, (j - 1) * separacionY + comienzoCombo.Y)
            Next
        End If

        ' Vertical lines fall midway between one checkbox's right edge and the next one's left
        ' edge: with pitch 40 and width 12 the offset is CInt(52/2)=26, so the first line is at x
        ' 140+26=166, between 152 and 180.
        laSeparacionV = CInt((separacionX + checkboxSize.Width) / 2)
        posY = comienzoCheckBoxes.Y
        elAlto = numFilas * separacionY
        For i = 1 To numColumnas - 1
            posX = ((i - 1) * separacionX) + laSeparacionV + comienzoCheckBoxes.X
            panelesV(i).Location = New Point(posX, posY)
            panelesV(i).Size = New Size(1, elAlto)
        Next

        ' The same for rows, but CInt rounds halves to even: CInt((25+24)/2)=CInt(24.5)=24, so the
        ' first line is at y 2+24=26, just below row 1 (y 2 to 25) and above row 2 at 27.
        laSeparacionH = CInt((separacionY + checkboxSize.Height) / 2)
        ' Horizontal lines start one checkbox width left of the first column and span numColumnas
        ' pitches, e.g. from x 128 to 368 with the defaults.
        posX = comienzoCheckBoxes.X - checkboxSize.Width
        elLargo = numColumnas * separacionX
        For j = 1 To numFilas - 1
            posY = ((j - 1) * separacionY) + laSeparacionH + comienzoCheckBoxes.Y
            panelesH(j).Location = New Point(posX, posY)
            panelesH(j).Size = New Size(elLargo, 1)
        Next

        Me.Refresh()

    End Sub

    'Funciones y Subrutinas Públicas
    Public Sub SetText(ByVal texto As String, ByVal etc As String, ByVal indice As Integer)

        ' An index outside 1..numFilas is ignored. Outside designer mode the label is created on
        ' demand; Tag carries the caller's extra string alongside the shown text.
        If indice > 0 And indice <= numFilas Then
            If etiquetas(indice) Is Nothing Then CrearEtiqueta(indice)
            etiquetas(indice).Text = texto
            etiquetas(indice).Tag = etc
            Me.Refresh()
        End If

    End Sub

    ''' <summary>
    ''' Stores the tag and also blanks the text, so a label set through here shows nothing until
    ''' SetText is called.
    ''' </summary>
    Public Sub SetLabelTag(ByVal etc As String, ByVal indice As Integer)

        If indice > 0 And indice <= numFilas Then
            If etiquetas(indice) Is Nothing Then CrearEtiqueta(indice)
            etiquetas(indice).Tag = etc
            etiquetas(indice).Text = ""
        End If

    End Sub

    ''' <summary>
    ''' A missing label yields an empty string; for an index out of range the result is never
    ''' assigned, so it is Nothing. Unlike the setters, it never creates a label.
    ''' </summary>
    Public Function LabelTag(ByVal indice As Integer) As String

        If indice > 0 And indice <= numFilas Then
            If etiquetas(indice) Is Nothing Then
                LabelTag = ""
            Else
                LabelTag = CStr(etiquetas(indice).Tag)
            End If
        End If

    End Function

    ''' <summary>
    ''' Creates the checkbox on first request, at its grid position and wired to the relay handler,
    ''' so callers outside designer mode can build the grid cell by cell; an index out of range
    ''' returns Nothing.
    ''' </summary>
    Public Function checkboxAt(ByVal fila As Integer, ByVal columna As Integer) As CheckBox

        If columna > 0 And fila > 0 And columna <= numColumnas And fila <= numFilas Then
            If checkboxes(fila, columna) Is Nothing Then
                CrearCheckbox(fila, columna)
            End If

            checkboxAt = checkboxes(fila, columna)
        End If

    End Function

    ''' <summary>
    ''' Works like checkboxAt for the two combo columns; the returned combo is empty, and its items
    ''' come from the caller.
    ''' </summary>
    Public Function comboBoxAt(ByVal fila As Integer, ByVal columna As Integer) As ComboBox

        If columna > 0 And fila > 0 And columna <= 2 And fila <= numFilas Then
            If comboBoxes(fila, columna) Is Nothing Then
                CrearCombo(fila, columna)
            End If

            comboBoxAt = comboBoxes(fila, columna)
        End If

    End Function


    ''' <summary>
    ''' Read-only query: a missing cell or a bad index reads as False, and nothing is created,
    ''' unlike checkboxAt.
    ''' </summary>
    Public Function Checked(ByVal fila As Integer, ByVal columna As Integer) As Boolean

        If columna > 0 And fila > 0 And columna <= numColumnas And fila <= numFilas Then
            If checkboxes(fila, columna) Is Nothing Then Return (False)
            Return (checkboxes(fila, columna).Checked)
        End If

        Return False

    End Function

    ''' <summary>
    ''' Also returns False for a missing cell, so False does not distinguish a hidden checkbox from
    ''' one that was never created.
    ''' </summary>
    Public Function CBVisible(ByVal fila As Integer, ByVal columna As Integer) As Boolean

        If columna > 0 And fila > 0 And columna <= numColumnas And fila <= numFilas Then
            If checkboxes(fila, columna) Is Nothing Then Return (False)
            Return (checkboxes(fila, columna).Visible)
        End If

        Return False

    End Function

    ''' <summary>
    ''' Only the panel's control collection is emptied; the arrays keep their references, so the
    ''' accessors still return those controls and do not add them back to the panel.
    ''' </summary>
    Public Sub Clear()

        miPanel.Controls.Clear()

    End Sub

    ''' <summary>
    ''' Hides every cell that exists and skips Nothing entries, but leaves the lines, the arrays and
    ''' the controls' values untouched.
    ''' </summary>
    Public Sub Borra()

        Dim i As Integer, j As Integer

        For j = 1 To numFilas
            If Not etiquetas(j) Is Nothing Then etiquetas(j).Visible = False
            For i = 1 To numColumnas
                If Not checkboxes(j, i) Is Nothing Then checkboxes(j, i).Visible = False
            Next
            If Not comboBoxes(j, 1) Is Nothing Then comboBoxes(j, 1).Visible = False
            If Not comboBoxes(j, 2) Is Nothing Then comboBoxes(j, 2).Visible = False
        Next

    End Sub

    'Funciones y Subrutinas Privadas
    Private Sub CrearCheckbox(ByVal fila As Integer, ByVal columna As Integer)

        ' Out-of-range cells are ignored. The position uses the same formula as AjustarSeparacion;
        ' e.g. row 2, column 3 lands at (2*40+140, 1*25+2) = (220, 27) with the defaults.
        If columna > 0 And fila > 0 And columna <= numColumnas And fila <= numFilas Then

            checkboxes(fila, columna) = New CheckBox
            checkboxes(fila, columna).Location = New Point((columna - 1) * separacionX + comienzoCheckBoxes.X, (fila - 1) * separacionY + comienzoCheckBoxes.Y)
            checkboxes(fila, columna).Size = checkboxSize
            checkboxes(fila, columna).Checked = False
            AddHandler checkboxes(fila, columna).CheckedChanged, AddressOf cbCheckedChanged
            miPanel.Controls.Add(checkboxes(fila, columna))
        End If

    End Sub

    Private Sub CrearCombo(ByVal fila As Integer, ByVal columna As Integer)

        ' Columns are limited to 1 or 2. DropDownList stops the user from typing text, so only
        ' items the caller adds can be chosen.
        If columna > 0 And fila > 0 And columna <= 2 And fila <= numFilas Then
            comboBoxes(fila, columna) = New ComboBox
            comboBoxes(fila, columna).Location = New Point((columna - 1) * separacionXCombo + comienzoCombo.X, (fila - 1) * separacionY + comienzoCombo.Y)
            comboBoxes(fila, columna).Size = comboSize
            comboBoxes(fila, columna).DropDownStyle = ComboBoxStyle.DropDownList
            AddHandler comboBoxes(fila, columna).SelectedIndexChanged, AddressOf comboSelectedIndexChanged
            miPanel.Controls.Add(comboBoxes(fila, columna))
        End If

    End Sub

    Private Sub CrearEtiqueta(ByVal fila As Integer)

        ' With the defaults, row 3 lands at (5, 2*25+5) = (5, 55); appearance is read from the
        ' fields, so earlier property changes apply to new labels too.
        If fila > 0 And fila <= numFilas Then
            etiquetas(fila) = New Label
            etiquetas(fila).Location = New Point(comienzoEtiq.X, ((fila - 1) * separacionY) + comienzoEtiq.Y)
            etiquetas(fila).Size = etiqSize
            etiquetas(fila).Font = etiqFont
            etiquetas(fila).BackColor = etiqFondo
            etiquetas(fila).ForeColor = etiqColor
            miPanel.Controls.Add(etiquetas(fila))
        End If

    End Sub

    ''' <summary>
    ''' Builds the line after column columna; its height covers numFilas row pitches from the
    ''' checkbox origin, e.g. 8*25=200 pixels.
    ''' </summary>
    Private Sub CrearPanelV(ByVal columna As Integer)

        Dim lSeparacion As Integer, posX As Integer, posY As Integer, elAlto As Integer

        lSeparacion = CInt((separacionX + checkboxSize.Width) / 2)
        posX = ((columna - 1) * separacionX) + lSeparacion + comienzoCheckBoxes.X
        posY = comienzoCheckBoxes.Y
        elAlto = numFilas * separacionY
        panelesV(columna) = New Panel
        panelesV(columna).Location = New Point(posX, posY)
        panelesV(columna).Size = New Size(1, elAlto)
        panelesV(columna).BorderStyle = BorderStyle.FixedSingle
        miPanel.Controls.Add(panelesV(columna))

    End Sub

    ''' <summary>
    ''' Builds the line below row fila; AjustarSeparacion uses the same offset and rounding.
    ''' </summary>
    Private Sub CrearPanelH(ByVal fila As Integer)

        Dim lSeparacion As Integer, posX As Integer, posY As Integer, elLargo As Integer
        lSeparacion = CInt((separacionY + checkboxSize.Height) / 2)
        posX = comienzoCheckBoxes.X - checkboxSize.Width
        posY = ((fila - 1) * separacionY) + lSeparacion + comienzoCheckBoxes.Y
        elLargo = numColumnas * separacionX
        panelesH(fila) = New Panel
        panelesH(fila).Location = New Point(posX, posY)
        panelesH(fila).Size = New Size(elLargo, 1)
        panelesH(fila).BorderStyle = BorderStyle.FixedSingle
        miPanel.Controls.Add(panelesH(fila))

    End Sub

    'Manejo de Eventos para retransmitir
    Private Sub cbCheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs)

        ' Finds the sender by reference across every cell, so the cost grows with rows times
        ' columns; if the sender is not found, the row and column stay 0.
        Dim cbFila As Integer, cbColumna As Integer, j As Integer, i As Integer

        For j = 1 To numFilas
            For i = 1 To numColumnas
                If checkboxes(j, i) Is sender Then
                    cbFila = j
                    cbColumna = i
                End If
            Next
        Next

        RaiseEvent CheckedChanged(sender, cbFila, cbColumna)

    End Sub

    Private Sub comboSelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs)

        ' Runs the same search over the two combo columns of each row.
        Dim cbFila As Integer, cbColumna As Integer, j As Integer, i As Integer

        For j = 1 To numFilas
            For i = 1 To 2
                If comboBoxes(j, i) Is sender Then
                    cbFila = j
                    cbColumna = i
                End If
            Next
        Next

        RaiseEvent SelectedIndexChanged(sender, cbFila, cbColumna)

    End Sub

End Class
