' Runs against the stand-in update server, reached through the setting http_proxy (see README).
Public Class Form1Tests
    Implements IDisposable

    Private Const Remoto As String = "http://www.servidor-actualizaciones.example/DownLoads/VisualGemaEducaciondeAdultos/"
    ' Version 1.0.0.0, older than the served 1.1.0.0; mscorlib's 4.0.0.0 is newer.
    Private ReadOnly instalado As String = GetType(DescargaNuevaVersion.Form1).Assembly.Location
    Private ReadOnly masNuevo As String = GetType(Object).Assembly.Location
    Private ReadOnly carpetaAnterior As String = Environment.CurrentDirectory
    ''' <summary>
    ''' A fresh random folder; xUnit builds a new instance per test, so each test gets its own.
    ''' </summary>
    Private ReadOnly carpeta As String = Path.Combine(Path.GetTempPath(), Path.GetRandomFileName())
    ''' <summary>
    ''' Every form Crear makes, so Dispose can dispose those a test no longer refers to.
    ''' </summary>
    Private ReadOnly formas As New List(Of Form)

    Public Sub New()
        Directory.CreateDirectory(carpeta)
        ' Relative names in these tests, such as Instalador.exe and instalado.txt, then resolve
        ' inside that folder.
        Environment.CurrentDirectory = carpeta
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        ' The shared flag that one test turns on would otherwise stay on for later tests.
        Control.CheckForIllegalCrossThreadCalls = False
        formas.ForEach(Sub(f) f.Dispose())
        ' Restored before the delete, since a current directory inside a folder can keep that
        ' folder from being deleted.
        Environment.CurrentDirectory = carpetaAnterior
        Directory.Delete(carpeta, True)
    End Sub

    ' A shown Form1 with the fields that its command line would set. Its Load, which reads the
    ' command line (here the test host's), is replaced by that and by hiding Button2 as Load does.
    Private Function Crear(ByVal ejecutable As String, Optional ByVal standAlone As Boolean = False, Optional ByVal archivoRemoto As String = "Instalador.exe", Optional ByVal correInstalador As String = "0") As DescargaNuevaVersion.Form1
        Dim forma As New DescargaNuevaVersion.Form1
        formas.Add(forma)
        ' CreateDelegate binds this instance's non-public Form1_Load by name, and RemoveHandler
        ' drops the handler equal to it (same target and method), so Show does not run Load.
        RemoveHandler forma.Load, DirectCast([Delegate].CreateDelegate(GetType(EventHandler), forma, "Form1_Load"), EventHandler)
        Fijar(forma, "directorioRemoto", Remoto)
        Fijar(forma, "archivoRemoto", archivoRemoto)
        Fijar(forma, "caminoEjecutable", ejecutable)
        Fijar(forma, "correInstalador", correInstalador)
        Fijar(forma, "standAlone", standAlone)
        forma.Controls("Button2").Visible = False
        ' A shown modeless form is disposed when it is closed, which the IsDisposed checks rely
        ' on.
        forma.Show()
        Return forma
    End Function

    Private Shared Sub Fijar(ByVal forma As DescargaNuevaVersion.Form1, ByVal campo As String, ByVal valor As Object)
        ' For an unknown field name GetField returns Nothing, and SetValue then throws
        ' NullReferenceException.
        GetType(DescargaNuevaVersion.Form1).GetField(campo, BindingFlags.Instance Or BindingFlags.NonPublic).SetValue(forma, valor)
    End Sub

    Private Shared Function Llamar(ByVal forma As DescargaNuevaVersion.Form1, ByVal metodo As String, ByVal ParamArray argumentos() As Object) As Object
        ' Exceptions raised inside the method arrive wrapped in TargetInvocationException, and
        ' results come back boxed.
        Return GetType(DescargaNuevaVersion.Form1).GetMethod(metodo, BindingFlags.Instance Or BindingFlags.NonPublic Or BindingFlags.Public).Invoke(forma, argumentos)
    End Function

    Private Shared Function Texto(ByVal forma As Form, ByVal nombre As String) As String
        Return forma.Controls(nombre).Text
    End Function

    Private Shared Sub EsperarInstalador()
        ' The installer runs as its own process, so its mark file is polled every 100 ms for up to
        ' 30 seconds.
        Dim limite = DateTime.Now.AddSeconds(30)
        Do Until File.Exists("instalado.txt") Or DateTime.Now > limite
            Threading.Thread.Sleep(100)
        Loop
        Assert.True(File.Exists("instalado.txt"), "the installer did not run")
    End Sub

    <Fact>
    Public Sub LlamadoConVersionMasRecienteOfreceDescargar()
        Dim forma = Crear(instalado)
        Llamar(forma, "verifica")
        Assert.Equal("Existe una versión más reciente del sistema.", Texto(forma, "Label1"))
        Assert.Equal("Versión instalada: 1.0.0.0" & vbCrLf & "Versión en Internet: 1.1.0.0", Texto(forma, "Label2"))
        Assert.True(forma.Controls("Button1").Visible)
    End Sub

    <Fact>
    Public Sub LlamadoSinVersionMasRecienteSeCierra()
        Dim forma = Crear(masNuevo)
        Llamar(forma, "verifica")
        ' In called mode with nothing newer, the form is expected to close, and so to be disposed.
        Assert.True(forma.IsDisposed)
    End Sub

    <Fact>
    Public Sub SoloTrasElTimerDiceQueVersionHay()
        Dim forma = Crear(instalado, True)
        Llamar(forma, "Timer1_Tick", forma, EventArgs.Empty)
        Assert.Equal("Existe una versión más reciente del sistema.", Texto(forma, "Label1"))
        Assert.True(forma.Controls("Button1").Visible)
        forma = Crear(masNuevo, True)
        Llamar(forma, "Timer1_Tick", forma, EventArgs.Empty)
        ' Unlike called mode, the standalone form stays open and reports the installed version as
        ' current.
        Assert.Equal("La versión instalada es la más reciente.", Texto(forma, "Label1"))
        Assert.False(forma.Controls("Button1").Visible)
    End Sub

    <Fact>
    Public Sub VersionIlegibleNoOfreceDescargar()
        Dim forma = Crear(instalado, True)
        ' Whatever this other version file holds must not lead to Button1 being offered.
        Fijar(forma, "archivoVersion", "version-incompleta.txt")
        Llamar(forma, "Timer1_Tick", forma, EventArgs.Empty)
        Assert.False(forma.Controls("Button1").Visible)
    End Sub

    <Fact>
    Public Sub SinConexion()
        Dim proxy = WebRequest.DefaultWebProxy
        ' A proxy on a closed port of this machine.
        WebRequest.DefaultWebProxy = New WebProxy("http://127.0.0.1:9")
        Try
            Dim sola = Crear(instalado, True)
            Llamar(sola, "verifica")
            Assert.StartsWith("Conexión a Internet inexistente", Texto(sola, "Label1"))
            Dim llamada = Crear(instalado)
            Llamar(llamada, "verifica")
            Assert.True(llamada.IsDisposed)
        Finally
            ' DefaultWebProxy is process-wide, so it is restored even when an assertion fails.
            WebRequest.DefaultWebProxy = proxy
        End Try
    End Sub

    <Fact>
    Public Sub LlamadoConUnoDescargaYCorreElInstalador()
        Dim forma = Crear(instalado, correInstalador:="1")
        ' The download thread must leave the controls to the form's own thread.
        Control.CheckForIllegalCrossThreadCalls = True
        Llamar(forma, "Button1_Click", forma, EventArgs.Empty)
        ' Button1_Click returns while the download runs on the thread kept in the private field
        ' myThread.
        Dim hilo = DirectCast(GetType(DescargaNuevaVersion.Form1).GetField("myThread", BindingFlags.Instance Or BindingFlags.NonPublic).GetValue(forma), Threading.Thread)
        ' Pumps messages instead of calling Join, so calls that the thread marshals to the form's
        ' thread still run; Join would hang if the thread waited on one of them.
        Do While hilo.IsAlive
            Application.DoEvents()
        Loop
        Assert.Equal("Archivo descargado.", Texto(forma, "Label1"))
        ' The file's size formatted with "#,###": 12345 bytes reads "12,345" where the culture
        ' groups digits with commas.
        Assert.Equal("Bytes leídos: " & Format(New FileInfo("Instalador.exe").Length, "#,###"), Texto(forma, "Label2"))
        Assert.False(forma.Controls("Button1").Visible)
        Assert.False(forma.Controls("Button2").Visible)
        ' The installer writes instalado.txt in its current folder, so it must start with this
        ' test's folder as its current directory.
        EsperarInstalador()
    End Sub

    <Fact>
    Public Sub SoloDescargaYCorrerInstaladorLoCorre()
        Dim forma = Crear(instalado, True)
        Llamar(forma, "descargaArchivo")
        Assert.Equal("Archivo descargado.", Texto(forma, "Label1"))
        Assert.True(forma.Controls("Button2").Visible)
        ' The standalone download leaves running the installer to Button2.
        Assert.False(File.Exists("instalado.txt"))
        Llamar(forma, "Button2_Click", forma, EventArgs.Empty)
        EsperarInstalador()
    End Sub

    <Fact>
    Public Sub DescargaFallidaPermiteReintentar()
        Dim forma = Crear(instalado, archivoRemoto:="NoExiste.exe")
        Llamar(forma, "descargaArchivo")
        ' Button1 stays enabled for another try, and no partial file is left behind.
        Assert.StartsWith("Ocurrió un problema", Texto(forma, "Label1"))
        Assert.True(forma.Controls("Button1").Enabled)
        Assert.False(File.Exists("NoExiste.exe"))
    End Sub

    <Fact>
    Public Sub ComparaVersiones()
        Using forma As New DescargaNuevaVersion.Form1
            ' The results are -1, 1 and 0, as CompareTo gives them; the boxed results equal these
            ' literals only if compara returns Integer.
            Assert.Equal(-1, Llamar(forma, "compara", "1.0.0.0", "1.0.0.1"))
            Assert.Equal(1, Llamar(forma, "compara", "2.0.0.0", "1.9.9.9"))
            Assert.Equal(0, Llamar(forma, "compara", "1.2.3.4", "1.2.3.4"))
            ' Each part counts by its value, so 1.2 is older than 1.10.
            Assert.Equal(-1, Llamar(forma, "compara", "1.2.0.0", "1.10.0.0"))
            Assert.Equal(1, Llamar(forma, "compara", "1.0.10.0", "1.0.9.0"))
            Assert.Equal(-1, Llamar(forma, "compara", "1.0.0.9", "1.0.0.10"))
            ' Compared as text, "9" would sort after "10".
            Assert.Equal(-1, Llamar(forma, "compara", "9.0.0.0", "10.0.0.0"))
            ' A version file's line end is no part of the version.
            Assert.Equal(0, Llamar(forma, "compara", "1.1.0.0", "1.1.0.0" & vbCrLf))
        End Using
    End Sub

End Class
