/*
 * Shows a window filled by a PianoControl and turns each note the control reports into a tone
 * request on an Rcx object.
 */
namespace EVRITRO.LegoRcx.MusicSampleJS
{
	using System;
	using System.Drawing;
	using System.ComponentModel;
	using System.Windows.Forms;

	public class MusicForm : System.Windows.Forms.Form
	{
		private System.ComponentModel.Container components;
		private PianoControl _pianoControl;
		private Rcx _rcx;

		[STAThread]
		public static void Main(String[] args)
		{
			Application.Run(new MusicForm());
		}

		/// <summary>
		/// InitializeComponent must run before the subscription below because it is what creates
		/// _pianoControl.
		/// </summary>
		public MusicForm()
		{
			//
			// Required for Windows Form Designer support
			//
			InitializeComponent();

			// Create a new RCX instance
			_rcx = new Rcx();

			// Attach a handler to PianoKeyPressed
			_pianoControl.PianoKeyPressed += new PianoKeyPressedEventHandler(this._pianoControl_PianoKeyPressed);
		}

		/// <summary>
		/// Clean up any resources being used.
		/// </summary>
		protected override void Dispose( bool disposing )
		{
			if( disposing )
			{
				if(components != null)
				{
					components.Dispose();
				}
			}
			base.Dispose( disposing );
		}

		private void InitializeComponent()
		{
			this._pianoControl = new LegoRcx.MusicSampleJS.PianoControl();
			this.SuspendLayout();
			// 
			// _pianoControl
			// 
			this._pianoControl.Dock = System.Windows.Forms.DockStyle.Fill;
			this._pianoControl.Location = new System.Drawing.Point(0, 0);
			this._pianoControl.Name = "_pianoControl";
			this._pianoControl.Size = new System.Drawing.Size(896, 70);
			this._pianoControl.TabIndex = 0;
			// 
			// MusicForm
			// 
			this.AutoScaleBaseSize = new System.Drawing.Size(5, 13);
			this.ClientSize = new System.Drawing.Size(896, 70);
			this.Controls.Add(this._pianoControl);
			this.Name = "MusicForm";
			this.Text = "MusicForm";
			this.ResumeLayout(false);

		}

		private void _pianoControl_PianoKeyPressed(object sender, LegoRcx.MusicSampleJS.PianoKeyPressedEventArgs e)
		{
			// RcxNoteConverter turns the pressed note into the frequency passed to PlayTone,
			// together with the fixed value 20.
			_rcx.PlayTone(RcxNoteConverter.ConvertToFrequency(e.Key), 20);
		}
	}
}
