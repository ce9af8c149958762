/*
 * Draws a piano keyboard of 52 white keys scaled to the control's size, and raises PianoKeyPressed
 * with an RcxNote when a key is clicked or one of a fixed set of computer keys is pressed.
 * Painting and hit testing share one geometry: white keys are Width/52 wide, and a black key
 * covers the right third of one white key and the left third of the next, down to three quarters
 * of the height. A click becomes a note name that is parsed into RcxNote, and a resize forces a
 * repaint so the drawing follows the new size.
 */
namespace EVRITRO.LegoRcx.MusicSampleJS
{
	using System;
	using System.Drawing;
	using System.ComponentModel;
	using System.Windows.Forms;

	public class PianoControl : System.Windows.Forms.UserControl
	{
		private System.ComponentModel.Container components = null;

		public event PianoKeyPressedEventHandler PianoKeyPressed;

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
			this.Name = "PianoControl";
			this.Size = new System.Drawing.Size(624, 72);
			this.Resize += new System.EventHandler(this.PianoControl_Resize);
			this.Paint += new System.Windows.Forms.PaintEventHandler(this.PianoControl_Paint);
			this.KeyDown += new System.Windows.Forms.KeyEventHandler(this.PianoControl_KeyDown);
			this.MouseDown += new System.Windows.Forms.MouseEventHandler(this.PianoControl_MouseDown);

		}
		#endregion

		private void PianoControl_Paint(object sender, System.Windows.Forms.PaintEventArgs e)
		{
			// The width is computed as a double so the 52 keys span the whole control without
			// integer rounding.
			float whiteKeyWidth = (float) (this.Width / 52d);

			e.Graphics.FillRectangle(Brushes.White,0,0,this.Width-1, this.Height-1);
			e.Graphics.DrawRectangle(Pens.Black,0,0,this.Width-1, this.Height-1);

			for (int i = 0; i < 52; i++) 
			{
				e.Graphics.DrawLine(Pens.Black,whiteKeyWidth*i,0,whiteKeyWidth*i,this.Height);
					
				// The last white key (i=51) is skipped because (51+5)%7 is 0, which would draw a
				// black key past the right edge.
				if (i != 51) 
				{
					// (i+5)%7 maps key 0 (A) to 5, so cases 0, 1, 3, 4 and 5 are C, D, F, G and A,
					// the letters followed by a black key, while B and E (6 and 2) get none.
					switch ((i+5)%7)
					{
						case 0:
						case 1:
						case 3:
						case 4:
						case 5:
							e.Graphics.FillRectangle(Brushes.Black, 
								whiteKeyWidth*i+whiteKeyWidth*2/3, 
								0, whiteKeyWidth*2/3, 
								this.Height*3/4);
							break;
					}
				}
			}
		}

		/// <summary>
		/// A local copy of the event lets the null check and the call see the same delegate, and
		/// with no subscribers nothing happens.
		/// </summary>
		private void PianoControl_KeyDown(object sender, KeyEventArgs e)
		{
			PianoKeyPressedEventHandler handler = this.PianoKeyPressed;
			if (handler == null)
				return;

			// The letter row from Q to ] plays white keys from A4 to E6, the number and
			// punctuation row above plays the sharps between them, and any other key is ignored.
			if (e.KeyCode.Equals(Keys.Q))
			{
				handler(this, new PianoKeyPressedEventArgs(RcxNote.A4));
			}
			else if (e.KeyCode.Equals(Keys.D2))
			{
				handler(this, new PianoKeyPressedEventArgs(RcxNote.A4Sharp));
			}
			else if (e.KeyCode.Equals(Keys.W))
			{
				handler(this, new PianoKeyPressedEventArgs(RcxNote.B4));
			}
			else if (e.KeyCode.Equals(Keys.E))
			{
				handler(this, new PianoKeyPressedEventArgs(RcxNote.C5));
			}
			else if (e.KeyCode.Equals(Keys.D4))
			{
				handler(this, new PianoKeyPressedEventArgs(RcxNote.C5Sharp));
			}
			else if (e.KeyCode.Equals(Keys.R))
			{
				handler(this, new PianoKeyPressedEventArgs(RcxNote.D5));
			}
			else if (e.KeyCode.Equals(Keys.D5))
			{
				handler(this, new PianoKeyPressedEventArgs(RcxNote.D5Sharp));
			}
			else if (e.KeyCode.Equals(Keys.T))
			{
				handler(this, new PianoKeyPressedEventArgs(RcxNote.E5));
			}
			else if (e.KeyCode.Equals(Keys.Y))
			{
				handler(this, new PianoKeyPressedEventArgs(RcxNote.F5));
			}
			else if (e.KeyCode.Equals(Keys.D7))
			{
				handler(this, new PianoKeyPressedEventArgs(RcxNote.F5Sharp));
			}
			else if (e.KeyCode.Equals(Keys.U))
			{
				handler(this, new PianoKeyPressedEventArgs(RcxNote.G5));
			}
			else if (e.KeyCode.Equals(Keys.D8))
			{
				handler(this, new PianoKeyPressedEventArgs(RcxNote.G5Sharp));
			}
			else if (e.KeyCode.Equals(Keys.I))
			{
				handler(this, new PianoKeyPressedEventArgs(RcxNote.A5));
			}
			else if (e.KeyCode.Equals(Keys.D9))
			{
				handler(this, new PianoKeyPressedEventArgs(RcxNote.A5Sharp));
			}
			else if (e.KeyCode.Equals(Keys.O))
			{
				handler(this, new PianoKeyPressedEventArgs(RcxNote.B5));
			}
			else if (e.KeyCode.Equals(Keys.P))
			{
				handler(this, new PianoKeyPressedEventArgs(RcxNote.C6));
			}
			else if (e.KeyCode.Equals(Keys.OemMinus))
			{
				handler(this, new PianoKeyPressedEventArgs(RcxNote.C6Sharp));
			}
			else if (e.KeyCode.Equals(Keys.OemOpenBrackets))
			{
				handler(this, new PianoKeyPressedEventArgs(RcxNote.D6));
			}
			else if (e.KeyCode.Equals(Keys.Oemplus))
			{
				handler(this, new PianoKeyPressedEventArgs(RcxNote.D6Sharp));
			}
			else if (e.KeyCode.Equals(Keys.OemCloseBrackets))
			{
				handler(this, new PianoKeyPressedEventArgs(RcxNote.E6));
			}
		}

