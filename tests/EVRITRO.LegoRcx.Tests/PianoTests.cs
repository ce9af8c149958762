using System;
using System.Linq;
using System.Windows.Forms;
using Xunit;

namespace EVRITRO.LegoRcx.Tests
{
	public class PianoTests
	{
		private static string Tone(int frequency)
		{
			return "RCX tone " + frequency + " Hz for 20";
		}

		/// <summary>
		/// Opens the piano window and returns what the brick is told while play runs on its keys.
		/// </summary>
		private static string[] Played(Type musicForm, Action<UserControl> play)
		{
			using (var rcx = new RcxOutput())
			using (var form = (Form)Activator.CreateInstance(musicForm))
			{
				form.Show();
				rcx.Take();
				play(form.Controls.OfType<UserControl>().Single());
				return rcx.Take();
			}
		}

		[Theory]
		[InlineData(typeof(MusicSampleCS.MusicForm))]
		[InlineData(typeof(MusicSampleJS.MusicForm))]
		public void ClickOnAKeyPlaysItsNote(Type musicForm)
		{
			string[] played = Played(musicForm, piano => {
				double whiteKey = piano.Width / 52.0;
				int low = piano.Height - 5, top = 5;
				// At so many white keys from the left edge: the first key, A4 (the 29th), the
				// right third of A4's top, the left third of B4's top and of C5's top.
				foreach (var click in new[] { Tuple.Create(0.5, low), Tuple.Create(28.5, low), Tuple.Create(28.9, top), Tuple.Create(29.1, top), Tuple.Create(30.1, top) })
					Gui.Raise(piano, "OnMouseDown", new MouseEventArgs(MouseButtons.Left, 1, (int)(whiteKey * click.Item1), click.Item2, 0));
			});

			Assert.Equal(new[] { Tone(28), Tone(440), Tone(466), Tone(466), Tone(523) }, played);
		}

		[Theory]
		[InlineData(typeof(MusicSampleCS.MusicForm))]
		[InlineData(typeof(MusicSampleJS.MusicForm))]
		public void TypingPlaysTheTwoKeyboardRows(Type musicForm)
		{
			string[] played = Played(musicForm, piano => {
				foreach (Keys key in new[] { Keys.Q, Keys.D2, Keys.P, Keys.D3, Keys.Z, Keys.Space })
					Gui.Raise(piano, "OnKeyDown", new KeyEventArgs(key));
			});

			Assert.Equal(new[] { Tone(440), Tone(466), Tone(1047) }, played);
		}
	}
}
