/*
 * A Windows Forms remote control that drives two RCX motors from the arrow keys. The key handlers
 * only set or clear four held-key flags. The form's timer polls those flags on each tick, picks
 * target powers for MotorA and MotorC, and shows the matching one of eight arrow images. The
 * constructor must create the controls before ShowArrow runs, and must create _rcx before the
 * first tick reads it.
 */
using System;
using System.Drawing;
using System.ComponentModel;
using System.Windows.Forms;
using EVRITRO.LegoRcx;

namespace EVRITRO.LegoRcx.RemoteControlSampleJS
{
    public class RemoteControlForm : System.Windows.Forms.Form
    {
        /// <summary>
        /// The eight arrow boxes, of which ShowArrow leaves at most one visible; label1 is never
        /// hidden.
        /// </summary>
        private System.Windows.Forms.PictureBox _downRightPictureBox;
        private System.Windows.Forms.PictureBox _upRightPictureBox;
        private System.Windows.Forms.PictureBox _upLeftPictureBox;
        private System.Windows.Forms.PictureBox _downLeftPictureBox;
        private System.Windows.Forms.PictureBox _upPictureBox;
        private System.Windows.Forms.Label label1;
        private System.Windows.Forms.PictureBox _downPictureBox;
        private System.Windows.Forms.PictureBox _leftPictureBox;
        private System.Windows.Forms.PictureBox _rightPictureBox;
        private System.Windows.Forms.Timer _timer;
        private System.ComponentModel.IContainer components;
        /// <summary>
        /// The tick handler reads MotorA.Power and MotorC.Power back from this object to decide
        /// whether anything needs to change.
        /// </summary>
        private Rcx _rcx;
        private int _rcxPower;
        /// <summary>
        /// Set by the key handlers and read by the timer. True while that arrow key is held.
        /// </summary>
        private bool _leftDown;
        private bool _rightDown;
        private bool _upDown;
        private bool _downDown;

        public RemoteControlForm()
        {
            // Drive power. The sign selects direction, so reverse uses -_rcxPower.
            this._rcxPower = 8;
            this._leftDown = false;
            this._rightDown = false;
            this._upDown = false;
            this._downDown = false;
            this.InitializeComponent();

            // The timer is already enabled, but Windows Forms timer ticks arrive through the
            // message loop, which starts only in Application.Run, after this constructor returns.
            this._rcx = new Rcx();
            // Must follow InitializeComponent, since ShowArrow uses the picture boxes it creates.
            this.ShowArrow(null);
        }

        protected override void Dispose(bool disposing)
        {
            // The timer is owned by components, so disposing it here also stops the ticks.
            if (disposing && this.components != null)
                this.components.Dispose();
            base.Dispose(disposing);
        }

