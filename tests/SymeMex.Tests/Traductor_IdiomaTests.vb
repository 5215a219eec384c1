Imports System.Globalization
Imports SymeMex.Sytaza.Traductor

Public Class Traductor_IdiomaTests

    <Fact>
    Public Sub ObtenerIdiomaPorCodigoMatchesAnyCase()
        ' A lower-case code still matches, and the returned Codigo uses the culture's own casing.
        Dim Idioma As Traductor_Idioma = Traductor_Idioma.ObtenerIdiomaPorCodigo("en-us")
        Assert.Equal("en-US", Idioma.Codigo)
        ' Nombre is the culture's native name, not its name in the current UI language.
        Assert.Equal(New CultureInfo("en-US").NativeName, Idioma.Nombre)
        ' An unknown code gives Nothing rather than throwing.
        Assert.Null(Traductor_Idioma.ObtenerIdiomaPorCodigo("zz"))
    End Sub

    <Fact>
    Public Sub ObtenerCodigoPorIdiomaFindsTheDisplayName()
        ' DisplayName depends on the thread's UI culture, so the lookup has to use the same
        ' culture as this line; the lower-cased name shows that case is ignored.
        Dim Nombre As String = New CultureInfo("de-DE").DisplayName
        Assert.Equal("de-DE", Traductor_Idioma.ObtenerCodigoPorIdioma(Nombre.ToLower).Codigo)
        Assert.Null(Traductor_Idioma.ObtenerCodigoPorIdioma("Ninguno"))
    End Sub

    <Fact>
    Public Sub ObtenerIdiomasIsSortedByName()
        Dim Idiomas As List(Of Traductor_Idioma) = Traductor_Idioma.ObtenerIdiomas()
        Assert.Contains(Idiomas, Function(i) i.Codigo = "es-ES")
        ' Checking each pair of neighbours from index 1 onward proves the order of the whole list;
        ' with fewer than two languages the loop does not run.
        For i As Integer = 1 To Idiomas.Count - 1
            Assert.True(Idiomas(i - 1).Nombre.CompareTo(Idiomas(i).Nombre) <= 0)
        Next
    End Sub

    <Fact>
    Public Sub EqualsComparesCodeAndNameIgnoringCase()
        Dim Idioma As New Traductor_Idioma With {.Codigo = "es-ES", .Nombre = "Español"}
        ' Both Codigo and Nombre are compared ignoring case, so different casing of each still
        ' counts as equal.
        Assert.True(Idioma.Equals(New Traductor_Idioma With {.Codigo = "ES-es", .Nombre = "ESPAÑOL"}))
        Assert.False(Idioma.Equals(New Traductor_Idioma With {.Codigo = "es-ES", .Nombre = "Spanish"}))
        Assert.False(Idioma.Equals(New Traductor_Idioma With {.Codigo = "es-MX", .Nombre = "Español"}))
        ' Nothing, or an object of another type such as a string with the same code, gives False
        ' instead of throwing.
        Assert.False(Idioma.Equals(Nothing))
        Assert.False(Idioma.Equals("es-ES"))
    End Sub

End Class
