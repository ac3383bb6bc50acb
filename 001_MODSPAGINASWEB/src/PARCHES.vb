Module PARCHES

    ''' <summary>
    ''' Returns the deepest folder both paths share, without a trailing separator. TEXTOA is matched
    ''' character by character against TEXTOB, and the matched prefix is then cut back to a whole
    ''' folder. With no As clause the result is an Object, which callers assign to a String.
    ''' </summary>
    Public Function COMPARAR_RUTAS(ByRef TEXTOA As String, ByRef TEXTOB As String)
        Dim CADENA_DE_RUTAS As String
        ' COINCIDENCIA stays one more than the count of matched characters, so COINCIDENCIA - 1 is
        ' the index in TEXTOB of the next character to compare.
        Dim COINCIDENCIA As Integer = 1
        Dim CARACTERES_A() As Char = TEXTOA.ToCharArray
        Dim CARACTERES_B() As Char = TEXTOB.ToCharArray

        For Each ITEM As String In CARACTERES_A
            ' Each Char of TEXTOA is compared as a one-character String, and the loop stops at the
            ' first mismatch. If TEXTOB is a proper prefix of TEXTOA, GetValue indexes past its
            ' end and throws.
            If ITEM = CARACTERES_B.GetValue(COINCIDENCIA - 1) Then
                COINCIDENCIA += 1
            Else
                Exit For
            End If
        Next
        ' Example: "C:\web\sub\page.html" and "C:\web\img\icon.ico" match in 7 characters,
        ' COINCIDENCIA ends at 8, and the kept prefix is "C:\web\".
        CADENA_DE_RUTAS = TEXTOA.Remove((COINCIDENCIA - 1))
        ' A prefix that is not an existing folder loses its last "\" segment, so "C:\web\i"
        ' becomes "C:\web".
        ' So does an existing folder cut short before its separator: "C:\web\sub\page.html" and
        ' "C:\web\sub2\icon.ico" share "C:\web\sub", which becomes "C:\web".
        If Not My.Computer.FileSystem.DirectoryExists(CADENA_DE_RUTAS) OrElse Not CADENA_DE_RUTAS.EndsWith(IO.Path.DirectorySeparatorChar) Then
            Dim subcadena_aux() As String = CADENA_DE_RUTAS.Split(IO.Path.DirectorySeparatorChar)
            ' Rejoins every segment but the last. A prefix with no separator makes the loop run
            ' zero times and is returned as it is, including "" when the paths share nothing.
            For I As Integer = 0 To subcadena_aux.Length - 2
                If I = 0 Then
                    CADENA_DE_RUTAS = subcadena_aux.GetValue(I)
                Else
                    CADENA_DE_RUTAS &= (IO.Path.DirectorySeparatorChar & subcadena_aux.GetValue(I))
                End If
            Next
        Else
            ' An existing folder that ends in a separator only loses that separator, at index
            ' COINCIDENCIA - 2: "C:\web\" becomes "C:\web".
            CADENA_DE_RUTAS = CADENA_DE_RUTAS.Remove(COINCIDENCIA - 2, 1)
        End If
        Return CADENA_DE_RUTAS
    End Function

    ''' <summary>
    ''' Returns the encoding to read and write a page in, so that a rewrite keeps each character:
    ''' the one its byte order mark names, else UTF-8 when all of it is valid UTF-8, else Latin-1,
    ''' which keeps every byte of a page saved in a legacy single-byte encoding as it is.
    ''' </summary>
    Private Function CODIFICACION_DEL_ARCHIVO(ByRef RUTA As String) As System.Text.Encoding
        ' The third argument lets a byte order mark choose the encoding. Without one, the strict
        ' UTF-8 instance applies; it throws on invalid bytes and writes no mark when used for
        ' output.
        Using LECTOR As New IO.StreamReader(RUTA, New System.Text.UTF8Encoding(False, True), True)
            Try
                ' Reading to the end makes both answers hold. CurrentEncoding reflects a byte
                ' order mark only after a read, and any invalid byte anywhere in the file throws
                ' here.
                LECTOR.ReadToEnd()
                Return LECTOR.CurrentEncoding
            Catch ex As System.Text.DecoderFallbackException
                ' Only a decoding failure is caught; a missing or locked file still throws to the
                ' caller.
                Return System.Text.Encoding.GetEncoding(28591)
            End Try
        End Using
    End Function

    ''' <summary>
    ''' Adds the icon link to every page under RAIZ, or to RUTA_HTML alone, placing it on its own
    ''' line before the closing head tag.
    ''' </summary>
    Public Sub AGREGAR_ICONO_PAGINA_WEB_NAVEGADOR(ByRef RAIZ As String, ByRef RUTA_ICONO As String, ByRef TODOS_LOS_ARCHIVOS_HTML As Boolean, ByRef RUTA_HTML As String)
        If TODOS_LOS_ARCHIVOS_HTML Then
            ' GetFiles returns the full list of the tree first. Each page is then read, changed
            ' and written before the next one.
            For Each ITEM As String In My.Computer.FileSystem.GetFiles(RAIZ, FileIO.SearchOption.SearchAllSubDirectories)
                ' The path is lowercased, so ".HTML" matches. Any path containing ".html" also
                ' contains ".htm", which is why the second test must stay an ElseIf after this
                ' one: a page is handled only once.
                If ITEM.ToLower.Contains(".html") Then
                    ' The encoding is found once per page and reused for the write, so non-ASCII
                    ' characters go back to disk in the same form they were read.
                    Dim CODIFICACION As System.Text.Encoding = CODIFICACION_DEL_ARCHIVO(ITEM)
                    Dim ARCHIVO As String = My.Computer.FileSystem.ReadAllText(ITEM, CODIFICACION)
                    Dim I As Integer = ARCHIVO.IndexOf("</head>", StringComparison.CurrentCultureIgnoreCase)
                    ' Case is ignored, so "</HEAD>" is found too. I = -1 (no tag) or 0 leaves the
                    ' page unwritten.
                    If I > 0 Then
                        ' The line break goes in first and the link before it, giving link, line
                        ' break, closing tag in its original case, the text the remover searches
                        ' for. J equals I, since no closing tag comes earlier.
                        ARCHIVO = ARCHIVO.Insert(I, vbNewLine)
                        Dim J As Integer = ARCHIVO.IndexOf(vbNewLine & "</head>", StringComparison.CurrentCultureIgnoreCase)
                        ' An icon path starting with "http" is written verbatim, and every
                        ' other value is treated as a local file path.
                        If RUTA_ICONO.StartsWith("http") Then
                            ARCHIVO = ARCHIVO.Insert(J, "<link href=" & Chr(34) & RUTA_ICONO & Chr(34) & " rel=" & Chr(34) & "shortcut icon" & Chr(34) & ">")
                            My.Computer.FileSystem.WriteAllText(ITEM, ARCHIVO, False, CODIFICACION)
                        Else
                            ' CARPETA_COMUN is the deepest folder the page and icon share, e.g.
                            ' "C:\web" for "C:\web\sub\page.html" and "C:\web\img\icon.ico".
                            Dim CARPETA_COMUN As String = COMPARAR_RUTAS(ITEM, RUTA_ICONO)
                            ' The message box is modal and only informs. Once it is closed, the
                            ' link is still built and written.
                            If Not CARPETA_COMUN.Contains(RAIZ) Then
                                MsgBox("Aviso: el archivo " & ITEM & " no está ubicado en la carpeta raíz especificada. No funcionará cuando se publique la página web o se mueva a otro sitio.")
                            End If
                            Dim NIVEL_DE_SUBCARPETAS As Integer = 0
                            ' The page's folder depth minus the shared folder's depth gives the
                            ' number of "../" steps. "C:\web\sub\page.html" splits into 4 parts,
                            ' so 3 folders, against 2 for "C:\web": 1 step. For a page directly in
                            ' the shared folder, 2 < 2 fails and no step is added.
                            If CARPETA_COMUN.Split(IO.Path.DirectorySeparatorChar).Length < (ITEM.Split(IO.Path.DirectorySeparatorChar).Length - 1) Then
                                NIVEL_DE_SUBCARPETAS = ITEM.Split(IO.Path.DirectorySeparatorChar).Length - 1 - CARPETA_COMUN.Split(IO.Path.DirectorySeparatorChar).Length
                            End If
                            Dim RUTA_AUX As String = ""
                            If NIVEL_DE_SUBCARPETAS > 0 Then
                                For J1 = 1 To NIVEL_DE_SUBCARPETAS
                                    RUTA_AUX &= "../"
                                Next
                            End If
                            ' Stripping the shared folder and its separator leaves the icon's path
                            ' below it, and backslashes become URL slashes. "C:\web\img\icon.ico"
                            ' gives "img/icon.ico", so the href is "../img/icon.ico".
                            RUTA_AUX &= RUTA_ICONO.Replace(CARPETA_COMUN & IO.Path.DirectorySeparatorChar, "").Replace("\", "/")
                            ARCHIVO = ARCHIVO.Insert(J, "<link href=" & Chr(34) & RUTA_AUX & Chr(34) & " rel=" & Chr(34) & "shortcut icon" & Chr(34) & ">")
                            My.Computer.FileSystem.WriteAllText(ITEM, ARCHIVO, False, CODIFICACION)
                        End If
                    End If
                ElseIf ITEM.ToLower.Contains(".htm") Then
                    ' ".htm" pages go through the same steps as the block above.
                    Dim CODIFICACION As System.Text.Encoding = CODIFICACION_DEL_ARCHIVO(ITEM)
                    Dim ARCHIVO As String = My.Computer.FileSystem.ReadAllText(ITEM, CODIFICACION)
                    Dim I As Integer = ARCHIVO.IndexOf("</head>", StringComparison.CurrentCultureIgnoreCase)
                    If I > 0 Then
                        ARCHIVO = ARCHIVO.Insert(I, vbNewLine)
                        Dim J As Integer = ARCHIVO.IndexOf(vbNewLine & "</head>", StringComparison.CurrentCultureIgnoreCase)
                        If RUTA_ICONO.StartsWith("http") Then
                            ARCHIVO = ARCHIVO.Insert(J, "<link href=" & Chr(34) & RUTA_ICONO & Chr(34) & " rel=" & Chr(34) & "shortcut icon" & Chr(34) & ">")
                            My.Computer.FileSystem.WriteAllText(ITEM, ARCHIVO, False, CODIFICACION)
                        Else
                            Dim CARPETA_COMUN As String = COMPARAR_RUTAS(ITEM, RUTA_ICONO)
                            If Not CARPETA_COMUN.Contains(RAIZ) Then
                                MsgBox("Aviso: el archivo " & ITEM & " no está ubicado en la carpeta raíz especificada. No funcionará cuando se publique la página web o se mueva a otro sitio.")
                            End If
                            Dim NIVEL_DE_SUBCARPETAS As Integer = 0
                            If CARPETA_COMUN.Split(IO.Path.DirectorySeparatorChar).Length < (ITEM.Split(IO.Path.DirectorySeparatorChar).Length - 1) Then
                                NIVEL_DE_SUBCARPETAS = ITEM.Split(IO.Path.DirectorySeparatorChar).Length - 1 - CARPETA_COMUN.Split(IO.Path.DirectorySeparatorChar).Length
                            End If
                            Dim RUTA_AUX As String = ""
                            If NIVEL_DE_SUBCARPETAS > 0 Then
                                For J1 = 1 To NIVEL_DE_SUBCARPETAS
                                    RUTA_AUX &= "../"
                                Next
                            End If
                            RUTA_AUX &= RUTA_ICONO.Replace(CARPETA_COMUN & IO.Path.DirectorySeparatorChar, "").Replace("\", "/")
                            ARCHIVO = ARCHIVO.Insert(J, "<link href=" & Chr(34) & RUTA_AUX & Chr(34) & " rel=" & Chr(34) & "shortcut icon" & Chr(34) & ">")
                            My.Computer.FileSystem.WriteAllText(ITEM, ARCHIVO, False, CODIFICACION)
                        End If
                    End If
                End If
            Next
        Else
            ' Single-page mode runs the same steps on RUTA_HTML; here RAIZ is used only for the
            ' warning.
            Dim CODIFICACION As System.Text.Encoding = CODIFICACION_DEL_ARCHIVO(RUTA_HTML)
            Dim ARCHIVO As String = My.Computer.FileSystem.ReadAllText(RUTA_HTML, CODIFICACION)
            Dim I As Integer = ARCHIVO.IndexOf("</head>", StringComparison.CurrentCultureIgnoreCase)
            If I > 0 Then
                ARCHIVO = ARCHIVO.Insert(I, vbNewLine)
                Dim J As Integer = ARCHIVO.IndexOf(vbNewLine & "</head>", StringComparison.CurrentCultureIgnoreCase)
                If RUTA_ICONO.StartsWith("http") Then
                    ARCHIVO = ARCHIVO.Insert(J, "<link href=" & Chr(34) & RUTA_ICONO & Chr(34) & " rel=" & Chr(34) & "shortcut icon" & Chr(34) & ">")
                    My.Computer.FileSystem.WriteAllText(RUTA_HTML, ARCHIVO, False, CODIFICACION)
                Else
                    Dim CARPETA_COMUN As String = COMPARAR_RUTAS(RUTA_HTML, RUTA_ICONO)
                    If Not CARPETA_COMUN.Contains(RAIZ) Then
                        MsgBox("Aviso: el archivo " & RUTA_HTML & " no está ubicado en la carpeta raíz especificada. No funcionará cuando se publique la página web o se mueva a otro sitio.")
                    End If
                    Dim NIVEL_DE_SUBCARPETAS As Integer = 0
                    If CARPETA_COMUN.Split(IO.Path.DirectorySeparatorChar).Length < (RUTA_HTML.Split(IO.Path.DirectorySeparatorChar).Length - 1) Then
                        NIVEL_DE_SUBCARPETAS = RUTA_HTML.Split(IO.Path.DirectorySeparatorChar).Length - 1 - CARPETA_COMUN.Split(IO.Path.DirectorySeparatorChar).Length
                    End If
                    Dim RUTA_AUX As String = ""
                    If NIVEL_DE_SUBCARPETAS > 0 Then
                        For J1 = 1 To NIVEL_DE_SUBCARPETAS
                            RUTA_AUX &= "../"
                        Next
                    End If
                    RUTA_AUX &= RUTA_ICONO.Replace(CARPETA_COMUN & IO.Path.DirectorySeparatorChar, "").Replace("\", "/")
                    ARCHIVO = ARCHIVO.Insert(J, "<link href=" & Chr(34) & RUTA_AUX & Chr(34) & " rel=" & Chr(34) & "shortcut icon" & Chr(34) & ">")
                    My.Computer.FileSystem.WriteAllText(RUTA_HTML, ARCHIVO, False, CODIFICACION)
                End If
            End If
        End If
    End Sub

    ''' <summary>
    ''' Removes the link the add step inserted by building the same href per page and replacing
    ''' link, line break and closing tag with the tag alone. RUTA_ICONO must be the value used when
    ''' adding, and the page must not have moved, or nothing matches. Every page visited is written
    ''' back, changed or not.
    ''' </summary>
    Public Sub ELIMINAR_ICONO_PAGINA_WEB_NAVEGADOR(ByRef RAIZ As String, ByRef RUTA_ICONO As String, ByRef TODOS_LOS_ARCHIVOS_HTML As Boolean, ByRef RUTA_HTML As String)
        If TODOS_LOS_ARCHIVOS_HTML Then
            For Each ITEM As String In My.Computer.FileSystem.GetFiles(RAIZ, FileIO.SearchOption.SearchAllSubDirectories)
                If ITEM.ToLower.Contains(".html") Then
                    Dim CODIFICACION As System.Text.Encoding = CODIFICACION_DEL_ARCHIVO(ITEM)
                    Dim ARCHIVO As String = My.Computer.FileSystem.ReadAllText(ITEM, CODIFICACION)
                    ' No closing-tag check is needed here, because Replace with no match leaves
                    ' the text as it is.
                    If RUTA_ICONO.StartsWith("http") Then
                        ' Only the all-lower and all-upper forms of the closing tag are matched,
                        ' with one Replace each.
                        ARCHIVO = ARCHIVO.Replace("<link href=" & Chr(34) & RUTA_ICONO & Chr(34) & " rel=" & Chr(34) & "shortcut icon" & Chr(34) & ">" & vbNewLine & "</head>", "</head>")
                        ARCHIVO = ARCHIVO.Replace("<link href=" & Chr(34) & RUTA_ICONO & Chr(34) & " rel=" & Chr(34) & "shortcut icon" & Chr(34) & ">" & vbNewLine & "</HEAD>", "</HEAD>")
                        My.Computer.FileSystem.WriteAllText(ITEM, ARCHIVO, False, CODIFICACION)
                    Else
                        ' The shared-folder and depth rules are the same as when adding, so the
                        ' rebuilt href equals the inserted one. The root warning also appears
                        ' during removal.
                        Dim CARPETA_COMUN As String = COMPARAR_RUTAS(ITEM, RUTA_ICONO)
                        If Not CARPETA_COMUN.Contains(RAIZ) Then
                            MsgBox("Aviso: el archivo " & ITEM & " no está ubicado en la carpeta raíz especificada. No funcionará cuando se publique la página web o se mueva a otro sitio.")
                        End If
                        Dim NIVEL_DE_SUBCARPETAS As Integer = 0
                        If CARPETA_COMUN.Split(IO.Path.DirectorySeparatorChar).Length < (ITEM.Split(IO.Path.DirectorySeparatorChar).Length - 1) Then
                            NIVEL_DE_SUBCARPETAS = ITEM.Split(IO.Path.DirectorySeparatorChar).Length - 1 - CARPETA_COMUN.Split(IO.Path.DirectorySeparatorChar).Length
                        End If
                        Dim RUTA_AUX As String = ""
                        If NIVEL_DE_SUBCARPETAS > 0 Then
                            For J1 = 1 To NIVEL_DE_SUBCARPETAS
                                RUTA_AUX &= "../"
                            Next
                        End If
                        RUTA_AUX &= RUTA_ICONO.Replace(CARPETA_COMUN & IO.Path.DirectorySeparatorChar, "").Replace("\", "/")
                        ARCHIVO = ARCHIVO.Replace("<link href=" & Chr(34) & RUTA_AUX & Chr(34) & " rel=" & Chr(34) & "shortcut icon" & Chr(34) & ">" & vbNewLine & "</head>", "</head>")
                        ARCHIVO = ARCHIVO.Replace("<link href=" & Chr(34) & RUTA_AUX & Chr(34) & " rel=" & Chr(34) & "shortcut icon" & Chr(34) & ">" & vbNewLine & "</HEAD>", "</HEAD>")
                        My.Computer.FileSystem.WriteAllText(ITEM, ARCHIVO, False, CODIFICACION)
                    End If
                ElseIf ITEM.ToLower.Contains(".htm") Then
                    Dim CODIFICACION As System.Text.Encoding = CODIFICACION_DEL_ARCHIVO(ITEM)
                    Dim ARCHIVO As String = My.Computer.FileSystem.ReadAllText(ITEM, CODIFICACION)
                    If RUTA_ICONO.StartsWith("http") Then
                        ARCHIVO = ARCHIVO.Replace("<link href=" & Chr(34) & RUTA_ICONO & Chr(34) & " rel=" & Chr(34) & "shortcut icon" & Chr(34) & ">" & vbNewLine & "</head>", "</head>")
                        ARCHIVO = ARCHIVO.Replace("<link href=" & Chr(34) & RUTA_ICONO & Chr(34) & " rel=" & Chr(34) & "shortcut icon" & Chr(34) & ">" & vbNewLine & "</HEAD>", "</HEAD>")
                        My.Computer.FileSystem.WriteAllText(ITEM, ARCHIVO, False, CODIFICACION)
                    Else
                        Dim CARPETA_COMUN As String = COMPARAR_RUTAS(ITEM, RUTA_ICONO)
                        If Not CARPETA_COMUN.Contains(RAIZ) Then
                            MsgBox("Aviso: el archivo " & ITEM & " no está ubicado en la carpeta raíz especificada. No funcionará cuando se publique la página web o se mueva a otro sitio.")
                        End If
                        Dim NIVEL_DE_SUBCARPETAS As Integer = 0
                        If CARPETA_COMUN.Split(IO.Path.DirectorySeparatorChar).Length < (ITEM.Split(IO.Path.DirectorySeparatorChar).Length - 1) Then
                            NIVEL_DE_SUBCARPETAS = ITEM.Split(IO.Path.DirectorySeparatorChar).Length - 1 - CARPETA_COMUN.Split(IO.Path.DirectorySeparatorChar).Length
                        End If
                        Dim RUTA_AUX As String = ""
                        If NIVEL_DE_SUBCARPETAS > 0 Then
                            For J1 = 1 To NIVEL_DE_SUBCARPETAS
                                RUTA_AUX &= "../"
                            Next
                        End If
                        RUTA_AUX &= RUTA_ICONO.Replace(CARPETA_COMUN & IO.Path.DirectorySeparatorChar, "").Replace("\", "/")
                        ARCHIVO = ARCHIVO.Replace("<link href=" & Chr(34) & RUTA_AUX & Chr(34) & " rel=" & Chr(34) & "shortcut icon" & Chr(34) & ">" & vbNewLine & "</head>", "</head>")
                        ARCHIVO = ARCHIVO.Replace("<link href=" & Chr(34) & RUTA_AUX & Chr(34) & " rel=" & Chr(34) & "shortcut icon" & Chr(34) & ">" & vbNewLine & "</HEAD>", "</HEAD>")
                        My.Computer.FileSystem.WriteAllText(ITEM, ARCHIVO, False, CODIFICACION)
                    End If
                End If
            Next
        Else
            ' Single-page mode runs the same removal on RUTA_HTML.
            Dim CODIFICACION As System.Text.Encoding = CODIFICACION_DEL_ARCHIVO(RUTA_HTML)
            Dim ARCHIVO As String = My.Computer.FileSystem.ReadAllText(RUTA_HTML, CODIFICACION)
            If RUTA_ICONO.StartsWith("http") Then
                ARCHIVO = ARCHIVO.Replace("<link href=" & Chr(34) & RUTA_ICONO & Chr(34) & " rel=" & Chr(34) & "shortcut icon" & Chr(34) & ">" & vbNewLine & "</head>", "</head>")
                ARCHIVO = ARCHIVO.Replace("<link href=" & Chr(34) & RUTA_ICONO & Chr(34) & " rel=" & Chr(34) & "shortcut icon" & Chr(34) & ">" & vbNewLine & "</HEAD>", "</HEAD>")
                My.Computer.FileSystem.WriteAllText(RUTA_HTML, ARCHIVO, False, CODIFICACION)
            Else
                Dim CARPETA_COMUN As String = COMPARAR_RUTAS(RUTA_HTML, RUTA_ICONO)
                If Not CARPETA_COMUN.Contains(RAIZ) Then
                    MsgBox("Aviso: el archivo " & RUTA_HTML & " no está ubicado en la carpeta raíz especificada. No funcionará cuando se" &
                           " publique la página web o se mueva a otro sitio.")
                End If
                Dim NIVEL_DE_SUBCARPETAS As Integer = 0
                If CARPETA_COMUN.Split(IO.Path.DirectorySeparatorChar).Length < (RUTA_HTML.Split(IO.Path.DirectorySeparatorChar).Length - 1) Then
                    NIVEL_DE_SUBCARPETAS = RUTA_HTML.Split(IO.Path.DirectorySeparatorChar).Length - 1 - CARPETA_COMUN.Split(IO.Path.DirectorySeparatorChar).Length
                End If
                Dim RUTA_AUX As String = ""
                If NIVEL_DE_SUBCARPETAS > 0 Then
                    For J1 = 1 To NIVEL_DE_SUBCARPETAS
                        RUTA_AUX &= "../"
                    Next
                End If
                RUTA_AUX &= RUTA_ICONO.Replace(CARPETA_COMUN & IO.Path.DirectorySeparatorChar, "").Replace("\", "/")
                ARCHIVO = ARCHIVO.Replace("<link href=" & Chr(34) & RUTA_AUX & Chr(34) & " rel=" & Chr(34) & "shortcut icon" & Chr(34) & ">" & vbNewLine & "</head>", "</head>")
                ARCHIVO = ARCHIVO.Replace("<link href=" & Chr(34) & RUTA_AUX & Chr(34) & " rel=" & Chr(34) & "shortcut icon" & Chr(34) & ">" & vbNewLine & "</HEAD>", "</HEAD>")
                My.Computer.FileSystem.WriteAllText(RUTA_HTML, ARCHIVO, False, CODIFICACION)
            End If
        End If
    End Sub

    ''' <summary>
    ''' Inserts target="_blank" into every opening tag that starts with "&lt;a href=", in each page
    ''' under RAIZ or in RUTA_HTML alone, so those links open in a new browser tab.
    ''' </summary>
    Public Sub APLICA_ABRIR_VINCULOS_NUEVA_PESTAÑA(ByRef RAIZ As String, ByRef TODOS_LOS_ARCHIVOS_HTML As Boolean, ByRef RUTA_HTML As String)
        If TODOS_LOS_ARCHIVOS_HTML Then
            For Each ITEM In My.Computer.FileSystem.GetFiles(RAIZ, FileIO.SearchOption.SearchAllSubDirectories)
                If ITEM.ToLower.Contains(".html") Then
                    Dim CODIFICACION As System.Text.Encoding = CODIFICACION_DEL_ARCHIVO(ITEM)
                    Dim ARCHIVO As String = My.Computer.FileSystem.ReadAllText(ITEM, CODIFICACION)
                    Dim J As Integer = ARCHIVO.IndexOf("<a href=", StringComparison.CurrentCultureIgnoreCase)
                    ' A page with no "<a href=", or with the first one at index 0, is left
                    ' unchanged and is not rewritten.
                    If J > 0 Then
                        ' K is the first ">" after the tag start, that is, the end of this opening
                        ' tag. The attribute goes right before it.
                        Dim K As Integer = ARCHIVO.IndexOf(">", J, StringComparison.CurrentCultureIgnoreCase)
                        ' Regex.Matches ignores case here, just as the IndexOf calls ignore
                        ' case. "<a href=" has no special characters, so it matches literally.
                        Dim L As Integer = System.Text.RegularExpressions.Regex.Matches(ARCHIVO, "<a href=", System.Text.RegularExpressions.RegexOptions.IgnoreCase).Count
                        ' Runs once per "<a href=" counted before any change. With two links, pass
                        ' 1 inserts before the first tag's ">". The search then restarts at K,
                        ' which now points at the inserted text past the first tag, so it finds
                        ' the second.
                        For I1 = 1 To L
                            ARCHIVO = ARCHIVO.Insert(K, " target=" & Chr(34) & "_blank" & Chr(34))
                            ' The file is rewritten on every pass. After the last pass it holds
                            ' all L insertions.
                            My.Computer.FileSystem.WriteAllText(ITEM, ARCHIVO, False, CODIFICACION)
                            ' The search is skipped after the last link, where IndexOf would give
                            ' -1 and the next IndexOf from -1 would throw.
                            If I1 <> L Then
                                J = ARCHIVO.IndexOf("<a href=", K, StringComparison.CurrentCultureIgnoreCase)
                                K = ARCHIVO.IndexOf(">", J, StringComparison.CurrentCultureIgnoreCase)
                            End If
                        Next
                    End If
                ElseIf ITEM.ToLower.Contains(".htm") Then
                    Dim CODIFICACION As System.Text.Encoding = CODIFICACION_DEL_ARCHIVO(ITEM)
                    Dim ARCHIVO As String = My.Computer.FileSystem.ReadAllText(ITEM, CODIFICACION)
                    Dim J As Integer = ARCHIVO.IndexOf("<a href=", StringComparison.CurrentCultureIgnoreCase)
                    If J > 0 Then
                        Dim K As Integer = ARCHIVO.IndexOf(">", J, StringComparison.CurrentCultureIgnoreCase)
                        Dim L As Integer = System.Text.RegularExpressions.Regex.Matches(ARCHIVO, "<a href=", System.Text.RegularExpressions.RegexOptions.IgnoreCase).Count
                        For I1 = 1 To L
                            ARCHIVO = ARCHIVO.Insert(K, " target=" & Chr(34) & "_blank" & Chr(34))
                            My.Computer.FileSystem.WriteAllText(ITEM, ARCHIVO, False, CODIFICACION)
                            If I1 <> L Then
                                J = ARCHIVO.IndexOf("<a href=", K, StringComparison.CurrentCultureIgnoreCase)
                                K = ARCHIVO.IndexOf(">", J, StringComparison.CurrentCultureIgnoreCase)
                            End If
                        Next
                    End If
                End If
            Next
        Else
            Dim CODIFICACION As System.Text.Encoding = CODIFICACION_DEL_ARCHIVO(RUTA_HTML)
            Dim ARCHIVO As String = My.Computer.FileSystem.ReadAllText(RUTA_HTML, CODIFICACION)
            Dim J As Integer = ARCHIVO.IndexOf("<a href=", StringComparison.CurrentCultureIgnoreCase)
            If J > 0 Then
                Dim K As Integer = ARCHIVO.IndexOf(">", J, StringComparison.CurrentCultureIgnoreCase)
                Dim L As Integer = System.Text.RegularExpressions.Regex.Matches(ARCHIVO, "<a href=", System.Text.RegularExpressions.RegexOptions.IgnoreCase).Count
                For I1 = 1 To L
                    ARCHIVO = ARCHIVO.Insert(K, " target=" & Chr(34) & "_blank" & Chr(34))
                    My.Computer.FileSystem.WriteAllText(RUTA_HTML, ARCHIVO, False, CODIFICACION)
                    If I1 <> L Then
                        J = ARCHIVO.IndexOf("<a href=", K, StringComparison.CurrentCultureIgnoreCase)
                        K = ARCHIVO.IndexOf(">", J, StringComparison.CurrentCultureIgnoreCase)
                    End If
                Next
            End If
        End If
    End Sub

    ''' <summary>
    ''' Deletes every exact " target="_blank"" (leading space, double quotes, lower case) from each
    ''' page, including any that were there before APLICA_ABRIR_VINCULOS_NUEVA_PESTAÑA ran. Each
    ''' visited page is rewritten even when nothing was removed.
    ''' </summary>
    Public Sub QUITA_ABRIR_VINCULOS_NUEVA_PESTAÑA(ByRef RAIZ As String, ByRef TODOS_LOS_ARCHIVOS_HTML As Boolean, ByRef RUTA_HTML As String)
        If TODOS_LOS_ARCHIVOS_HTML Then
            For Each ITEM In My.Computer.FileSystem.GetFiles(RAIZ, FileIO.SearchOption.SearchAllSubDirectories)
                If ITEM.ToLower.Contains(".html") Then
                    Dim CODIFICACION As System.Text.Encoding = CODIFICACION_DEL_ARCHIVO(ITEM)
                    Dim ARCHIVO As String = My.Computer.FileSystem.ReadAllText(ITEM, CODIFICACION)
                    ' Replace works on the whole text in one step, so no position tracking is
                    ' needed as in the insert method.
                    ARCHIVO = ARCHIVO.Replace(" target=" & Chr(34) & "_blank" & Chr(34), "")
                    My.Computer.FileSystem.WriteAllText(ITEM, ARCHIVO, False, CODIFICACION)
                ElseIf ITEM.ToLower.Contains(".htm") Then
                    Dim CODIFICACION As System.Text.Encoding = CODIFICACION_DEL_ARCHIVO(ITEM)
                    Dim ARCHIVO As String = My.Computer.FileSystem.ReadAllText(ITEM, CODIFICACION)
                    ARCHIVO = ARCHIVO.Replace(" target=" & Chr(34) & "_blank" & Chr(34), "")
                    My.Computer.FileSystem.WriteAllText(ITEM, ARCHIVO, False, CODIFICACION)
                End If
            Next
        Else
            ' Single-page mode does the same removal on RUTA_HTML; RAIZ is not used.
            Dim CODIFICACION As System.Text.Encoding = CODIFICACION_DEL_ARCHIVO(RUTA_HTML)
            Dim ARCHIVO As String = My.Computer.FileSystem.ReadAllText(RUTA_HTML, CODIFICACION)
            ARCHIVO = ARCHIVO.Replace(" target=" & Chr(34) & "_blank" & Chr(34), "")
            My.Computer.FileSystem.WriteAllText(RUTA_HTML, ARCHIVO, False, CODIFICACION)
        End If
    End Sub

End Module