        /// <summary>
        /// Each image is loaded from the form's resources under the key "&lt;field name&gt;.Image",
        /// so renaming a field also needs the resource key renamed. Setting KeyPreview lets the
        /// form's KeyDown and KeyUp fire even when a child control has focus.
        /// </summary>
        private void InitializeComponent()
        {
            this.components = new System.ComponentModel.Container();
            System.Resources.ResourceManager resources =
                new System.Resources.ResourceManager(typeof(EVRITRO.LegoRcx.
                   RemoteControlSampleJS.RemoteControlForm));
            this._downRightPictureBox = new System.Windows.Forms.PictureBox();
            this._upRightPictureBox = new System.Windows.Forms.PictureBox();
            this._upLeftPictureBox = new System.Windows.Forms.PictureBox();
            this._downLeftPictureBox = new System.Windows.Forms.PictureBox();
            this._upPictureBox = new System.Windows.Forms.PictureBox();
            this.label1 = new System.Windows.Forms.Label();
            this._downPictureBox = new System.Windows.Forms.PictureBox();
            this._leftPictureBox = new System.Windows.Forms.PictureBox();
            this._rightPictureBox = new System.Windows.Forms.PictureBox();
            this._timer = new System.Windows.Forms.Timer(this.components);
            this.SuspendLayout();
            // _downRightPictureBox
            this._downRightPictureBox.Image = ((System.Drawing.Image)(resources.
                GetObject("_downRightPictureBox.Image")));
            this._downRightPictureBox.Location = new System.Drawing.Point(
                163, 171);
            this._downRightPictureBox.Name = "_downRightPictureBox";
            this._downRightPictureBox.Size = new System.Drawing.Size(56, 56);
            this._downRightPictureBox.TabIndex = 8;
            this._downRightPictureBox.TabStop = false;
            // _upRightPictureBox
            this._upRightPictureBox.Image = ((System.Drawing.Image)(resources.
                GetObject("_upRightPictureBox.Image")));
            this._upRightPictureBox.Location = new System.Drawing.Point(163,
                88);
            this._upRightPictureBox.Name = "_upRightPictureBox";
            this._upRightPictureBox.Size = new System.Drawing.Size(56, 56);
            this._upRightPictureBox.TabIndex = 7;
            this._upRightPictureBox.TabStop = false;
            // _upLeftPictureBox
            this._upLeftPictureBox.Image = ((System.Drawing.Image)(resources.
                GetObject("_upLeftPictureBox.Image")));
            this._upLeftPictureBox.Location = new System.Drawing.Point(80,
                88);
            this._upLeftPictureBox.Name = "_upLeftPictureBox";
            this._upLeftPictureBox.Size = new System.Drawing.Size(56, 56);
            this._upLeftPictureBox.TabIndex = 10;
            this._upLeftPictureBox.TabStop = false;
            // _downLeftPictureBox
            this._downLeftPictureBox.Image = ((System.Drawing.Image)(resources.
                GetObject("_downLeftPictureBox.Image")));
            this._downLeftPictureBox.Location = new System.Drawing.Point(79,
                171);
            this._downLeftPictureBox.Name = "_downLeftPictureBox";
            this._downLeftPictureBox.Size = new System.Drawing.Size(56, 56);
            this._downLeftPictureBox.TabIndex = 9;
            this._downLeftPictureBox.TabStop = false;
            // _upPictureBox
            this._upPictureBox.Image = ((System.Drawing.Image)(resources.GetObject(
                "_upPictureBox.Image")));
            this._upPictureBox.Location = new System.Drawing.Point(123, 73);
            this._upPictureBox.Name = "_upPictureBox";
            this._upPictureBox.Size = new System.Drawing.Size(52, 52);
            this._upPictureBox.TabIndex = 6;
            this._upPictureBox.TabStop = false;
            // label1
            this.label1.Location = new System.Drawing.Point(92, 28);
            this.label1.Name = "label1";
            this.label1.Size = new System.Drawing.Size(112, 40);
            this.label1.TabIndex = 2;
            this.label1.Text =
                "Use the arrow keys on the keyboard to control the RCX.";
            // _downPictureBox
            this._downPictureBox.Image = ((System.Drawing.Image)(resources.
                GetObject("_downPictureBox.Image")));
            this._downPictureBox.Location = new System.Drawing.Point(123, 
                190);
            this._downPictureBox.Name = "_downPictureBox";
            this._downPictureBox.Size = new System.Drawing.Size(52, 52);
            this._downPictureBox.TabIndex = 3;
            this._downPictureBox.TabStop = false;
            // _leftPictureBox
            this._leftPictureBox.Image = ((System.Drawing.Image)(resources.
                GetObject("_leftPictureBox.Image")));
            this._leftPictureBox.Location = new System.Drawing.Point(64, 
                132);
            this._leftPictureBox.Name = "_leftPictureBox";
            this._leftPictureBox.Size = new System.Drawing.Size(52, 52);
            this._leftPictureBox.TabIndex = 5;
            this._leftPictureBox.TabStop = false;
            // _rightPictureBox
            this._rightPictureBox.Image = ((System.Drawing.Image)(resources.
                GetObject("_rightPictureBox.Image")));
            this._rightPictureBox.Location = new System.Drawing.Point(181, 
                131);
            this._rightPictureBox.Name = "_rightPictureBox";
            this._rightPictureBox.Size = new System.Drawing.Size(52, 52);
            this._rightPictureBox.TabIndex = 4;
            this._rightPictureBox.TabStop = false;
            // _timer
            this._timer.Enabled = true;
            this._timer.Tick += new System.EventHandler(this._timer_Tick);
            // this
            this.AutoScaleBaseSize = new System.Drawing.Size(5, 13);
            this.BackColor = System.Drawing.Color.White;
            this.ClientSize = new System.Drawing.Size(297, 271);
            this.Controls.Add(this._downRightPictureBox);
            this.Controls.Add(this._upRightPictureBox);
            this.Controls.Add(this._upLeftPictureBox);
            this.Controls.Add(this._downLeftPictureBox);
            this.Controls.Add(this._upPictureBox);
            this.Controls.Add(this.label1);
            this.Controls.Add(this._downPictureBox);
            this.Controls.Add(this._leftPictureBox);
            this.Controls.Add(this._rightPictureBox);
            this.KeyPreview = true;
            this.Name = "RemoteControlForm";
            this.Text = "RCX Remote Control";
            this.KeyDown += new System.Windows.Forms.KeyEventHandler(
                this.RemoteControlForm_KeyDown);
            this.KeyUp += new System.Windows.Forms.KeyEventHandler(this.
                RemoteControlForm_KeyUp);
            this.ResumeLayout(false);
        }

