Public Class Form1Tests

    Private Shared Function Llamar(ByVal forma As DescargaNuevaVersion.Form1, ByVal metodo As String, ByVal ParamArray argumentos() As Object) As Object
        Return GetType(DescargaNuevaVersion.Form1).GetMethod(metodo, BindingFlags.Instance Or BindingFlags.NonPublic Or BindingFlags.Public).Invoke(forma, argumentos)
    End Function

    <Fact>
    Public Sub ComparaVersiones()
        Using forma As New DescargaNuevaVersion.Form1
            Assert.Equal(-1, Llamar(forma, "compara", "1.0.0.0", "1.0.0.1"))
            Assert.Equal(1, Llamar(forma, "compara", "2.0.0.0", "1.9.9.9"))
            Assert.Equal(0, Llamar(forma, "compara", "1.2.3.4", "1.2.3.4"))
            ' Minor and build are padded to two digits, so 1.2 is older than 1.10.
            Assert.Equal(-1, Llamar(forma, "compara", "1.2.0.0", "1.10.0.0"))
            Assert.Equal(1, Llamar(forma, "compara", "1.0.10.0", "1.0.9.0"))
        End Using
    End Sub

End Class
