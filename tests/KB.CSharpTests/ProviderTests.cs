using System;
using System.CodeDom.Compiler;
using System.Diagnostics;
using System.IO;
using System.Linq;
using System.Threading;
using System.Windows.Forms;
using Honeywell.KBProvider;
using Honeywell.Studio.Core;
using Microsoft.CSharp;
using Microsoft.Win32;
using Xunit;

namespace KB.CSharpTests
{
	// 010's plug-in driven as a host shell drives it, through the shell API stand-in.
	public class ProviderTests : IDisposable
	{
		private readonly string mstrBin;
		private readonly Provider mobjProvider = new Provider();
		private readonly ServiceRegistry mobjRegistry = new ServiceRegistry();

		public ProviderTests()
		{
			// The Client value is stored with a trailing separator, and Bin is created under it,
			// where the tests expect the tasks to find their tools.
			string strClient = Path.Combine(Path.GetTempPath(), "kbtest_" + Guid.NewGuid().ToString("N")) + Path.DirectorySeparatorChar;
			mstrBin = Path.Combine(strClient, "Bin");
			Directory.CreateDirectory(mstrBin);
			// Every test overwrites this one machine-wide value, which is one reason the test
			// assembly disables parallel runs.
			using (RegistryKey objKey = Registry.LocalMachine.CreateSubKey(@"SOFTWARE\Honeywell\PST\Knowledge Builder"))
				objKey.SetValue("Client", strClient);
			mobjProvider.RegisterServices(mobjRegistry);
			mobjProvider.Initialize();
		}

		public void Dispose()
		{
			// Kills each tool a test left sleeping, using the id in its marker file. An
			// ArgumentException means that process had already exited. After that, the whole
			// client folder, the parent of Bin, is deleted.
			foreach (string strRan in Directory.GetFiles(mstrBin, "*.ran"))
				try { Process.GetProcessById(int.Parse(File.ReadAllText(strRan))).Kill(); } catch (ArgumentException) { }
			Directory.Delete(Path.GetDirectoryName(mstrBin), true);
		}

		// A tiny tool in Client\Bin: it writes its process id to "<name>.exe.ran" in the folder it
		// loads its assemblies from (its application base) and waits.
		private void PutTool(string strName)
		{
			// The executable takes the tool's name, such as StartApp, so that the task starting
			// that file finds it in Bin.
			CompilerParameters objParams = new CompilerParameters { GenerateExecutable = true, OutputAssembly = Path.Combine(mstrBin, strName + ".exe") };
			objParams.ReferencedAssemblies.Add("System.dll");
			// The generated source turns backslashes into slashes before GetFileName, so either
			// separator works. For example, ...\Bin\StartApp.exe gives StartApp.exe.ran in the
			// base folder. The tool then sleeps for a minute so it is still alive when checked.
			CompilerResults objResults = new CSharpCodeProvider().CompileAssemblyFromSource(objParams,
				"class P { static void Main() { System.IO.File.WriteAllText(System.AppDomain.CurrentDomain.BaseDirectory + System.IO.Path.GetFileName(System.Reflection.Assembly.GetEntryAssembly().Location.Replace('\\\\', '/')) + \".ran\", System.Diagnostics.Process.GetCurrentProcess().Id.ToString()); System.Threading.Thread.Sleep(60000); } }");
			Assert.False(objResults.Errors.HasErrors);
		}

		// Invokes the task shown as strText, as a host does when the user picks it.
		private void Invoke(string strText)
		{
			// Single throws if no task, or more than one task, has this text, so task texts must
			// be unique.
			Guid guidTask = mobjRegistry.TaskManager.Tasks.Single(p => p.Value.Text == strText).Key;
			mobjRegistry.TaskManager.Tasks[guidTask].Invoke(guidTask);
		}

		// Runs the task shown as strText; returns the id of the process it started.
		private int RunTask(string strText, string strTool)
		{
			Invoke(strText);
			string strRan = Path.Combine(mstrBin, strTool + ".exe.ran");
			// Polls up to 200 times at 50 ms, about ten seconds, for the marker file. The extra
			// 100 ms gives the tool time to finish writing its id.
			for (int i = 0; i < 200 && !File.Exists(strRan); i++) Thread.Sleep(50);
			Thread.Sleep(100);
			// If the marker never appeared, ReadAllText throws and the test fails here.
			return int.Parse(File.ReadAllText(strRan));
		}

