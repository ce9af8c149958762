/*
 * Turns the arrow keys into power settings for the two motors, A and C, of an Rcx object, and
 * shows a matching arrow picture. The key handlers only set four flags. A 250 ms timer reads those
 * flags, picks one of nine motion states, and writes power only when the motors differ from that
 * state. ShowArrow keeps at most one arrow picture visible.
 */
using System;
using System.Drawing;
using System.ComponentModel;
using System.Windows.Forms;

namespace EVRITRO.LegoRcx.RemoteControlSampleCS
{
	public class RemoteControlForm : System.Windows.Forms.Form
	{
		private System.Windows.Forms.Timer _timer;
		private System.ComponentModel.IContainer components;
		private Rcx _rcx;
		private System.Windows.Forms.Label label1;
		private System.Windows.Forms.PictureBox _upPictureBox;
		private System.Windows.Forms.PictureBox _downPictureBox;
		private System.Windows.Forms.PictureBox _leftPictureBox;
		private System.Windows.Forms.PictureBox _rightPictureBox;
		private System.Windows.Forms.PictureBox _upRightPictureBox;
		private System.Windows.Forms.PictureBox _downRightPictureBox;
		private System.Windows.Forms.PictureBox _downLeftPictureBox;
		private System.Windows.Forms.PictureBox _upLeftPictureBox;

		/// <summary>
		/// Power magnitude for forward motion; reverse uses its negation, so holding down sets both
		/// motors to -8.
		/// </summary>
		int _rcxPower=8;
		/// <summary>
		/// Held-key flags, set by KeyDown, cleared by KeyUp and read only by the timer.
		/// </summary>
		bool _leftDown=false;
		bool _rightDown=false;
		bool _upDown=false;
		bool _downDown=false;

		public static void Main() 
		{
			Application.Run(new RemoteControlForm());
		}	

		public RemoteControlForm()
		{
			//
			// Required for Windows Form Designer support
			//
			InitializeComponent();
			// No picture box equals null, so every arrow starts hidden.
			ShowArrow(null);
			_rcx = new Rcx();
		}

		/// <summary>
		/// Clean up any resources being used.
		/// </summary>
		protected override void Dispose( bool disposing )
		{
			// The Rcx is disposed whether or not disposing is true.
			if(_rcx!=null)
			{
				_rcx.Dispose();
			}
			if( disposing )
			{
				if(components != null)
				{
					components.Dispose();
				}
			}
			base.Dispose( disposing );
		}


