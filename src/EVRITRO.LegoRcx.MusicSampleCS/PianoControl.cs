/*
 * Draws an 88-key piano keyboard as 52 equal white keys with black keys laid over them. It turns
 * mouse clicks and a fixed set of computer keys into RcxNote values raised through the
 * PianoKeyPressed event. Painting and hit-testing share the same geometry: a white key is Width/52
 * wide, and black keys cover the top three quarters and overlap a third of a white key on each
 * side. MouseDown builds a note name such as "C1Sharp" and parses it as an RcxNote, so the enum's
 * member names must follow that pattern.
 */
using System;
using System.Drawing;
using System.ComponentModel;
using System.Windows.Forms;

namespace EVRITRO.LegoRcx.MusicSampleCS
{
	public delegate void PianoKeyPressedEventHandler(object sender, PianoKeyPressedEventArgs e);

	public class PianoControl : System.Windows.Forms.UserControl
	{
		public event PianoKeyPressedEventHandler PianoKeyPressed;

		/// <summary>
		/// Required designer variable.
		/// </summary>
		private System.ComponentModel.Container components = null;

		public PianoControl()
		{
			// This call is required by the Windows.Forms Designer.
			InitializeComponent();
		}

		/// <summary>
		/// Clean up any resources being used.
		/// </summary>
		protected override void Dispose( bool disposing )
		{
			if( disposing )
			{
				if (components != null) 
				{
					components.Dispose();
				}
			}
			base.Dispose( disposing );
		}

		#region Component Designer generated code
		/// <summary>
		/// Required method for Designer support - do not modify
		/// the contents of this method with the code editor.
		/// </summary>
		private void InitializeComponent()
		{
			this.BackColor = System.Drawing.Color.White;
			this.Name = "PianoControl";
			this.Size = new System.Drawing.Size(552, 40);
			this.Resize += new System.EventHandler(this.PianoControl_Resize);
			this.Paint += new System.Windows.Forms.PaintEventHandler(this.PianoControl_Paint);
			this.KeyDown += new System.Windows.Forms.KeyEventHandler(this.PianoControl_KeyDown);
			this.MouseDown += new System.Windows.Forms.MouseEventHandler(this.PianoControl_MouseDown);

		}
		#endregion

		private void PianoControl_Paint(object sender, System.Windows.Forms.PaintEventArgs e) {
			// Width/52 is computed in float so the keys fill the control exactly; each loop pass
			// draws the left edge of one white key.
			float whiteKeyWidth = this.Width / 52.0F;
			e.Graphics.FillRectangle(Brushes.White, 0, 0, this.Width - 1, this.Height - 1);
			e.Graphics.DrawRectangle(Pens.Black, 0, 0, this.Width - 1, this.Height - 1);

			for (int keyPos = 0; keyPos < 52; keyPos++) {
				e.Graphics.DrawLine(Pens.Black, whiteKeyWidth * keyPos, 0, whiteKeyWidth * keyPos, this.Height);
				// The last white key has nothing to its right, so no black key follows it.
				if (keyPos != 51) {
					// Key 0 is A, so (keyPos + 5) % 7 gives 5 for A, 6 for B, and 0 to 4 for C to
					// G. The listed values pick A, C, D, F and G, the notes with a black key to
					// their right: keyPos 0 gives 5 and gets one, keyPos 1 gives 6 and does not.
					switch ((keyPos + 5) % 7) {
						case 0: // A
						case 1: // B
						case 3: // D
						case 4: // E
						case 5: // F
							// Starts two thirds across this white key and is two thirds wide, so
							// it covers the last third of this key and the first third of the
							// next.
							e.Graphics.FillRectangle(Brushes.Black, whiteKeyWidth * keyPos + (whiteKeyWidth * 2.0F/3.0F), 0,
								whiteKeyWidth * 2.0F/3.0F, this.Height * 3/4);
							break;
					}
				}
			}
		}