        /// <summary>
        /// Windows Forms needs the UI thread in single-threaded apartment mode.
        /// </summary>
        [STAThread]
        public static void Main(String[] args)
        {
            // Runs the message loop until the form closes; timer ticks and key events are all
            // handled on this thread.
            System.Windows.Forms.Application.Run(
                new RemoteControlForm());
        }

        /// <summary>
        /// Only records which arrow is held; the motors change on the next timer tick. Key
        /// auto-repeat just sets the flag again.
        /// </summary>
        private void RemoteControlForm_KeyDown(
            object sender,
            System.Windows.Forms.KeyEventArgs e)
        {
            // Keys other than the four arrows are ignored. Holding two arrows sets two flags,
            // because each press sets only its own flag.
            if (e.KeyCode.Equals(System.Windows.Forms.Keys.Up))
                this._upDown = true;
            else if (e.KeyCode.Equals(System.Windows.Forms.Keys.Down))
                this._downDown = true;
            else if (e.KeyCode.Equals(System.Windows.Forms.Keys.Left))
                this._leftDown = true;
            else if (e.KeyCode.Equals(System.Windows.Forms.Keys.Right))
                this._rightDown = true;
        }

        /// <summary>
        /// Clears the flag for the released key. Once no arrow is held, the next tick stops the
        /// motors.
        /// </summary>
        private void RemoteControlForm_KeyUp(
            object sender,
            System.Windows.Forms.KeyEventArgs e)
        {
            // Releasing one arrow leaves the others set. For example, letting go of Left while Up
            // is still held switches from up-left to straight up on the next tick.
            if (e.KeyCode.Equals(System.Windows.Forms.Keys.Up))
                this._upDown = false;
            else if (e.KeyCode.Equals(System.Windows.Forms.Keys.Down))
                this._downDown = false;
            else if (e.KeyCode.Equals(System.Windows.Forms.Keys.Left))
                this._leftDown = false;
            else if (e.KeyCode.Equals(System.Windows.Forms.Keys.Right))
                this._rightDown = false;
        }

        /// <summary>
        /// Hides all eight arrows, then shows the one matching pictureBox. Passing null matches no
        /// control, so every arrow stays hidden.
        /// </summary>
        private void ShowArrow(
            System.Windows.Forms.PictureBox pictureBox)
        {
            this._downRightPictureBox.Hide();
            this._upRightPictureBox.Hide();
            this._upLeftPictureBox.Hide();
            this._downLeftPictureBox.Hide();
            this._upPictureBox.Hide();
            this._downPictureBox.Hide();
            this._leftPictureBox.Hide();
            this._rightPictureBox.Hide();

            // Matching is by reference against the form's top-level controls, so a picture box not
            // added to Controls would never be shown.
            for (int i = 0; i < this.Controls.Count; i++)
            {
                System.Windows.Forms.Control control =
                    this.Controls[i];
                if (control == pictureBox)
                    control.Show();
            }
        }

