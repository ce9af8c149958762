using System.Drawing;
using System.ComponentModel;
using System.Windows.Forms;

namespace EVRITRO.LegoRcx.MusicSampleCS
{
	public class MusicForm : System.Windows.Forms.Form
	{
		private PianoControl _pianoControl;
		private Rcx _rcx = null;

		public static void Main()
		{
			Application.Run(new MusicForm());
		}

		/// <summary>
		/// Required designer variable.
		/// </summary>
		private System.ComponentModel.Container components = null;

		public MusicForm()
		{
			//
			// Required for Windows Form Designer support
			//
			InitializeComponent();
			// The robot brick link is created once and reused for every note.
			_rcx = new Rcx();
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

		#region Windows Form Designer generated code
		/// <summary>
		/// Required method for Designer support - do not modify
		/// the contents of this method with the code editor.
		/// </summary>
		private void InitializeComponent() {
			this._pianoControl = new EVRITRO.LegoRcx.MusicSampleCS.PianoControl();
			this.SuspendLayout();
			// 
			// _pianoControl
			// 
			this._pianoControl.BackColor = System.Drawing.Color.White;
			this._pianoControl.Dock = System.Windows.Forms.DockStyle.Fill;
			this._pianoControl.Location = new System.Drawing.Point(0, 0);
			this._pianoControl.Name = "_pianoControl";
			this._pianoControl.Size = new System.Drawing.Size(896, 70);
			this._pianoControl.TabIndex = 2;
			this._pianoControl.PianoKeyPressed += new PianoKeyPressedEventHandler(_pianoControl_PianoKeyPressed);
			// 
			// MusicForm
			// 
			this.AutoScaleBaseSize = new System.Drawing.Size(5, 13);
			this.ClientSize = new System.Drawing.Size(896, 70);
			this.Controls.Add(this._pianoControl);
			this.Name = "MusicForm";
			this.Text = "RCX Piano";
			this.ResumeLayout(false);

		}
		#endregion

		private void _pianoControl_PianoKeyPressed(object sender, PianoKeyPressedEventArgs e) {
			// Plays the pressed note's frequency for a short fixed duration of 20 in the units
			// PlayTone takes.
			_rcx.PlayTone(RcxNoteConverter.ConvertToFrequency(e.Key), 20);
		}
	}
}