		void InitializeComponent()
		{
			this.components = new System.ComponentModel.Container();
			System.Resources.ResourceManager resources = new System.Resources.ResourceManager(typeof(RemoteControlForm));
			this._timer = new System.Windows.Forms.Timer(this.components);
			this.label1 = new System.Windows.Forms.Label();
			this._upPictureBox = new System.Windows.Forms.PictureBox();
			this._downPictureBox = new System.Windows.Forms.PictureBox();
			this._leftPictureBox = new System.Windows.Forms.PictureBox();
			this._rightPictureBox = new System.Windows.Forms.PictureBox();
			this._upRightPictureBox = new System.Windows.Forms.PictureBox();
			this._downRightPictureBox = new System.Windows.Forms.PictureBox();
			this._downLeftPictureBox = new System.Windows.Forms.PictureBox();
			this._upLeftPictureBox = new System.Windows.Forms.PictureBox();
			this.SuspendLayout();
			// 
			// _timer
			// 
			this._timer.Enabled = true;
			this._timer.Interval = 250;
			this._timer.Tick += new System.EventHandler(this._timer_Tick);
			// 
			// label1
			// 
			this.label1.Location = new System.Drawing.Point(88, 16);
			this.label1.Name = "label1";
			this.label1.Size = new System.Drawing.Size(112, 40);
			this.label1.TabIndex = 0;
			this.label1.Text = "Use the arrow keys on the keyboard to control the RCX.";
			// 
			// _upPictureBox
			// 
			this._upPictureBox.Image = ((System.Drawing.Image)(resources.GetObject("_upPictureBox.Image")));
			this._upPictureBox.Location = new System.Drawing.Point(119, 61);
			this._upPictureBox.Name = "_upPictureBox";
			this._upPictureBox.Size = new System.Drawing.Size(52, 52);
			this._upPictureBox.TabIndex = 1;
			this._upPictureBox.TabStop = false;
			// 
			// _downPictureBox
			// 
			this._downPictureBox.Image = ((System.Drawing.Image)(resources.GetObject("_downPictureBox.Image")));
			this._downPictureBox.Location = new System.Drawing.Point(119, 178);
			this._downPictureBox.Name = "_downPictureBox";
			this._downPictureBox.Size = new System.Drawing.Size(52, 52);
			this._downPictureBox.TabIndex = 1;
			this._downPictureBox.TabStop = false;
			// 
			// _leftPictureBox
			// 
			this._leftPictureBox.Image = ((System.Drawing.Image)(resources.GetObject("_leftPictureBox.Image")));
			this._leftPictureBox.Location = new System.Drawing.Point(60, 120);
			this._leftPictureBox.Name = "_leftPictureBox";
			this._leftPictureBox.Size = new System.Drawing.Size(52, 52);
			this._leftPictureBox.TabIndex = 1;
			this._leftPictureBox.TabStop = false;
			// 
			// _rightPictureBox
			// 
			this._rightPictureBox.Image = ((System.Drawing.Image)(resources.GetObject("_rightPictureBox.Image")));
			this._rightPictureBox.Location = new System.Drawing.Point(177, 119);
			this._rightPictureBox.Name = "_rightPictureBox";
			this._rightPictureBox.Size = new System.Drawing.Size(52, 52);
			this._rightPictureBox.TabIndex = 1;
			this._rightPictureBox.TabStop = false;
			// 
			// _upRightPictureBox
			// 
			this._upRightPictureBox.Image = ((System.Drawing.Image)(resources.GetObject("_upRightPictureBox.Image")));
			this._upRightPictureBox.Location = new System.Drawing.Point(159, 76);
			this._upRightPictureBox.Name = "_upRightPictureBox";
			this._upRightPictureBox.Size = new System.Drawing.Size(56, 56);
			this._upRightPictureBox.TabIndex = 1;
			this._upRightPictureBox.TabStop = false;
			// 
			// _downRightPictureBox
			// 
			this._downRightPictureBox.Image = ((System.Drawing.Image)(resources.GetObject("_downRightPictureBox.Image")));
			this._downRightPictureBox.Location = new System.Drawing.Point(159, 159);
			this._downRightPictureBox.Name = "_downRightPictureBox";
			this._downRightPictureBox.Size = new System.Drawing.Size(56, 56);
			this._downRightPictureBox.TabIndex = 1;
			this._downRightPictureBox.TabStop = false;
			// 
			// _downLeftPictureBox
			// 
			this._downLeftPictureBox.Image = ((System.Drawing.Image)(resources.GetObject("_downLeftPictureBox.Image")));
			this._downLeftPictureBox.Location = new System.Drawing.Point(75, 159);
			this._downLeftPictureBox.Name = "_downLeftPictureBox";
			this._downLeftPictureBox.Size = new System.Drawing.Size(56, 56);
			this._downLeftPictureBox.TabIndex = 1;
			this._downLeftPictureBox.TabStop = false;
			// 
			// _upLeftPictureBox
			// 
			this._upLeftPictureBox.Image = ((System.Drawing.Image)(resources.GetObject("_upLeftPictureBox.Image")));
			this._upLeftPictureBox.Location = new System.Drawing.Point(76, 76);
			this._upLeftPictureBox.Name = "_upLeftPictureBox";
			this._upLeftPictureBox.Size = new System.Drawing.Size(56, 56);
			this._upLeftPictureBox.TabIndex = 1;
			this._upLeftPictureBox.TabStop = false;
			// 
			// RemoteControlForm
			// 
			this.AutoScaleBaseSize = new System.Drawing.Size(5, 13);
			this.BackColor = System.Drawing.Color.White;
			this.ClientSize = new System.Drawing.Size(299, 273);
			this.Controls.Add(this._downRightPictureBox);
			this.Controls.Add(this._upRightPictureBox);
			this.Controls.Add(this._upLeftPictureBox);
			this.Controls.Add(this._downLeftPictureBox);
			this.Controls.Add(this._upPictureBox);
			this.Controls.Add(this.label1);
			this.Controls.Add(this._downPictureBox);
			this.Controls.Add(this._leftPictureBox);
			this.Controls.Add(this._rightPictureBox);
			this.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle;
			this.KeyPreview = true;
			this.Name = "RemoteControlForm";
			this.Text = "RCX Remote Control";
			this.TransparencyKey = System.Drawing.Color.Magenta;
			this.KeyDown += new System.Windows.Forms.KeyEventHandler(this.RemoteControlForm_KeyDown);
			this.KeyUp += new System.Windows.Forms.KeyEventHandler(this.RemoteControlForm_KeyUp);
			this.ResumeLayout(false);

		}
		private void RemoteControlForm_KeyDown(object sender, System.Windows.Forms.KeyEventArgs e)
		{
			// KeyPreview is true, so the form sees arrow keys before the focused control; other
			// keys are ignored.
			switch(e.KeyCode)
			{
				case Keys.Up:
					_upDown=true;
					break;
				case Keys.Down:
					_downDown=true;
					break;
				case Keys.Left:
					_leftDown=true;
					break;
				case Keys.Right:
					_rightDown=true;
					break;
			}
		}
		private void RemoteControlForm_KeyUp(object sender, System.Windows.Forms.KeyEventArgs e)
		{
			switch(e.KeyCode)
			{
				case Keys.Up:
					_upDown=false;
					break;
				case Keys.Down:
					_downDown=false;
					break;
				case Keys.Left:
					_leftDown=false;
					break;
				case Keys.Right:
					_rightDown=false;
					break;
			}
		}
		void ShowArrow(PictureBox pictureBox)
		{
			// Only PictureBox controls are touched, so the label stays visible.
			foreach(Control c in Controls)
			{
				if(c is PictureBox)
				{
					if(c==pictureBox)
					{
						c.Show();
					}
					else
					{
						c.Hide();
					}
				}
			}
		}
		/// <summary>
		/// Up takes priority over down, and either one over left or right alone. A diagonal holds
		/// one motor at 0 to pivot, so up+left gives A=0, C=8. A bare left or right spins in place,
		/// so left gives A=-8, C=8.
		/// </summary>
		private void _timer_Tick(object sender, System.EventArgs e)
		{
			if(_upDown)
			{
				if(_leftDown)
				{
					// Each branch writes power and redraws only when a motor's power differs from
					// the target, so a held key does not resend every tick.
					if(_rcx.MotorA.Power!=0 || _rcx.MotorC.Power!=_rcxPower)
					{
						ShowArrow(_upLeftPictureBox);
						_rcx.MotorA.Power=0;
						_rcx.MotorC.Power=_rcxPower;
					}
				}
				else if(_rightDown)
				{
					if(_rcx.MotorA.Power!=_rcxPower || _rcx.MotorC.Power!=0)
					{
						ShowArrow(_upRightPictureBox);
						_rcx.MotorA.Power=_rcxPower;
						_rcx.MotorC.Power=0;
					}
				}
				else
				{
					if(_rcx.MotorA.Power!=_rcxPower || _rcx.MotorC.Power!=_rcxPower)
					{
						ShowArrow(_upPictureBox);
						_rcx.MotorA.Power=_rcxPower;
						_rcx.MotorC.Power=_rcxPower;
					}
				}
			}
			else if(_downDown)
			{
				if(_leftDown)
				{
					if(_rcx.MotorA.Power!=0 || _rcx.MotorC.Power!=-_rcxPower)
					{
						ShowArrow(_downLeftPictureBox);
						_rcx.MotorA.Power=0;
						_rcx.MotorC.Power=-_rcxPower;
					}
				}
				else if(_rightDown)
				{
					if(_rcx.MotorA.Power!=-_rcxPower || _rcx.MotorC.Power!=0)
					{
						ShowArrow(_downRightPictureBox);
						_rcx.MotorA.Power=-_rcxPower;
						_rcx.MotorC.Power=0;
					}
				}
				else
				{
					if(_rcx.MotorA.Power!=-_rcxPower || _rcx.MotorC.Power!=-_rcxPower)
					{
						ShowArrow(_downPictureBox);
						_rcx.MotorA.Power=-_rcxPower;
						_rcx.MotorC.Power=-_rcxPower;
					}
				}
			}
			else if(_leftDown)
			{
				if(_rcx.MotorA.Power!=-_rcxPower || _rcx.MotorC.Power!=_rcxPower)
				{
					ShowArrow(_leftPictureBox);
					_rcx.MotorA.Power=-_rcxPower;
					_rcx.MotorC.Power=_rcxPower;
				}
			}
			else if(_rightDown)
			{
				if(_rcx.MotorA.Power!=_rcxPower || _rcx.MotorC.Power!=-_rcxPower)
				{
					ShowArrow(_rightPictureBox);
					_rcx.MotorA.Power=_rcxPower;
					_rcx.MotorC.Power=-_rcxPower;
				}
			}
			else
			{
				// With no arrow held, both motors stop and all arrows hide.
				if(_rcx.MotorA.Power!=0 || _rcx.MotorC.Power!=0)
				{
					ShowArrow(null);
					_rcx.MotorA.Power=0;
					_rcx.MotorC.Power=0;
				}
			}
		}
	}
}
