using System;
using System.Collections.Generic;
using System.Linq;
using System.Reflection;
using System.Windows.Forms;
using Xunit;

// The parts share the registry, the open forms and the Mono display: run tests one at a time.
[assembly: CollectionBehavior(DisableTestParallelization = true)]

namespace KB.CSharpTests
{
	// C# counterpart of tests/KB.Tests/TestHelpers.vb's DialogAnswerer: closes each message box
	// that the code under test opens (a Form in Application.OpenForms under Mono), keeping its
	// text. The answers are given in order; the last one answers any further box.
	public sealed class DialogAnswerer : IDisposable
	{
		public readonly List<string> Messages = new List<string>();
		private readonly DialogResult[] mintAnswers;
		private readonly Timer mobjTimer = new Timer { Interval = 50 };

		public DialogAnswerer(params DialogResult[] vAnswers)
		{
			mintAnswers = vAnswers.Length == 0 ? new[] { DialogResult.OK } : vAnswers;
			mobjTimer.Tick += Tick;
			mobjTimer.Start();
		}

		private void Tick(object sender, EventArgs e)
		{
			foreach (Form objForm in Application.OpenForms.Cast<Form>().ToList())
			{
				if (!objForm.Modal || objForm.GetType().Name != "MessageBoxForm" || objForm.DialogResult != DialogResult.None) continue;
				Messages.Add((string)objForm.GetType().GetField("msgbox_text", BindingFlags.NonPublic | BindingFlags.Instance).GetValue(objForm));
				objForm.DialogResult = mintAnswers[Math.Min(Messages.Count, mintAnswers.Length) - 1];
			}
		}

		public void Dispose()
		{
			mobjTimer.Stop();
			mobjTimer.Dispose();
		}
	}
}
