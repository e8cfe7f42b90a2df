' Stand-in for the installer that DescargaNuevaVersion downloads and starts: it installs nothing and
' only writes instalado.txt into its current folder, so that a run can be seen.
Module Instalador

    Sub Main()
        File.WriteAllText("instalado.txt", "Instalador ejecutado " & Now)
    End Sub

End Module
