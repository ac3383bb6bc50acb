/*
 * Compares a remote version string with the local one and, when they differ, can download
 * update.zip into the program folder. It returns a Spanish status message instead of throwing.
 * Before each check, it refreshes InstallUpdate.exe if the version in InstallUpdate.exe.txt
 * differs from the remote last_version.txt. Both methods share one WebClient.
 */
using System;
using System.Net;
using System.Runtime.CompilerServices;
using Microsoft.VisualBasic;
using Microsoft.VisualBasic.ApplicationServices;
using Microsoft.VisualBasic.CompilerServices;
using Microsoft.VisualBasic.Devices;
using Microsoft.VisualBasic.FileIO;
using Microsoft.VisualBasic.Logging;
using UpdateApp.My;

namespace UpdateApp
{
	public class updates
	{
		private WebClient webcliente;

		public string url_instalador = "https://updates.example/programas-nuevos/updates/instalador/";

		public updates()
		{
			webcliente = new WebClient();
		}

		public object comprobar_actualizaciones(string version_actual, string ruta_programa_local, string url_comprobacion, string url_descarga, bool descarga_actualizacion)
		{
			object result;
			try
			{
				if (MyProject.Computer.Network.IsAvailable)
				{
					// The installer refresh runs first, so if it fails, the whole check ends in
					// the error message.
					actualiza_instalador(ref ruta_programa_local);
					// Any difference in the text, not only a higher version, counts as an update.
					// The comparison is binary, so it is case-sensitive.
					if (Operators.CompareString(webcliente.DownloadString(url_comprobacion), version_actual, false) != 0)
					{
						// An existing update.zip counts as ready to install and is not downloaded
						// again.
						if (!MyProject.Computer.FileSystem.FileExists(ruta_programa_local + "\\update.zip"))
						{
							if (descarga_actualizacion)
							{
								MyProject.Computer.Network.DownloadFile(url_descarga, ruta_programa_local + "\\update.zip");
								result = "Hay disponible una nueva versión de la aplicación: " + webcliente.DownloadString(url_comprobacion) + ". Está lista para su instalación.";
							}
							else
							{
								result = "Hay disponible una nueva versión de la aplicación: " + webcliente.DownloadString(url_comprobacion) + ". Está lista para su descarga e instalación.";
							}
						}
						else
						{
							result = "Hay disponible una nueva versión de la aplicación: " + webcliente.DownloadString(url_comprobacion) + ". Está lista para su instalación.";
						}
					}
					else
					{
						// When the versions match, any update.zip left from an earlier download is
						// removed.
						if (MyProject.Computer.FileSystem.FileExists(ruta_programa_local + "\\update.zip"))
						{
							MyProject.Computer.FileSystem.DeleteFile(ruta_programa_local + "\\update.zip");
						}
						result = "No hay actualizaciones.";
					}
				}
				else
				{
					result = "No hay internet.";
				}
			}
			catch (Exception error)
			{
				// Exceptions from either method, including failed downloads, are returned as text.
				result = "Error:\r\n\r\n" + error.Message + "\r\n" + error.ToString();
			}
			return result;
		}

		public void actualiza_instalador(ref string ruta)
		{
			// If the marker file is missing, the installer is never downloaded or refreshed.
			if (!MyProject.Computer.FileSystem.FileExists(ruta + "\\InstallUpdate.exe.txt"))
			{
				return;
			}
			string version_instalador = webcliente.DownloadString(url_instalador + "last_version.txt");
			if (Operators.CompareString(MyProject.Computer.FileSystem.ReadAllText(ruta + "\\InstallUpdate.exe.txt"), version_instalador, false) != 0)
			{
				if (MyProject.Computer.FileSystem.FileExists(ruta + "\\InstallUpdate.exe"))
				{
					MyProject.Computer.FileSystem.DeleteFile(ruta + "\\InstallUpdate.exe");
				}
				MyProject.Computer.Network.DownloadFile(url_instalador + "InstallUpdate.exe", ruta + "\\InstallUpdate.exe");
				// The marker is written only after a successful download, so a failed download is
				// retried on the next check.
				MyProject.Computer.FileSystem.WriteAllText(ruta + "\\InstallUpdate.exe.txt", version_instalador, false);
			}
		}
	}
}