		private void PianoControl_MouseDown(object sender, System.Windows.Forms.MouseEventArgs e)
		{
			double key_width = (this.Width/52d);
			// pos is the white-key index and letter_offset counts letters from A. Octave numbers
			// advance at C, which is why 5 is added. For example, pos 9 gives oct_pos 14/7=2 and
			// letter_offset 2, so the note is "C2".
			int pos = (int)(e.X/key_width);
			int oct_pos = (pos+5)/7;
			int letter_offset = pos%7;
			string note;
			int inside_key;
			// Only the upper three quarters can hit a black key, and oct_pos 8 (the last white
			// key, pos 51) has none, so both cases fall through to the plain white-key name.
			if (e.Y < this.Height*3/4 && oct_pos < 8)
			{
				// The offset within the white key is truncated to whole pixels.
				inside_key = (int)(e.X%key_width);
				// The right third overlaps the black key to the right, which exists only after A,
				// C, D, F and G (letter_offset 0, 2, 3, 5 and 6).
				if (inside_key > (key_width*2/3))
				{
					switch (letter_offset)
					{
						case 0:
						case 2:
						case 3:
						case 5:
						case 6:
							note=((char)('A'+letter_offset)).ToString()+oct_pos.ToString()+"Sharp";
							break;
						default:
							note=((char)('A'+letter_offset)).ToString()+oct_pos.ToString();
							break;
					}
				}
				else if (inside_key < (key_width*1/3))
				{
					// The left third overlaps the black key to the left, which exists before A, B,
					// D, E and G; the first key, A0, has nothing to its left and stays natural.
					if (oct_pos > 0 || letter_offset > 0)
					{
						switch (letter_offset)
						{
							case 0:
							case 1:
							case 3:
							case 4:
							case 6:
								note = ((char)('A'+letter_offset)).ToString()+oct_pos.ToString()+"Flat";
								break;
							default:
								note=((char)('A'+letter_offset)).ToString()+oct_pos.ToString();
								break;
						}
					}
					else note=((char)('A'+letter_offset)).ToString()+oct_pos.ToString();
				}
				else
					note=((char)('A'+letter_offset)).ToString()+oct_pos.ToString();
			}
			else
				note=((char)('A'+letter_offset)).ToString()+oct_pos.ToString();

			// The composed name must match an RcxNote member exactly, or Enum.Parse throws before
			// any event is raised.
			RcxNote key = (RcxNote) System.Enum.Parse(typeof(RcxNote), note);

			PianoKeyPressedEventHandler handler = this.PianoKeyPressed;
			if (handler != null)
				handler(this, new PianoKeyPressedEventArgs(key));
		}


		private void PianoControl_Resize(object sender, System.EventArgs e)
		{
			// Paint scales everything from Width and Height, so the whole control is redrawn at
			// the new size.
			this.Invalidate();
		}
	}
}
