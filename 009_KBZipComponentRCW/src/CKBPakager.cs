/*
 * Packs every file under a folder, recursively, into one zip archive. The archive is built in a
 * temp file and moved to the target name only once it is complete. The target may sit inside the
 * folder being packed.
 */
using System;
using System.IO;
using System.IO.Compression;

namespace KB_ZipComponentRCW
{
	// Packs a folder into a standard zip archive (called by KB_GeneralTasks.CTasks.ZipFiles).
	public class CKBPakager
	{
		public void ZipFiles(string zipPath, string zipName)
		{
			string strFolder = Path.GetFullPath(zipPath.Replace('\\', Path.DirectorySeparatorChar));
			zipName = zipName.Replace('\\', Path.DirectorySeparatorChar);
			string strZip = Path.GetFullPath(Path.IsPathRooted(zipName) ? zipName : Path.Combine(strFolder, zipName));
			string strTemp = Path.GetTempFileName();
			// ZipFile.Open in Create mode needs a file that does not exist yet, so the empty file
			// GetTempFileName made is removed first.
			File.Delete(strTemp);
			using (ZipArchive objZip = ZipFile.Open(strTemp, ZipArchiveMode.Create))
			{
				foreach (string strFile in Directory.GetFiles(strFolder, "*", SearchOption.AllDirectories))
				{
					// A target zip inside the folder, left from an earlier run, is skipped so it
					// is not packed into the new archive.
					if (string.Equals(Path.GetFullPath(strFile), strZip, StringComparison.OrdinalIgnoreCase))
						continue;
					// Example: folder /tmp/x and file /tmp/x/sub/b.htm give the entry "sub/b.htm".
					// The TrimEnd keeps the +1 correct when the folder path ends in a separator.
					string strEntry = strFile.Substring(strFolder.TrimEnd(Path.DirectorySeparatorChar).Length + 1).Replace(Path.DirectorySeparatorChar, '/');
					objZip.CreateEntryFromFile(strFile, strEntry);
				}
			}
			if (File.Exists(strZip))
				File.Delete(strZip);
			File.Move(strTemp, strZip);
		}
	}
}
