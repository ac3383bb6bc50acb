''' <summary>
''' Inserts a browser tab icon link into web pages and removes it again, for every file under a root
''' folder whose path contains ".html" or ".htm". Both methods build the same href for each page. A
''' value starting with "http" is used as given; a local path is taken relative to the root, with
''' "/" separators and one "../" for each folder level the page sits below the root. Adding puts the
''' link and a line break just before the first "&lt;/head&gt;". Removing deletes exactly that link
''' and line break, so it needs the same root and icon path.
''' </summary>
Module PARCHES_viejo

    Private Sub AGREGAR_ICONO_PAGINA_WEB_NAVEGADOR(ByRef RAIZ As String, ByRef RUTA_ICONO As String, ByRef TODOS_LOS_ARCHIVOS_HTML As Boolean, ByRef RUTA_HTML As String)
        ' Every file under RAIZ, at any depth, is visited from the list GetFiles returns. Each
        ' matching page is read, changed and written back before the next one is read.
        If TODOS_LOS_ARCHIVOS_HTML Then
            For Each ITEM As String In My.Computer.FileSystem.GetFiles(RAIZ, FileIO.SearchOption.SearchAllSubDirectories)
                ' The test is on the whole path and is case-sensitive, so a name ending in ".HTML"
                ' does not pass it.
                If ITEM.Contains(".html") Then
                    Dim ARCHIVO As String = My.Computer.FileSystem.ReadAllText(ITEM)
                    Dim I As Integer = ARCHIVO.IndexOf("</head>")
                    ' IndexOf gives -1 when there is no "</head>" and 0 when it is the very first
                    ' character, and both leave the page unwritten.
                    If I > 0 Then
                        ' The line break goes in first and the link is then put before it, leaving
                        ' link, line break, "</head>", which is the exact text
                        ' ELIMINAR_ICONO_PAGINA_WEB_NAVEGADOR searches for.
                        ARCHIVO = ARCHIVO.Insert(I, vbNewLine)
                        ' J equals I. No "</head>" comes before I, so the first line break
                        ' followed by "</head>" is the one just inserted.
                        Dim J As Integer = ARCHIVO.IndexOf(vbNewLine & "</head>")
                        ' A value starting with "http" is taken as a web address and written as it
                        ' is; the other two branches treat it as a file path under RAIZ.
                        If RUTA_ICONO.StartsWith("http") Then
                            ARCHIVO = ARCHIVO.Insert(J, "<link href=" & Chr(34) & RUTA_ICONO & Chr(34) & " rel=" & Chr(34) & "shortcut icon" & Chr(34) & ">")
                            My.Computer.FileSystem.WriteAllText(ITEM, ARCHIVO, False)
                        ElseIf ITEM.Split("\").Count - 1 > RAIZ.Split("\").Count Then
                            ' This branch runs when the page is in a subfolder of RAIZ. Example:
                            ' RAIZ "C:\web" has 2 segments and "C:\web\sub\page.html" has 4, and 4
                            ' - 1 > 2. It assumes RUTA_ICONO starts with RAIZ, and the leading "\"
                            ' after RAIZ is dropped.
                            Dim RUTA_AUX As String = RUTA_ICONO.Substring(RAIZ.Length + 1).Replace("\", "/")
                            ' Adds one "../" per pass. For RAIZ "C:\web" and
                            ' "C:\web\sub\page.html", the rest "\sub\page.html" splits into 3
                            ' parts, one more than its folders, so the loop runs once.
                            For I1 = 0 To ITEM.Substring(RAIZ.Length).Split("\").Count - 1 - 2
                                RUTA_AUX = "../" & RUTA_AUX
                            Next
                            ARCHIVO = ARCHIVO.Insert(J, "<link href=" & Chr(34) & RUTA_AUX & Chr(34) & " rel=" & Chr(34) & "shortcut icon" & Chr(34) & ">")
                            My.Computer.FileSystem.WriteAllText(ITEM, ARCHIVO, False)
                        Else
                            Dim RUTA_AUX As String = ""
                            ' For a page directly in RAIZ, everything up to the end of RAIZ is cut
                            ' and the rest keeps its leading separator. RAIZ "C:\web" and icon
                            ' "C:\web\img\i.ico" give "\img\i.ico", written as "/img/i.ico".
                            Dim I2 As Integer = RUTA_ICONO.IndexOf(RAIZ) + RAIZ.Length
                            RUTA_AUX = RUTA_ICONO.Remove(0, I2).Replace("\", "/")
                            ARCHIVO = ARCHIVO.Insert(J, "<link href=" & Chr(34) & RUTA_AUX & Chr(34) & " rel=" & Chr(34) & "shortcut icon" & Chr(34) & ">")
                            My.Computer.FileSystem.WriteAllText(ITEM, ARCHIVO, False)
                        End If
                    End If
                End If
                ' The same three href cases as in the block above, for paths containing ".htm".
                If ITEM.Contains(".htm") Then
                    Dim ARCHIVO As String = My.Computer.FileSystem.ReadAllText(ITEM)
                    Dim I As Integer = ARCHIVO.IndexOf("</head>")
                    If I > 0 Then
                        ARCHIVO = ARCHIVO.Insert(I, vbNewLine)
                        Dim J As Integer = ARCHIVO.IndexOf(vbNewLine & "</head>")
                        If RUTA_ICONO.StartsWith("http") Then
                            ARCHIVO = ARCHIVO.Insert(J, "<link href=" & Chr(34) & RUTA_ICONO & Chr(34) & " rel=" & Chr(34) & "shortcut icon" & Chr(34) & ">")
                            My.Computer.FileSystem.WriteAllText(ITEM, ARCHIVO, False)
                        ElseIf ITEM.Split("\").Count - 1 > RAIZ.Split("\").Count Then
                            Dim RUTA_AUX As String = RUTA_ICONO.Substring(RAIZ.Length + 1).Replace("\", "/")
                            For I1 = 0 To ITEM.Substring(RAIZ.Length).Split("\").Count - 1 - 2
                                RUTA_AUX = "../" & RUTA_AUX
                            Next
                            ARCHIVO = ARCHIVO.Insert(J, "<link href=" & Chr(34) & RUTA_AUX & Chr(34) & " rel=" & Chr(34) & "shortcut icon" & Chr(34) & ">")
                            My.Computer.FileSystem.WriteAllText(ITEM, ARCHIVO, False)
                        Else
                            Dim RUTA_AUX As String = ""
                            Dim I2 As Integer = RUTA_ICONO.IndexOf(RAIZ) + RAIZ.Length
                            RUTA_AUX = RUTA_ICONO.Remove(0, I2).Replace("\", "/")
                            ARCHIVO = ARCHIVO.Insert(J, "<link href=" & Chr(34) & RUTA_AUX & Chr(34) & " rel=" & Chr(34) & "shortcut icon" & Chr(34) & ">")
                            My.Computer.FileSystem.WriteAllText(ITEM, ARCHIVO, False)
                        End If
                    End If
                End If
            Next
        Else

        End If
    End Sub

    ''' <summary>
    ''' Undoes the insertion by rebuilding the href from the same arguments and replacing link, line
    ''' break and "&lt;/head&gt;" with "&lt;/head&gt;" alone. With different arguments nothing
    ''' matches, and the page is written back unchanged.
    ''' </summary>
    Private Sub ELIMINAR_ICONO_PAGINA_WEB_NAVEGADOR(ByRef RAIZ As String, ByRef RUTA_ICONO As String, ByRef TODOS_LOS_ARCHIVOS_HTML As Boolean, ByRef RUTA_HTML As String)
        If TODOS_LOS_ARCHIVOS_HTML Then
            For Each ITEM As String In My.Computer.FileSystem.GetFiles(RAIZ, FileIO.SearchOption.SearchAllSubDirectories)
                If ITEM.Contains(".html") Then
                    Dim ARCHIVO As String = My.Computer.FileSystem.ReadAllText(ITEM)
                    ' No line break is inserted here. The check only skips pages with no "</head>"
                    ' or with it at the first character.
                    If ARCHIVO.IndexOf("</head>") > 0 Then
                        If RUTA_ICONO.StartsWith("http") Then
                            ' Replace deletes each copy of the search text and keeps the closing
                            ' tag.
                            ARCHIVO = ARCHIVO.Replace("<link href=" & Chr(34) & RUTA_ICONO & Chr(34) & " rel=" & Chr(34) & "shortcut icon" & Chr(34) & ">" & vbNewLine & "</head>", "</head>")
                            My.Computer.FileSystem.WriteAllText(ITEM, ARCHIVO, False)
                        ElseIf ITEM.Split("\").Count - 1 > RAIZ.Split("\").Count Then
                            ' The "../" count and the path below RAIZ are built just as when
                            ' adding, so the search text equals the link inserted for a page at
                            ' this depth.
                            Dim RUTA_AUX As String = RUTA_ICONO.Substring(RAIZ.Length + 1).Replace("\", "/")
                            For I1 = 0 To ITEM.Substring(RAIZ.Length).Split("\").Count - 1 - 2
                                RUTA_AUX = "../" & RUTA_AUX
                            Next
                            ARCHIVO = ARCHIVO.Replace("<link href=" & Chr(34) & RUTA_AUX & Chr(34) & " rel=" & Chr(34) & "shortcut icon" & Chr(34) & ">" & vbNewLine & "</head>", "</head>")
                            My.Computer.FileSystem.WriteAllText(ITEM, ARCHIVO, False)
                        Else
                            Dim RUTA_AUX As String = ""
                            ' For a page directly in RAIZ, the href keeps its leading "/", as the
                            ' add step wrote it.
                            Dim I2 As Integer = RUTA_ICONO.IndexOf(RAIZ) + RAIZ.Length
                            RUTA_AUX = RUTA_ICONO.Remove(0, I2).Replace("\", "/")
                            ARCHIVO = ARCHIVO.Replace("<link href=" & Chr(34) & RUTA_AUX & Chr(34) & " rel=" & Chr(34) & "shortcut icon" & Chr(34) & ">" & vbNewLine & "</head>", "</head>")
                            My.Computer.FileSystem.WriteAllText(ITEM, ARCHIVO, False)
                        End If
                    End If
                End If

                If ITEM.Contains(".htm") Then
                    Dim ARCHIVO As String = My.Computer.FileSystem.ReadAllText(ITEM)
                    ' ".htm" paths are searched with the same three hrefs as above.
                    If ARCHIVO.IndexOf("</head>") > 0 Then
                        If RUTA_ICONO.StartsWith("http") Then
                            ARCHIVO = ARCHIVO.Replace("<link href=" & Chr(34) & RUTA_ICONO & Chr(34) & " rel=" & Chr(34) & "shortcut icon" & Chr(34) & ">" & vbNewLine & "</head>", "</head>")
                            My.Computer.FileSystem.WriteAllText(ITEM, ARCHIVO, False)
                        ElseIf ITEM.Split("\").Count - 1 > RAIZ.Split("\").Count Then
                            Dim RUTA_AUX As String = RUTA_ICONO.Substring(RAIZ.Length + 1).Replace("\", "/")
                            For I1 = 0 To ITEM.Substring(RAIZ.Length).Split("\").Count - 1 - 2
                                RUTA_AUX = "../" & RUTA_AUX
                            Next
                            ARCHIVO = ARCHIVO.Replace("<link href=" & Chr(34) & RUTA_AUX & Chr(34) & " rel=" & Chr(34) & "shortcut icon" & Chr(34) & ">" & vbNewLine & "</head>", "</head>")
                            My.Computer.FileSystem.WriteAllText(ITEM, ARCHIVO, False)
                        Else
                            Dim RUTA_AUX As String = ""
                            Dim I2 As Integer = RUTA_ICONO.IndexOf(RAIZ) + RAIZ.Length
                            RUTA_AUX = RUTA_ICONO.Remove(0, I2).Replace("\", "/")
                            ARCHIVO = ARCHIVO.Replace("<link href=" & Chr(34) & RUTA_AUX & Chr(34) & " rel=" & Chr(34) & "shortcut icon" & Chr(34) & ">" & vbNewLine & "</head>", "</head>")
                            My.Computer.FileSystem.WriteAllText(ITEM, ARCHIVO, False)
                        End If
                    End If
                End If
            Next
        Else

        End If
    End Sub

End Module