        /// <summary>
        /// Runs on each timer tick and turns the held-key flags into motor settings. Up takes
        /// priority over down, and left over right, so conflicting keys resolve to the first match.
        /// Each branch writes only when a motor differs from its target, so holding a key does not
        /// resend the same power or redraw the arrow on every tick.
        /// </summary>
        private void _timer_Tick(object sender, System.EventArgs e)
        {
            // Example with _rcxPower at 8, holding Up and Right: the first tick sets A to 8 and C
            // to 0 and shows the up-right arrow. On later ticks the check finds both motors
            // already match, so nothing is written.
            if (this._upDown)
            {
                if (this._leftDown)
                {
                    // Up with left stops MotorA and drives MotorC forward, so the robot turns
                    // while moving ahead.
                    if (this._rcx.MotorA.Power != 0 ||
                        this._rcx.MotorC.Power != this._rcxPower)
                    {
                        this.ShowArrow(this._upLeftPictureBox);
                        this._rcx.MotorA.Power = 0;
                        this._rcx.MotorC.Power = this._rcxPower;
                    }
                }
                else if (this._rightDown)
                {
                    // Up-right mirrors up-left: MotorA drives forward and MotorC stops.
                    if (this._rcx.MotorA.Power != this._rcxPower ||
                        this._rcx.MotorC.Power != 0)
                    {
                        this.ShowArrow(this._upRightPictureBox);
                        this._rcx.MotorA.Power = this._rcxPower;
                        this._rcx.MotorC.Power = 0;
                    }
                }
                else
                {
                    if (this._rcx.MotorA.Power != this._rcxPower ||
                        this._rcx.MotorC.Power != this._rcxPower)
                    {
                        // The arrow is updated before the motors, so it appears even if a power
                        // write throws.
                        this.ShowArrow(this._upPictureBox);
                        this._rcx.MotorA.Power = this._rcxPower;
                        this._rcx.MotorC.Power = this._rcxPower;
                    }
                }

                // Returning here skips the down, left and right checks, so Up and Down held
                // together act as Up alone.
                return;
            }

            // Down mirrors the Up block with negated power. For example, down-left leaves A at 0
            // and sets C to -8.
            if (this._downDown)
            {
                if (this._leftDown)
                {
                    if (this._rcx.MotorA.Power != 0 ||
                        this._rcx.MotorC.Power != -this._rcxPower)
                    {
                        this.ShowArrow(this._downLeftPictureBox);
                        this._rcx.MotorA.Power = 0;
                        this._rcx.MotorC.Power = -this._rcxPower;
                    }
                }
                else if (this._rightDown)
                {
                    // Down-right reverses MotorA and stops MotorC.
                    if (this._rcx.MotorA.Power != -this._rcxPower ||
                        this._rcx.MotorC.Power != 0)
                    {
                        this.ShowArrow(this._downRightPictureBox);
                        this._rcx.MotorA.Power = -this._rcxPower;
                        this._rcx.MotorC.Power = 0;
                    }
                }
                else
                {
                    // Both motors at -_rcxPower drive straight back.
                    if (this._rcx.MotorA.Power != -this._rcxPower ||
                        this._rcx.MotorC.Power != -this._rcxPower)
                    {
                        this.ShowArrow(this._downPictureBox);
                        this._rcx.MotorA.Power = -this._rcxPower;
                        this._rcx.MotorC.Power = -this._rcxPower;
                    }
                }

                // Returning keeps Left or Right alone from overriding a held Down.
                return;
            }

            // Reached only when neither Up nor Down is held, so a lone Left or Right gives a
            // pivot, not a forward turn.
            if (this._leftDown)
            {
                // Left alone runs the motors in opposite directions, e.g. A at -8 and C at 8, so
                // the robot pivots in place.
                if (this._rcx.MotorA.Power != -this._rcxPower ||
                    this._rcx.MotorC.Power != this._rcxPower)
                {
                    this.ShowArrow(this._leftPictureBox);
                    this._rcx.MotorA.Power = -this._rcxPower;
                    this._rcx.MotorC.Power = this._rcxPower;
                }

                return;
            }

            // Right alone is the mirror of Left alone: A at 8 and C at -8, turning the other way
            // in place.
            if (this._rightDown)
            {
                if (this._rcx.MotorA.Power != this._rcxPower ||
                    this._rcx.MotorC.Power != -this._rcxPower)
                {
                    this.ShowArrow(this._rightPictureBox);
                    this._rcx.MotorA.Power = this._rcxPower;
                    this._rcx.MotorC.Power = -this._rcxPower;
                }

                return;
            }

            // With no arrow held, both motors are stopped once and every arrow is hidden.
            if (this._rcx.MotorA.Power != 0 || this._rcx.MotorC.Power != 0)
            {
                // Passing null hides every arrow. This block writes only when a motor is still
                // nonzero, so idle ticks send nothing to the RCX.
                this.ShowArrow(null);
                this._rcx.MotorA.Power = 0;
                this._rcx.MotorC.Power = 0;
            }
        }
    }
}
