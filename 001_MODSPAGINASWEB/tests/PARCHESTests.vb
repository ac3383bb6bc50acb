Imports System.IO
Imports System.Text
Imports Xunit

' Each test runs PARCHES as INICIO calls it, on a site made in a temporary folder.
Public Class PARCHESTests
    Implements IDisposable

    ''' <summary>
    ''' The tests compare whole file text, so each patch must produce exactly the expected markup.
    ''' The only `"&gt;` sequences here close the two href attributes, which the new-tab test relies
    ''' on.
    ''' </summary>
    Private Const PAGINA As String = "<html><head><title>t</title></head><body><a href=""a.html"">a</a> <a href=""b.html"">b</a></body></html>"
    ''' <summary>
    ''' This page has no `&lt;/head&gt;` to anchor an icon link, so the icon patch must leave it
    ''' untouched.
    ''' </summary>
    Private Const SIN_HEAD As String = "<html><body>sin cabecera</body></html>"
    ''' <summary>
    ''' Each xUnit test gets a fresh class instance, so each test works in its own random folder.
    ''' </summary>
    Private ReadOnly raiz As String = Path.Combine(Path.GetTempPath(), Path.GetRandomFileName())

    ''' <summary>
    ''' Builds a root page, a nested `.htm` page one level down, the page without a head, and an
    ''' empty icon file, so relative paths can be checked at two depths.
    ''' </summary>
    Public Sub New()
        Directory.CreateDirectory(Path.Combine(raiz, "sub"))
        Directory.CreateDirectory(Path.Combine(raiz, "img"))
        File.WriteAllText(Path.Combine(raiz, "index.html"), PAGINA)
        File.WriteAllText(Path.Combine(raiz, "sub", "b.htm"), PAGINA)
        File.WriteAllText(Path.Combine(raiz, "sinhead.html"), SIN_HEAD)
        File.WriteAllText(Path.Combine(raiz, "img", "icon.png"), "")
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        ' Recursive delete, so added files such as antigua.html go too.
        Directory.Delete(raiz, True)
    End Sub

    Private Function Leer(ParamArray partes As String()) As String
        Return File.ReadAllText(Path.Combine(raiz, Path.Combine(partes)))
    End Function

    ''' <summary>
    ''' Builds the expected page: the link tag plus a newline, inserted just before `&lt;/head&gt;`.
    ''' </summary>
    Private Shared Function ConIcono(href As String) As String
        Return PAGINA.Replace("</head>", "<link href=""" & href & """ rel=""shortcut icon"">" & vbNewLine & "</head>")
    End Function

    <Fact>
    Public Sub IconoRemoto_SeAgregaEnCadaPaginaDeLaCarpetaYSeQuita()
        Const URL As String = "https://iconos.test/icon.png"
        ' With True and Nothing, the nested page changes as well.
        PARCHES.AGREGAR_ICONO_PAGINA_WEB_NAVEGADOR(raiz, URL, True, Nothing)
        Assert.Equal(ConIcono(URL), Leer("index.html"))
        Assert.Equal(ConIcono(URL), Leer("sub", "b.htm"))
        ' Comparing bytes, not text, also catches a rewrite that adds a byte-order mark, which
        ' ReadAllText would hide.
        Assert.Equal(Encoding.UTF8.GetBytes(SIN_HEAD), File.ReadAllBytes(Path.Combine(raiz, "sinhead.html")))

        ' Removal must restore the exact original text.
        PARCHES.ELIMINAR_ICONO_PAGINA_WEB_NAVEGADOR(raiz, URL, True, Nothing)
        Assert.Equal(PAGINA, Leer("index.html"))
        Assert.Equal(PAGINA, Leer("sub", "b.htm"))
    End Sub

    <Fact>
    Public Sub IconoLocal_LlevaRutaRelativaACadaPaginaYSeQuita()
        Dim icono As String = Path.Combine(raiz, "img", "icon.png")
        ' A local icon gets an href relative to each page, using forward slashes: `img/icon.png`
        ' at the root and `../img/icon.png` from `sub`.
        PARCHES.AGREGAR_ICONO_PAGINA_WEB_NAVEGADOR(raiz, icono, True, Nothing)
        Assert.Equal(ConIcono("img/icon.png"), Leer("index.html"))
        Assert.Equal(ConIcono("../img/icon.png"), Leer("sub", "b.htm"))

        PARCHES.ELIMINAR_ICONO_PAGINA_WEB_NAVEGADOR(raiz, icono, True, Nothing)
        Assert.Equal(PAGINA, Leer("index.html"))
        Assert.Equal(PAGINA, Leer("sub", "b.htm"))
    End Sub

    <Fact>
    Public Sub VinculosEnPestañaNueva_SeAplicanYSeQuitan()
        Dim archivo As String = Path.Combine(raiz, "index.html")
        Dim sin_vinculos As String = Path.Combine(raiz, "sinhead.html")
        ' With False and a file path, only that file is changed, as the unchanged `b.htm` shows.
        PARCHES.APLICA_ABRIR_VINCULOS_NUEVA_PESTAÑA(raiz, False, archivo)
        PARCHES.APLICA_ABRIR_VINCULOS_NUEVA_PESTAÑA(raiz, False, sin_vinculos)
        Assert.Equal(PAGINA.Replace(""">", """ target=""_blank"">"), Leer("index.html"))
        Assert.Equal(PAGINA, Leer("sub", "b.htm"))
        Assert.Equal(SIN_HEAD, Leer("sinhead.html"))

        PARCHES.QUITA_ABRIR_VINCULOS_NUEVA_PESTAÑA(raiz, False, archivo)
        Assert.Equal(PAGINA, Leer("index.html"))

        ' A page saved in a legacy single-byte encoding keeps its accented characters.
        Dim latin1 As Encoding = Encoding.GetEncoding(28591)
        Dim antigua As String = Path.Combine(raiz, "antigua.html")
        File.WriteAllText(antigua, "<p>canción <a href=""a.html"" target=""_blank"">a</a></p>", latin1)
        ' The byte comparison shows the file is written back in its own encoding, so `ó` stays one
        ' byte.
        PARCHES.QUITA_ABRIR_VINCULOS_NUEVA_PESTAÑA(raiz, True, Nothing)
        Assert.Equal(latin1.GetBytes("<p>canción <a href=""a.html"">a</a></p>"), File.ReadAllBytes(antigua))
    End Sub

End Class
