/*
 * Starts each sample through its assembly's entry point inside a message loop. Once idle it
 * records the visible window's title and visible control types, then closes every window. It
 * checks that the link opened first and, only where closesLink is true, closed last.
 */
using System;
using System.Linq;
using System.Windows.Forms;
using Xunit;

namespace EVRITRO.LegoRcx.Tests
{
	public class StartTests
	{
		[Theory]
		[InlineData(typeof(MusicSampleCS.MusicForm), "RCX Piano: PianoControl", false)]
		[InlineData(typeof(MusicSampleJS.MusicForm), "MusicForm: PianoControl", false)]
		[InlineData(typeof(RemoteControlSampleCS.RemoteControlForm), "RCX Remote Control: Label", true)]
		[InlineData(typeof(RemoteControlSampleJS.RemoteControlForm), "RCX Remote Control: Label", false)]
		[InlineData(typeof(RoverBotSampleVB.RoverBot), "TrackerForm: ", true)]
		public void ProgramShowsItsWindowAndEndsWhenItCloses(Type part, string window, bool closesLink)
		{
			using (var rcx = new RcxOutput())
			{
				string shown = null;
				var main = part.Assembly.EntryPoint;
				// Main is given an empty argument array only when it declares a parameter.
				Gui.RunThenClose(
					() => main.Invoke(null, main.GetParameters().Length == 0 ? null : new object[] { new string[0] }),
					() => {
						Form form = Application.OpenForms.Cast<Form>().Single(f => f.Visible);
						shown = form.Text + ": " + string.Join(" ", form.Controls.Cast<Control>().Where(c => c.Visible).Select(c => c.GetType().Name));
					});

				Assert.Equal(window, shown);
				string[] lines = rcx.Take();
				Assert.Equal("RCX link opened on Usb1", lines.First());
				Assert.Equal(closesLink, lines.Last() == "RCX link closed");
			}
		}
	}
}
