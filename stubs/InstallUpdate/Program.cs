// Stand-in for InstallUpdate.exe, the maker's installer, which can't be had here. It installs
// nothing: it appends the arguments it was started with to InstallUpdate.log in the program's folder.
using System;
using System.IO;

static class Program
{
	static void Main(string[] args)
	{
		// The program passes "<program path>\2"; under Mono it arrives without its backslash, so the
		// folder is taken from the argument's directory.
		string carpeta = Path.GetDirectoryName(args[0]);
		File.AppendAllText(Path.Combine(carpeta, "InstallUpdate.log"), string.Join(" ", args) + Environment.NewLine);
	}
}
