Imports System
Imports System.IO
Imports System.Net
Imports System.Text

Public Class Form1

    Public Sub New()
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

        'Add any initialization after the InitializeComponent() call

    End Sub

    Const bufferSize = 4096
    Dim directorioRemoto As String = "http://www.servidor-actualizaciones.example/DownLoads/VisualGemaEducaciondeAdultos/"
    Dim archivoRemoto As String = "Instalador.exe"
    Dim caminoEjecutable As String = "c:\VGemaEducaciondeAdultos\VisualGemaEducacióndeAdultos\VisualEducaciondeAdultos.exe"
    Dim archivoVersion As String = "version.txt"
    Dim correInstalador As String = "0"
    Dim componentesDeCommandLine() As String
    Dim delimitadoresStr As String = ""
    Dim delimitadores() As Char = delimitadoresStr.ToCharArray
    Dim myThread As System.Threading.Thread
    Dim standAlone As Boolean

    Private Sub Form1_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Button2.Visible = False
        componentesDeCommandLine = Environment.GetCommandLineArgs
        If componentesDeCommandLine.Length > 4 Then
            directorioRemoto = componentesDeCommandLine(1)
            archivoRemoto = componentesDeCommandLine(2)
            caminoEjecutable = componentesDeCommandLine(3)
            archivoVersion = componentesDeCommandLine(4)
            If componentesDeCommandLine.Length > 5 Then
                correInstalador = componentesDeCommandLine(5)
            End If
            standAlone = False
            verifica()
        Else
            standAlone = True
            Timer1.Start()
        End If
    End Sub

    Private Sub verifica()
        If IsConnectionAvailable() Then
            If (ExisteVersionMasReciente(caminoEjecutable, directorioRemoto, archivoVersion)) Then
                Me.Label1.Text = "Existe una versión más reciente del sistema."
                Me.Button1.Visible = True
            Else
                If standAlone Then
                    Me.Label1.Text = "La versión instalada es la más reciente."
                Else
                    Me.Close()
                End If
            End If
        Else
            If standAlone Then
                Me.Label1.Text = "Conexión a Internet inexistente o muy lenta. Por favor intente de nuevo más tarde."
            Else
                Me.Close()
            End If
        End If
    End Sub

    Public Function IsConnectionAvailable() As Boolean
        ' Initialize variables
        Dim objUrl As New System.Uri("http://www.servidor-actualizaciones.example/")
        Dim objWebReq As System.Net.WebRequest
        Dim objResp As System.Net.WebResponse

        ' Instantiate a new WebRequest
        objWebReq = System.Net.WebRequest.Create(objUrl)

        Try
            ' Get a WebResponse
            objResp = objWebReq.GetResponse
            ' Close the WebResponse
            objResp.Close()
            objWebReq = Nothing
            Return True

        Catch ex As Exception
            ' Any error, return false.
            objWebReq = Nothing
            Return False
        End Try
    End Function

    Private Function ExisteVersionMasReciente(ByVal archivoejecutable As String, ByVal directorioRemoto As String, ByVal archivoVersion As String) As Boolean
        Dim objClient As New WebClient
        Dim objData() As Byte
        Dim DataStr As String
        Dim AsciiEncoding As New ASCIIEncoding
        Dim RealName As System.Reflection.AssemblyName
        Dim VersionReal As String
        Dim correr As Boolean
        Dim numeroreturn As Integer
        Try
            RealName = System.Reflection.AssemblyName.GetAssemblyName(archivoejecutable)
        Catch ex As Exception
            If standAlone Then
                MsgBox("No se pudo encontrar el archivo " & archivoejecutable)
            End If
            End
        End Try

        Dim correcto As Boolean = False

        VersionReal = RealName.Version.ToString

        correr = True
        Cursor.Current = Cursors.WaitCursor
        Try
            objData = objClient.DownloadData(directorioRemoto & archivoVersion)
        Catch ex As Exception
            correr = False
        End Try
        If correr Then
            DataStr = AsciiEncoding.GetString(objData)
            Try
                numeroreturn = compara(VersionReal, DataStr)
            Catch ex As Exception
                ' A file that can't be read as a version offers no newer one.
            End Try
            If numeroreturn < 0 Then
                correcto = True
            End If
        End If
        Me.Label2.Text = "Versión instalada: " & VersionReal & vbCrLf & "Versión en Internet: " & DataStr
        Cursor.Current = Cursors.Default
        Return correcto
    End Function
    Private Sub descargaArchivo()
        ' objFileStream represents the copy of the file
        Dim objFileStream As FileStream
        ' objBinaryWriter will write the bytes read into the 
        ' objFileStream.
        Dim objBinaryWriter As BinaryWriter
        ' objBinaryReader will read the stream from the server
        Dim objBinaryReader As BinaryReader
        ' objClient will connect to the server
        Dim objClient As New WebClient
        ' Set up a buffer to read the file into
        Dim receiveBuffer(bufferSize) As Byte
        Dim Bytesread As Integer ' Number of bytes read from stream
        ' totalReceived keeps overall total read so far.
        Dim totalReceived As Integer
        ' ReadException signals whether a read exception was
        ' triggered or not; used when a file read is finished.
        Dim readException As Boolean
        Dim objStream As Stream
        ' Show start of transfer; disable the download button. This runs on its own thread, so
        ' the controls are changed through Invoke, on the form's thread.
        Me.Invoke(Sub()
            Me.Label1.Text = "Descargando " & archivoRemoto & "..." & vbCrLf _
                & "Si desea cancelar esta operación, cierre la ventana."
            Me.Button1.Enabled = False
        End Sub)
        ' Before opening a stream to download the new file, 
        ' try to delete any existing copy inside the current 
        ' directory. Any exception thrown here is caught 
        ' and ignored.
        Try
            File.Delete(archivoRemoto)
        Catch ex As Exception
            ' no specific action here; just ignore and proceed
        End Try
        ' we use the readException Boolean to tell us if the file
        ' finished downloading normally or if we stopped
        ' reading prematurely
        readException = False
        ' begin download procedure, using a try..catch block to
        ' check for exceptions (e.g., invalid URL
        ' or network is unavailable).
        Try
            ' open a stream over the internet
            objStream = objClient.OpenRead(directorioRemoto & archivoRemoto)
            ' create a new file on the local filesystem
            objFileStream = New FileStream(archivoRemoto, FileMode.CreateNew)
            objBinaryWriter = New BinaryWriter(objFileStream)
            ' open a reader over the stream that will read
            ' bytes from the remote file into a local buffer
            objBinaryReader = New BinaryReader(objStream)
            totalReceived = 0
            ' The Read() method reads up to bufferSize bytes
            ' of the file at a time. This loop reads the file
            ' and returns a value equal to the number of bytes
            ' that were actually read each time. Reading stops
            ' when a Read() call returns 0 (zero), which means
            ' the stream has returned to an end-of-file condition.
            Bytesread = objBinaryReader.Read(receiveBuffer, 0, bufferSize)
            Do While (Bytesread > 0)
                objBinaryWriter.Write(receiveBuffer, 0, Bytesread)
                ' add number of bytes in last read to total count
                ' read so far from file
                totalReceived += Bytesread
                ' Show the download progress.
                Me.Invoke(Sub()
                    Me.Label2.Text = "Bytes leídos: " & _
                        Format(totalReceived, "#,###")

                    Me.Refresh()
                End Sub)
                System.Threading.Thread.Sleep(250)
                ' Read the next buffer over from the server
                Bytesread = objBinaryReader.Read(receiveBuffer, _
                 0, bufferSize)
            Loop
        Catch ex As Exception
            ' if an error was triggered somewhere in all this,
            ' then there was probably something wrong with
            ' the file or the internet connection,
            ' so this variable warns the program that an
            ' error occurred
            readException = True
        End Try
        ' clean up and close connections with server
        If Not objBinaryWriter Is Nothing Then
            objBinaryWriter.Close()
        End If
        If Not objFileStream Is Nothing Then
            objFileStream.Close()
        End If
        If Not objBinaryReader Is Nothing Then
            objBinaryReader.Close()
        End If
        If Not objStream Is Nothing Then
            objStream.Close()
        End If
        Me.Invoke(Sub()
            If readException = False Then
                ' if there was no problem while downloading the
                ' file, do the following:
                Me.Label1.Text = "Archivo descargado."
                Me.Button1.Visible = False
                If standAlone Then
                    Me.Button2.Visible = True
                Else
                    If correInstalador = "1" Then
                        Dim pathToFile As String
                        pathToFile = System.Environment.CurrentDirectory() + "\" & archivoRemoto
                        System.Diagnostics.Process.Start(pathToFile)
                    End If
                End If
            Else
                ' if there was a problem downloading the file,
                ' do the following instead:
                Me.Label1.Text = "Ocurrió un problema descargando de Internet. " & _
                    "Revise su conexión e intente de nuevo."
                Me.Button1.Enabled = True
            End If
        End Sub)
    End Sub

    Private Sub Button1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button1.Click
        myThread = New System.Threading.Thread(AddressOf Me.descargaArchivo)
        ' Closing the window cancels the download, as the form says, and ends the program.
        myThread.IsBackground = True
        myThread.Start()
    End Sub

    Private Sub Timer1_Tick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Timer1.Tick
        Timer1.Stop()
        verifica()
    End Sub

    Private Function compara(ByVal cadena1 As String, ByVal cadena2 As String) As Integer
        Dim puntos As String = "."
        Dim separates As Char() = puntos.ToCharArray
        Dim version1() As String
        Dim version2() As String
        Dim juntas1 As String
        Dim juntas2 As String

        version1 = cadena1.Split(separates)

        version2 = cadena2.Split(separates)

        juntas1 = Format(CInt(version1(0)), "00000") _
            + Format(CInt(version1(1)), "00000") _
            + Format(CInt(version1(2)), "00000") _
            + Format(CInt(version1(3)), "00000")

        juntas2 = Format(CInt(version2(0)), "00000") _
            + Format(CInt(version2(1)), "00000") _
            + Format(CInt(version2(2)), "00000") _
            + Format(CInt(version2(3)), "00000")

        If juntas1 > juntas2 Then
            Return 1
        ElseIf juntas1 < juntas2 Then
            Return -1
        Else
            Return 0
        End If
    End Function

    Private Sub Button2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button2.Click
        Dim pathToFile As String
        pathToFile = System.Environment.CurrentDirectory() + "\" & archivoRemoto
        System.Diagnostics.Process.Start(pathToFile)
    End Sub
End Class
