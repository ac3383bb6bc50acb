Imports System.Threading


Public Class INICIO

    ''' <summary>
    ''' Holds the background thread that Load starts to run comprueba_actualizaciones.
    ''' </summary>
    Private _thread As Thread
    ''' <summary>
    ''' Written by the background thread and polled by tmrActualizaciones. It starts as an empty
    ''' string so the timer's Contains calls work before the check finishes, and neither timer
    ''' branch fires until text arrives.
    ''' </summary>
    Private comprobacion_actualizaciones As String = ""
    ''' <summary>
    ''' Read once when the form is created. It serves as the update URL passed to the checker and as
    ''' the download source when the tray icon or its balloon is clicked.
    ''' </summary>
    Private url_actualizacion As String = System.Configuration.ConfigurationManager.AppSettings("url_actualizacion")

    ''' <summary>
    ''' Runs on the background thread. It hands the running version, the startup folder, the check
    ''' URL, the update URL and True to the update checker. The returned message goes into
    ''' comprobacion_actualizaciones, which only the timer reads.
    ''' </summary>
    Private Sub comprueba_actualizaciones()

        Dim actualizador As New UpdateApp.updates
        actualizador.url_instalador = System.Configuration.ConfigurationManager.AppSettings("url_instalador")
        comprobacion_actualizaciones = actualizador.comprobar_actualizaciones(My.Application.Info.Version.ToString, Application.StartupPath, System.Configuration.ConfigurationManager.AppSettings("url_comprobacion"), url_actualizacion, True)

    End Sub

    Private Sub INICIO_Load(sender As Object, e As EventArgs) Handles MyBase.Load


        'Creamos un hilo para comprobar las actualizaciones en segundo plano

        _thread = New Thread(AddressOf comprueba_actualizaciones)
        ' The form keeps loading while the check runs. Its result reaches the UI only through
        ' tmrActualizaciones.Tick, since the thread raises no event or callback.
        _thread.Start()

    End Sub

    ''' <summary>
    ''' Polls the shared result string on each tick. Once either phrase is found, the timer disables
    ''' itself, so the balloon appears at most once. While the string is empty or holds neither
    ''' phrase, polling continues indefinitely.
    ''' </summary>
    Private Sub tmrActualizaciones_Tick(sender As Object, e As EventArgs) Handles tmrActualizaciones.Tick


        ' The match is on the checker's message wording, so any change to that text would stop
        ' this branch from firing.
        If comprobacion_actualizaciones.Contains("Hay disponible una nueva versión de la aplicación") Then

            ' The tray icon becomes visible only here, so the two click handlers below can only
            ' run after an update has been reported.
            NotifyIcon1.Visible = True
            ' Uses the checker's full message as the balloon body and shows it for 10000 ms.
            NotifyIcon1.ShowBalloonTip(10000, "Actualización lista para instalar", comprobacion_actualizaciones, ToolTipIcon.Info)

            tmrActualizaciones.Enabled = False

        ElseIf comprobacion_actualizaciones.Contains("Error") Then

            ' An error result also ends polling, but nothing is shown to the user.
            tmrActualizaciones.Enabled = False

        End If

    End Sub

    ''' <summary>
    ''' Reuses update.zip from the startup folder if it exists, otherwise downloads it from
    ''' url_actualizacion. It then launches InstallUpdate.exe and closes this form.
    ''' NotifyIcon1_Click repeats the same steps, so edits here need copying there.
    ''' </summary>
    Private Sub NotifyIcon1_BalloonTipClicked(sender As Object, e As EventArgs) Handles NotifyIcon1.BalloonTipClicked


        Try

            ' Only the file's presence is checked, so an existing update.zip is used as is and is
            ' not downloaded again.
            If Not My.Computer.FileSystem.FileExists(Application.StartupPath + "\update.zip") Then

                My.Computer.Network.DownloadFile(url_actualizacion, Application.StartupPath + "\update.zip")

            End If

            ' The installer gets this executable's path with "\2" appended as its single argument.
            ' The form closes only if the launch did not throw.
            Process.Start(Application.StartupPath + "\InstallUpdate.exe", Application.ExecutablePath + "\2")

            Me.Close()

        Catch ex As Exception

            ' A failure in either the download or the launch lands here, and the form stays open.
            MsgBox("Error: " & ex.Message)

        End Try

    End Sub

    ''' <summary>
    ''' Same sequence as NotifyIcon1_BalloonTipClicked, for a direct click on the tray icon.
    ''' </summary>
    Private Sub NotifyIcon1_Click(sender As Object, e As EventArgs) Handles NotifyIcon1.Click


        Try

            If Not My.Computer.FileSystem.FileExists(Application.StartupPath + "\update.zip") Then

                My.Computer.Network.DownloadFile(url_actualizacion, Application.StartupPath + "\update.zip")

            End If

            Process.Start(Application.StartupPath + "\InstallUpdate.exe", Application.ExecutablePath + "\2")

            Me.Close()

        Catch ex As Exception

            MsgBox("Error: " & ex.Message)

        End Try

    End Sub

    ''' <summary>
    ''' Chooses the patch by the selected item's text, so list entries must match these Case strings
    ''' exactly. With no selection or an unmatched item, nothing runs and no "Hecho" appears. The
    ''' checkbox picks folder mode (the txtRuta folder, page path Nothing) or single-file mode (the
    ''' user picks one HTML page).
    ''' </summary>
    Private Sub btnAplicarParche_Click(sender As Object, e As EventArgs) Handles btnAplicarParche.Click

        Select Case listParches.SelectedItem

            Case "Añadir icono de página en el navegador web"

                If chkAplicaAtodosArchivos.Checked Then

                    Dim ruta_de_icono As String = Nothing

                    ' Yes asks for a URL, No opens the image picker, and Cancel aborts before any
                    ' patch runs. An empty InputBox answer, as returned when it is cancelled, is
                    ' passed on unchanged.
                    Select Case MsgBox("¿La ruta del icono está en Internet (Sí) o está en local (No)?", MsgBoxStyle.YesNoCancel, "Ruta del icono")
                        Case MsgBoxResult.Yes

                            ruta_de_icono = InputBox("Introduce la URL remota del icono a colocar", "URL del icono")

                        Case MsgBoxResult.No

                            ' Clearing FileName first means an empty name after ShowDialog can
                            ' only mean the user picked nothing.
                            OpenFileDialog1.FileName = ""
                            ' In folder mode, the picker opens in the folder being patched.
                            OpenFileDialog1.InitialDirectory = txtRuta.Text
                            OpenFileDialog1.Title = "Ruta del icono"
                            OpenFileDialog1.Filter = "Imágenes PNG (*.png*)|*.png*|Imágenes JPG (*.jpg*)|*.jpg*|Imágenes JPEG (*.jpeg*)|*.jpeg*|Imágenes GIF (*.gif*)|*.gif*"
                            OpenFileDialog1.ShowDialog()
                            If OpenFileDialog1.FileName = "" Then Exit Sub
                            ruta_de_icono = OpenFileDialog1.FileName

                        Case MsgBoxResult.Cancel
                            Exit Sub
                    End Select

                    ' Folder mode passes Nothing as the page path, with the checkbox value, here
                    ' always True.
                    PARCHES.AGREGAR_ICONO_PAGINA_WEB_NAVEGADOR(txtRuta.Text, ruta_de_icono, chkAplicaAtodosArchivos.Checked, Nothing)

                Else

                    Dim ruta_de_icono As String = Nothing

                    Select Case MsgBox("¿La ruta del icono está en Internet (Sí) o está en local (No)?", MsgBoxStyle.YesNoCancel, "Ruta del icono")
                        Case MsgBoxResult.Yes

                            ruta_de_icono = InputBox("Introduce la URL remota del icono a colocar", "URL del icono")

                        Case MsgBoxResult.No

                            OpenFileDialog1.FileName = ""
                            ' Single-file mode does not set InitialDirectory, so the picker keeps
                            ' whatever folder was set last.
                            OpenFileDialog1.Title = "Ruta del icono"
                            OpenFileDialog1.Filter = "Imágenes PNG (*.png*)|*.png*|Imágenes JPG (*.jpg*)|*.jpg*|Imágenes JPEG (*.jpeg*)|*.jpeg*|Imágenes GIF (*.gif*)|*.gif*"
                            OpenFileDialog1.ShowDialog()
                            If OpenFileDialog1.FileName = "" Then Exit Sub
                            ruta_de_icono = OpenFileDialog1.FileName

                        Case MsgBoxResult.Cancel
                            Exit Sub
                    End Select

                    ' A second pick on the same dialog, made after the icon is chosen. Title and
                    ' Filter are reset because the icon step changed them.
                    OpenFileDialog1.FileName = ""
                    OpenFileDialog1.Title = "Ruta del archivo HTML o HTM"
                    OpenFileDialog1.Filter = "Página web HTML (*.html*)|*.html*|Página web HTM (*.htm*)|*.htm*"
                    OpenFileDialog1.ShowDialog()
                    If OpenFileDialog1.FileName = "" Then Exit Sub
                    Dim ruta_pagina_web = OpenFileDialog1.FileName

                    ' txtRuta.Text is still passed here, even though the box is disabled in this
                    ' mode.
                    PARCHES.AGREGAR_ICONO_PAGINA_WEB_NAVEGADOR(txtRuta.Text, ruta_de_icono, chkAplicaAtodosArchivos.Checked, ruta_pagina_web)

                End If

                ' Shown once the call returns. Exceptions from PARCHES are not caught in this
                ' handler.
                MsgBox("Hecho")

            Case "Abrir todos los vínculos de una página en una pestaña nueva"

                ' This patch needs no icon, so folder mode goes straight to the call.
                If chkAplicaAtodosArchivos.Checked Then

                    PARCHES.APLICA_ABRIR_VINCULOS_NUEVA_PESTAÑA(txtRuta.Text, chkAplicaAtodosArchivos.Checked, Nothing)

                Else

                    ' Single-file mode asks for the one page to patch. Cancelling the picker ends
                    ' the handler without a message.
                    OpenFileDialog1.FileName = ""
                    OpenFileDialog1.Title = "Ruta del archivo HTML o HTM"
                    OpenFileDialog1.Filter = "Página web HTML (*.html*)|*.html*|Página web HTM (*.htm*)|*.htm*"
                    OpenFileDialog1.ShowDialog()
                    If OpenFileDialog1.FileName = "" Then Exit Sub
                    Dim ruta_pagina_web = OpenFileDialog1.FileName

                    PARCHES.APLICA_ABRIR_VINCULOS_NUEVA_PESTAÑA(txtRuta.Text, chkAplicaAtodosArchivos.Checked, ruta_pagina_web)

                End If

                MsgBox("Hecho")


        End Select


    End Sub

    ''' <summary>
    ''' Clearing SelectedPath first means cancelling the dialog leaves txtRuta unchanged.
    ''' </summary>
    Private Sub btnExaminarRuta_Click(sender As Object, e As EventArgs) Handles btnExaminarRuta.Click

        FolderBrowserDialog1.SelectedPath = ""
        FolderBrowserDialog1.ShowDialog()
        If FolderBrowserDialog1.SelectedPath = "" Then Exit Sub
        txtRuta.Text = FolderBrowserDialog1.SelectedPath

    End Sub

    ''' <summary>
    ''' Mirrors btnAplicarParche_Click with the removal calls and the same prompt order. For the
    ''' icon patch, it still asks for the icon's location and passes it to the removal.
    ''' </summary>
    Private Sub btnQuitarParche_Click(sender As Object, e As EventArgs) Handles btnQuitarParche.Click

        Select Case listParches.SelectedItem

            Case "Añadir icono de página en el navegador web"

                If chkAplicaAtodosArchivos.Checked Then

                    Dim ruta_de_icono As String = Nothing

                    Select Case MsgBox("¿La ruta del icono está en Internet (Sí) o está en local (No)?", MsgBoxStyle.YesNoCancel, "Ruta del icono")
                        Case MsgBoxResult.Yes

                            ruta_de_icono = InputBox("Introduce la URL remota del icono a colocar", "URL del icono")

                        Case MsgBoxResult.No

                            OpenFileDialog1.FileName = ""
                            OpenFileDialog1.InitialDirectory = txtRuta.Text
                            OpenFileDialog1.Title = "Ruta del icono"
                            OpenFileDialog1.Filter = "Imágenes PNG (*.png*)|*.png*|Imágenes JPG (*.jpg*)|*.jpg*|Imágenes JPEG (*.jpeg*)|*.jpeg*|Imágenes GIF (*.gif*)|*.gif*"
                            OpenFileDialog1.ShowDialog()
                            If OpenFileDialog1.FileName = "" Then Exit Sub
                            ruta_de_icono = OpenFileDialog1.FileName

                        Case MsgBoxResult.Cancel
                            Exit Sub
                    End Select

                    ' Folder mode removal: page path Nothing, using the txtRuta folder.
                    PARCHES.ELIMINAR_ICONO_PAGINA_WEB_NAVEGADOR(txtRuta.Text, ruta_de_icono, chkAplicaAtodosArchivos.Checked, Nothing)

                Else

                    Dim ruta_de_icono As String = Nothing

                    Select Case MsgBox("¿La ruta del icono está en Internet (Sí) o está en local (No)?", MsgBoxStyle.YesNoCancel, "Ruta del icono")
                        Case MsgBoxResult.Yes

                            ruta_de_icono = InputBox("Introduce la URL remota del icono a colocar", "URL del icono")

                        Case MsgBoxResult.No

                            OpenFileDialog1.FileName = ""
                            OpenFileDialog1.Title = "Ruta del icono"
                            OpenFileDialog1.Filter = "Imágenes PNG (*.png*)|*.png*|Imágenes JPG (*.jpg*)|*.jpg*|Imágenes JPEG (*.jpeg*)|*.jpeg*|Imágenes GIF (*.gif*)|*.gif*"
                            OpenFileDialog1.ShowDialog()
                            If OpenFileDialog1.FileName = "" Then Exit Sub
                            ruta_de_icono = OpenFileDialog1.FileName

                        Case MsgBoxResult.Cancel
                            Exit Sub
                    End Select

                    OpenFileDialog1.FileName = ""
                    OpenFileDialog1.Title = "Ruta del archivo HTML o HTM"
                    OpenFileDialog1.Filter = "Página web HTML (*.html*)|*.html*|Página web HTM (*.htm*)|*.htm*"
                    OpenFileDialog1.ShowDialog()
                    If OpenFileDialog1.FileName = "" Then Exit Sub
                    Dim ruta_pagina_web = OpenFileDialog1.FileName

                    ' Single-file removal receives both the chosen icon path and the chosen page.
                    PARCHES.ELIMINAR_ICONO_PAGINA_WEB_NAVEGADOR(txtRuta.Text, ruta_de_icono, chkAplicaAtodosArchivos.Checked, ruta_pagina_web)

                End If

                MsgBox("Hecho")

            Case "Abrir todos los vínculos de una página en una pestaña nueva"

                If chkAplicaAtodosArchivos.Checked Then

                    ' Folder mode for removing the new-tab link change, with no file prompt.
                    PARCHES.QUITA_ABRIR_VINCULOS_NUEVA_PESTAÑA(txtRuta.Text, chkAplicaAtodosArchivos.Checked, Nothing)

                Else

                    OpenFileDialog1.FileName = ""
                    OpenFileDialog1.Title = "Ruta del archivo HTML o HTM"
                    OpenFileDialog1.Filter = "Página web HTML (*.html*)|*.html*|Página web HTM (*.htm*)|*.htm*"
                    OpenFileDialog1.ShowDialog()
                    If OpenFileDialog1.FileName = "" Then Exit Sub
                    Dim ruta_pagina_web = OpenFileDialog1.FileName

                    ' The chosen page is passed as the last argument, alongside the possibly
                    ' disabled folder text.
                    PARCHES.QUITA_ABRIR_VINCULOS_NUEVA_PESTAÑA(txtRuta.Text, chkAplicaAtodosArchivos.Checked, ruta_pagina_web)

                End If

                MsgBox("Hecho")


        End Select
    End Sub

    ''' <summary>
    ''' Enables the folder box and browse button only while folder mode is checked. The Apply and
    ''' Remove handlers read txtRuta only for folder work and the icon picker's start folder.
    ''' </summary>
    Private Sub chkAplicaAtodosArchivos_CheckedChanged(sender As Object, e As EventArgs) Handles chkAplicaAtodosArchivos.CheckedChanged

        If chkAplicaAtodosArchivos.Checked = False Then

            txtRuta.Enabled = False
            btnExaminarRuta.Enabled = False

        Else

            txtRuta.Enabled = True
            btnExaminarRuta.Enabled = True

        End If

    End Sub

End Class
