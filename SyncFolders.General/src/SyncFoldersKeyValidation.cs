/*
 * Defines a class holding only an empty parameterless constructor.
 */
using Microsoft.VisualBasic;

namespace SyncFolders.General
{
	public class SyncFoldersKeyValidation
	{
		public SyncFoldersKeyValidation()
		{
		}
	}
}