		private static bool HasExited(int intId)
		{
			// GetProcessById throws ArgumentException when no process has that id, and that case
			// counts as exited. Otherwise it waits up to one second for the process to end.
			try { return Process.GetProcessById(intId).WaitForExit(1000); } catch (ArgumentException) { return true; }
		}

		[Fact]
		public void Initialize_RegistersTheContainerGroupsAndTasksWithTheirTexts()
		{
			TaskManager objTasks = mobjRegistry.TaskManager;
			Assert.Equal("Knowledge Builder", objTasks.Containers.Values.Single().Text);
			Assert.NotNull(objTasks.Containers.Values.Single().Icon);
			Assert.Equal(new[] { "Help Topics", "Administration" }, objTasks.Groups.Values.Select(g => g.Text));
			Assert.Equal(new[] { "Delivery Engine", "Admin Utility", "Developer", "Backup/Restore" }, objTasks.Tasks.Values.Select(t => t.Text));
			Assert.All(objTasks.Tasks.Values, t => Assert.NotNull(t.Icon));
			Assert.Single(objTasks.Extenders);
		}

		[Fact]
		public void ExtendTaskModel_AddsTheKBContainerWithHelpTopicsAndAdministration()
		{
			TaskManager objTasks = mobjRegistry.TaskManager;
			TaskModel objModel = new TaskModel();
			TaskContainer objRoot = new TaskContainer(Guid.NewGuid());
			objModel.Children.Add(objRoot);

			// Calls the single extender with its own registered key as the model type, as the
			// example host does.
			objTasks.Extenders.Values.Single().ExtendTaskModel(objTasks.Extenders.Keys.Single(), new ContextItemCollection(), objModel);

			TaskContainer objKB = objRoot.Children.Single();
			Assert.Equal("Knowledge Builder", objTasks.Containers[objKB.Id].Text);
			// Each group is flattened to "Group: Task, Task", so one assertion checks both group
			// order and task membership.
			Assert.Equal(new[] { "Help Topics: Delivery Engine", "Administration: Admin Utility, Developer, Backup/Restore" },
				objKB.TaskGroups.Select(g => objTasks.Groups[g.Id].Text + ": " + string.Join(", ", g.Tasks.Select(t => objTasks.Tasks[t.Id].Text))));
		}

		[Theory]
		[InlineData("Delivery Engine", "StartApp")]
		[InlineData("Admin Utility", "KB_AdminUtility")]
		[InlineData("Developer", "KB_Developer")]
		[InlineData("Backup/Restore", "KBBackupRestore")]
		public void Task_StartsItsToolFromTheClientBinFolder(string strText, string strTool)
		{
			PutTool(strTool);
			using (DialogAnswerer objAnswerer = new DialogAnswerer())
			{
				// Still running after a one-second wait means the tool was started and is
				// sleeping, and no message box may have opened.
				Assert.False(HasExited(RunTask(strText, strTool)));
				Assert.Empty(objAnswerer.Messages);
			}
		}

		[Fact]
		public void Task_MissingToolShowsFileNotFound()
		{
			using (DialogAnswerer objAnswerer = new DialogAnswerer())
			{
				// PutTool is not called, so Bin is empty when the Developer task runs.
				Invoke("Developer");
				Assert.Equal(new[] { "The application file was not found. Please check the installation." }, objAnswerer.Messages);
			}
		}

		[Fact]
		public void Close_OffersToCloseTheStartedToolsAndKillsThoseAgreedTo()
		{
			PutTool("StartApp");
			PutTool("KB_Developer");
			int intEngine = RunTask("Delivery Engine", "StartApp");
			int intDeveloper = RunTask("Developer", "KB_Developer");

			// The first prompt is answered Yes and the second No. Here the prompts come in the
			// order the tools were started.
			using (DialogAnswerer objAnswerer = new DialogAnswerer(DialogResult.Yes, DialogResult.No))
			{
				mobjProvider.Close();
				Assert.Equal(new[] { "The Delivery Engine is still running. Do you want to close it?", "The Developer is still running. Do you want to close it?" }, objAnswerer.Messages);
			}
			// Only the tool whose prompt got Yes is expected to have been killed.
			Assert.True(HasExited(intEngine));
			Assert.False(HasExited(intDeveloper));
		}
	}
}