		/// <summary>
		/// Maps the click back to a note with the same geometry Paint uses, then raises
		/// PianoKeyPressed.
		/// </summary>
		private void PianoControl_MouseDown(object sender, System.Windows.Forms.MouseEventArgs e) {
			double whiteKeyWidth = this.Width / 52.0;
			int keyOffset = (int)(e.X / whiteKeyWidth);
			// Adding 5 makes the octave number change at C rather than A: keyOffset 0 and 1 (A, B)
			// give octave 0, and keyOffset 2 (C) gives 1.
			int octaveOffset = (keyOffset + 5)/7;
			// 0 is A, 1 is B and so on, so 'A' + whiteKeyOffset is the note letter.
			int whiteKeyOffset = keyOffset % 7;
			string keyName;
			// octaveOffset reaches 8 at keyOffset 51, the last white key, which has no black key
			// beside it.
			if (e.Y < this.Height * 3/4 && octaveOffset < 8) { // Black keys
				int keyXPos = (int)(e.X % whiteKeyWidth);
				// With Width 520 each white key is 10 wide. A click at X 28 near the top gives
				// keyOffset 2 (C, octave 1) and keyXPos 8, which is above 6.67, so the name
				// becomes "C1Sharp".
				if (keyXPos > whiteKeyWidth * 2.0/3.0) { // Right third on black key
					switch (whiteKeyOffset) {
						case 0: // A
						case 2: // C
						case 3: // D
						case 5: // F
						case 6: // G
							keyName = System.Convert.ToChar('A' + whiteKeyOffset).ToString() + octaveOffset.ToString() + "Sharp";
							break;
						default: // No black key above this one (see switch, above)
							keyName = System.Convert.ToChar('A' + whiteKeyOffset).ToString() + octaveOffset.ToString();
							break;
					}
				} else if (keyXPos < whiteKeyWidth * 1.0/3.0 && (octaveOffset > 0 || whiteKeyOffset > 0)) { // Left third on black key
					switch (whiteKeyOffset) {
						case 0: // A
						case 1: // B
						case 3: // D
						case 4: // E
						case 6: // G
							keyName = System.Convert.ToChar('A' + whiteKeyOffset).ToString() + octaveOffset.ToString() + "Flat";
							break;
						default: // No black key above this one (see switch, above)
							keyName = System.Convert.ToChar('A' + whiteKeyOffset).ToString() + octaveOffset.ToString();
							break;
					}
				} else { // Middle third on black key
					keyName = System.Convert.ToChar('A' + whiteKeyOffset).ToString() + octaveOffset.ToString();
				}
			} else { // Not black key
				keyName = System.Convert.ToChar('A' + whiteKeyOffset).ToString() + octaveOffset.ToString();
			}
			// Enum.Parse throws ArgumentException if RcxNote has no member with this exact name.
			RcxNote key = (RcxNote)Enum.Parse(typeof(RcxNote), keyName);

			// Copying the delegate first means that a handler removed between the null check and
			// the call cannot cause a NullReferenceException.
			PianoKeyPressedEventHandler temp = PianoKeyPressed;
			if (temp != null) {
				temp(this, new PianoKeyPressedEventArgs(key));
			}
		}

		/// <summary>
		/// The letter row plays the naturals A4 to E6. The number row above it plays sharps placed
		/// between them like black keys, so D3 and D6, which sit over B–C and E–F, raise nothing.
		/// </summary>
		private void PianoControl_KeyDown(object sender, System.Windows.Forms.KeyEventArgs e) {
			PianoKeyPressedEventHandler temp = PianoKeyPressed;
			if (temp == null) { return; }
			switch (e.KeyCode) {
				case Keys.Q:
					temp(this, new PianoKeyPressedEventArgs(RcxNote.A4));
					break;
				case Keys.W:
					temp(this, new PianoKeyPressedEventArgs(RcxNote.B4));
					break;
				case Keys.E:
					temp(this, new PianoKeyPressedEventArgs(RcxNote.C5));
					break;
				case Keys.R:
					temp(this, new PianoKeyPressedEventArgs(RcxNote.D5));
					break;
				case Keys.T:
					temp(this, new PianoKeyPressedEventArgs(RcxNote.E5));
					break;
				case Keys.Y:
					temp(this, new PianoKeyPressedEventArgs(RcxNote.F5));
					break;
				case Keys.U:
					temp(this, new PianoKeyPressedEventArgs(RcxNote.G5));
					break;
				case Keys.I:
					temp(this, new PianoKeyPressedEventArgs(RcxNote.A5));
					break;
				case Keys.O:
					temp(this, new PianoKeyPressedEventArgs(RcxNote.B5));
					break;
				case Keys.P:
					temp(this, new PianoKeyPressedEventArgs(RcxNote.C6));
					break;
				case Keys.OemOpenBrackets:
					temp(this, new PianoKeyPressedEventArgs(RcxNote.D6));
					break;
				case Keys.OemCloseBrackets:
					temp(this, new PianoKeyPressedEventArgs(RcxNote.E6));
					break;

				case Keys.D2:
					temp(this, new PianoKeyPressedEventArgs(RcxNote.ASharp4));
					break;
				case Keys.D3:
					break;
				case Keys.D4:
					temp(this, new PianoKeyPressedEventArgs(RcxNote.CSharp5));
					break;
				case Keys.D5:
					temp(this, new PianoKeyPressedEventArgs(RcxNote.DSharp5));
					break;
				case Keys.D6:
					break;
				case Keys.D7:
					temp(this, new PianoKeyPressedEventArgs(RcxNote.FSharp5));
					break;
				case Keys.D8:
					temp(this, new PianoKeyPressedEventArgs(RcxNote.GSharp5));
					break;
				case Keys.D9:
					temp(this, new PianoKeyPressedEventArgs(RcxNote.ASharp5));
					break;
				case Keys.OemMinus:
					temp(this, new PianoKeyPressedEventArgs(RcxNote.CSharp6));
					break;
				case Keys.Oemplus:
					temp(this, new PianoKeyPressedEventArgs(RcxNote.DSharp6));
					break;

				case Keys.M:
					break;
				case Keys.K:
					break;
				case Keys.S:
					break;
				case Keys.L:
					break;
				case Keys.OemPipe:
					break;
				case Keys.Z:
					break;
				case Keys.X:
					break;
				case Keys.C:
					break;
				case Keys.V:
					break;
				case Keys.B:
					break;
				case Keys.Oemcomma:
					break;
				case Keys.OemPeriod:
					break;
			}
		}

		/// <summary>
		/// Paint derives every size from Width and Height, so the whole control must be redrawn
		/// after a resize.
		/// </summary>
		private void PianoControl_Resize(object sender, System.EventArgs e) {
			this.Invalidate(); // Causes a repaint message to be queued up
		}

	}
}
