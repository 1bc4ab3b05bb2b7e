using Microsoft.VisualBasic.Devices;

namespace SyncFolders.General.My
{
	/// <summary>
	/// The C# part's own counterpart of Visual Basic's My.Computer, which GeneralLibrary reads
	/// for the registry.
	/// </summary>
	internal static class MyProject
	{
		internal static readonly Computer Computer = new Computer();
	}
}
