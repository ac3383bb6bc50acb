/*
 * Exercises the updates class against a fake server built in a fresh temporary folder. The
 * constructor writes the server's version file, download archive and installer folder with its own
 * version note, and Dispose deletes the whole tree. Each test gets a new updates from Actualizador
 * and checks the returned messages and the files left in the program folder.
 */
using System;
using System.IO;
using Xunit;

namespace UpdateApp.Tests
{
	// Every address points at a server folder made in a temporary folder (file:// URLs).
	public class updatesTests : IDisposable
	{
		/// <summary>
		/// A random name keeps each test's folder tree apart, since xUnit creates one instance per
		/// test.
		/// </summary>
		private readonly string raiz = Path.Combine(Path.GetTempPath(), Path.GetRandomFileName());
		private string programa => Path.Combine(raiz, "programa");
		private string servidor => Path.Combine(raiz, "servidor");
		private string comprobacion => new Uri(Path.Combine(servidor, "last_version.txt")).AbsoluteUri;
		private string descarga => new Uri(Path.Combine(servidor, "update.zip")).AbsoluteUri;

		public updatesTests()
		{
			Directory.CreateDirectory(programa);
			Directory.CreateDirectory(Path.Combine(servidor, "instalador"));
			File.WriteAllText(Path.Combine(servidor, "last_version.txt"), "2.0.0.0");
			File.WriteAllText(Path.Combine(servidor, "update.zip"), "zip");
			File.WriteAllText(Path.Combine(servidor, "instalador", "last_version.txt"), "3");
			File.WriteAllText(Path.Combine(servidor, "instalador", "InstallUpdate.exe"), "exe");
		}

		public void Dispose()
		{
			Directory.Delete(raiz, true);
		}

		private updates Actualizador()
		{
			// AbsoluteUri of a folder path has no trailing slash, so one is appended.
			return new updates { url_instalador = new Uri(Path.Combine(servidor, "instalador")).AbsoluteUri + "/" };
		}

		[Fact]
		public void OtraVersion_SeAnunciaYSeDescargaSoloCuandoSePide()
		{
			object sin_descarga = Actualizador().comprobar_actualizaciones("1.0.0.0", programa, comprobacion, descarga, false);
			Assert.Equal("Hay disponible una nueva versión de la aplicación: 2.0.0.0. Está lista para su descarga e instalación.", sin_descarga);
			Assert.False(File.Exists(Path.Combine(programa, "update.zip")));

			object con_descarga = Actualizador().comprobar_actualizaciones("1.0.0.0", programa, comprobacion, descarga, true);
			Assert.Equal("Hay disponible una nueva versión de la aplicación: 2.0.0.0. Está lista para su instalación.", con_descarga);
			Assert.Equal("zip", File.ReadAllText(Path.Combine(programa, "update.zip")));
		}

		[Fact]
		public void MismaVersion_BorraLaActualizacionAntigua()
		{
			// A leftover archive that the call is expected to remove, because the version passed
			// matches the server's 2.0.0.0.
			File.WriteAllText(Path.Combine(programa, "update.zip"), "vieja");
			object resultado = Actualizador().comprobar_actualizaciones("2.0.0.0", programa, comprobacion, descarga, true);
			Assert.Equal("No hay actualizaciones.", resultado);
			Assert.False(File.Exists(Path.Combine(programa, "update.zip")));
		}

		[Fact]
		public void DireccionSinRespuesta_DevuelveError()
		{
			// Nothing is expected to answer on this loopback port, so the check fails and an error
			// string comes back.
			object resultado = Actualizador().comprobar_actualizaciones("1.0.0.0", programa, "http://127.0.0.1:9/last_version.txt", descarga, true);
			Assert.StartsWith("Error:", (string)resultado);
		}

		[Fact]
		public void Instalador_SeRenuevaSoloDondeHayVersionAnotada()
		{
			string ruta = programa;
			// With no InstallUpdate.exe.txt in the program folder, the installer is not copied.
			Actualizador().actualiza_instalador(ref ruta);
			Assert.False(File.Exists(Path.Combine(programa, "InstallUpdate.exe")));

			// A local note of 2, below the server's 3, makes the next call copy the executable and
			// its note.
			File.WriteAllText(Path.Combine(programa, "InstallUpdate.exe.txt"), "2");
			Actualizador().actualiza_instalador(ref ruta);
			Assert.Equal("exe", File.ReadAllText(Path.Combine(programa, "InstallUpdate.exe")));
			Assert.Equal("3", File.ReadAllText(Path.Combine(programa, "InstallUpdate.exe.txt")));
		}
	}
}
