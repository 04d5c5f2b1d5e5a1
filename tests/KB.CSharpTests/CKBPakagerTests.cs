/*
 * Checks the packer against real temp folders. Nested files must come out under forward-slash
 * relative names with their contents intact, and a missing folder must reach the caller as an
 * exception. Through reflection, it also checks that the COM event provider accepts a handler
 * removal before any handler was added.
 */
using System;
using System.IO;
using System.IO.Compression;
using System.Linq;
using KB_ZipComponentRCW;
using Xunit;

namespace KB.CSharpTests
{
	public class CKBPakagerTests
	{
		[Fact]
		public void ZipFiles_PacksTheFolderRecursivelyWithRelativeNames()
		{
			// A GUID-named folder keeps runs apart, and the zip is written into that same folder.
			string strFolder = Path.Combine(Path.GetTempPath(), Guid.NewGuid().ToString());
			Directory.CreateDirectory(Path.Combine(strFolder, "sub"));
			File.WriteAllText(Path.Combine(strFolder, "a.txt"), "alpha");
			File.WriteAllText(Path.Combine(strFolder, "sub", "b.htm"), "<p>beta</p>");

			new CKBPakager().ZipFiles(strFolder, "pack.zip");

			using (ZipArchive objZip = ZipFile.OpenRead(Path.Combine(strFolder, "pack.zip")))
			{
				// Names are sorted before comparing because entry order follows directory
				// enumeration, which is not fixed.
				Assert.Equal(new[] { "a.txt", "sub/b.htm" }, objZip.Entries.Select(e => e.FullName).OrderBy(n => n).ToArray());
				using (StreamReader objReader = new StreamReader(objZip.GetEntry("sub/b.htm").Open()))
					Assert.Equal("<p>beta</p>", objReader.ReadToEnd());
			}
		}

		[Fact]
		public void ZipFiles_MissingFolderIsRaisedToTheCaller()
		{
			string strFolder = Path.Combine(Path.GetTempPath(), Guid.NewGuid().ToString());
			Assert.Throws<DirectoryNotFoundException>(() => new CKBPakager().ZipFiles(strFolder, "pack.zip"));
		}

		// The event provider (internal to the part) before any handler was added: removing one does nothing.
		[Fact]
		public void EventProvider_RemovingAHandlerBeforeAnyWasAddedDoesNothing()
		{
			Type typProvider = typeof(CKBPakager).Assembly.GetType("KB_ZipComponentRCW.__CGZipFiles_EventProvider");
			// The provider is built through reflection with a single null constructor argument.
			// The test passes as long as the remove call throws nothing.
			object objProvider = Activator.CreateInstance(typProvider, new object[] { null });
			__CGZipFiles_evtBuildStatusEventHandler objHandler = delegate(ref string strStatus) { };
			typProvider.GetMethod("remove_evtBuildStatus").Invoke(objProvider, new object[] { objHandler });
		}
	}
}
