using System;
using System.ComponentModel;
using System.IO;
using System.Linq;
using System.Reflection;
using System.Runtime.ExceptionServices;
using System.Windows.Forms;

// The stand-in brick writes on the one standard output, and Windows Forms wants one thread.
[assembly: Xunit.CollectionBehavior(DisableTestParallelization = true)]

namespace EVRITRO.LegoRcx.Tests
{
	/// <summary>
	/// Reads what the stand-in brick writes on standard output while a test runs.
	/// </summary>
	internal sealed class RcxOutput : IDisposable
	{
		private readonly TextWriter _console = Console.Out;
		private readonly StringWriter _writer = new StringWriter();

		public RcxOutput()
		{
			Console.SetOut(_writer);
		}

		/// <summary>
		/// The lines written since the last call.
		/// </summary>
		public string[] Take()
		{
			string[] lines = _writer.ToString().Split(new[] { Environment.NewLine }, StringSplitOptions.RemoveEmptyEntries);
			_writer.GetStringBuilder().Clear();
			return lines;
		}

		/// <summary>
		/// The motor powers written since the last call, as "A 8, C -8".
		/// </summary>
		public string Motors()
		{
			return string.Join(", ", Take().Where(l => l.StartsWith("RCX motor ")).Select(l => l.Substring(10).Replace(" power", "")));
		}

		public void Dispose()
		{
			Console.SetOut(_console);
		}
	}

	internal static class Gui
	{
		/// <summary>
		/// Runs a control's protected On… method, as Windows Forms does when the event arrives.
		/// </summary>
		public static void Raise(Control control, string method, EventArgs e)
		{
			typeof(Control).GetMethod(method, BindingFlags.Instance | BindingFlags.NonPublic).Invoke(control, new object[] { e });
		}

		/// <summary>
		/// Runs one tick of the form's timer.
		/// </summary>
		public static void Tick(Form form)
		{
			var components = (IContainer)form.GetType().GetField("components", BindingFlags.Instance | BindingFlags.NonPublic).GetValue(form);
			Timer timer = components.Components.OfType<Timer>().Single();
			typeof(Timer).GetMethod("OnTick", BindingFlags.Instance | BindingFlags.NonPublic).Invoke(timer, new object[] { EventArgs.Empty });
		}

		/// <summary>
		/// Runs a message loop; once it is idle, takes the test's steps and closes every window,
		/// which ends the loop.
		/// </summary>
		public static void RunThenClose(Action run, Action steps)
		{
			Exception failure = null;
			EventHandler idle = null;
			idle = (sender, e) => {
				Application.Idle -= idle;
				try { steps(); } catch (Exception ex) { failure = ex; }
				foreach (Form form in Application.OpenForms.Cast<Form>().ToList()) form.Close();
			};
			Application.Idle += idle;
			run();
			if (failure != null) ExceptionDispatchInfo.Capture(failure).Throw();
		}
	}
}
