using System;
using System.Linq;
using System.Windows.Forms;
using Xunit;

namespace EVRITRO.LegoRcx.Tests
{
	public class RemoteControlTests
	{
		[Theory]
		[InlineData(typeof(RemoteControlSampleCS.RemoteControlForm))]
		[InlineData(typeof(RemoteControlSampleJS.RemoteControlForm))]
		public void ArrowKeysDriveTheMotorsOnTheNextTick(Type remoteControlForm)
		{
			using (var rcx = new RcxOutput())
			using (var form = (Form)Activator.CreateInstance(remoteControlForm))
			{
				form.Show();
				// Drops the lines written while the form opened, so the first step sees only its
				// own powers.
				rcx.Take();
				// Joins the motor lines written since the last Take, such as "A 8, C 8", with the
				// names of the visible picture boxes. An empty motor part means no power was
				// written.
				Func<string> state = () => rcx.Motors() + ": " + string.Join(" ", form.Controls.OfType<PictureBox>().Where(p => p.Visible).Select(p => p.Name));
				var steps = new[] {
					Tuple.Create(new[] { Keys.Up }, "A 8, C 8: _upPictureBox"),
					Tuple.Create(new[] { Keys.Up, Keys.Left }, "A 0, C 8: _upLeftPictureBox"),
					Tuple.Create(new[] { Keys.Up, Keys.Right }, "A 8, C 0: _upRightPictureBox"),
					Tuple.Create(new[] { Keys.Down }, "A -8, C -8: _downPictureBox"),
					Tuple.Create(new[] { Keys.Down, Keys.Left }, "A 0, C -8: _downLeftPictureBox"),
					Tuple.Create(new[] { Keys.Down, Keys.Right }, "A -8, C 0: _downRightPictureBox"),
					Tuple.Create(new[] { Keys.Left }, "A -8, C 8: _leftPictureBox"),
					Tuple.Create(new[] { Keys.Right }, "A 8, C -8: _rightPictureBox"),
					Tuple.Create(new Keys[0], "A 0, C 0: "),
					Tuple.Create(new[] { Keys.Space }, ": "),
				};
				foreach (var step in steps)
				{
					foreach (Keys key in step.Item1) Gui.Raise(form, "OnKeyDown", new KeyEventArgs(key));
					Gui.Tick(form);
					Assert.Equal(step.Item2, state());
					// A held key does not resend the same powers.
					Gui.Tick(form);
					Assert.Equal(step.Item2.Substring(step.Item2.IndexOf(':')), state());
					// Releasing this step's keys means the next step starts with no key held.
					foreach (Keys key in step.Item1) Gui.Raise(form, "OnKeyUp", new KeyEventArgs(key));
				}
			}
		}
	}
}
