/*
 * Provides a single shared Computer object, created once for the program.
 */
using Microsoft.VisualBasic.Devices;

namespace UpdateApp.My
{
	internal static class MyProject
	{
		internal static readonly Computer Computer = new Computer();
	}
}
