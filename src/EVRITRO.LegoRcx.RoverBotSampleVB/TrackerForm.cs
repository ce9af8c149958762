/*
 * Draws a rover's estimated path by dead reckoning from its motor powers. A timer that fires every
 * 200 ms reads MotorA and MotorC power from the shared Rcx. It turns the heading by an amount
 * scaled from their difference and moves the current point by their mean absolute power along that
 * heading. Each segment is drawn onto an off-screen bitmap, and DrawScreen copies that bitmap to
 * the window and adds a red arrowhead at the current point. The form disposes the Rcx it is given.
 */
using System;
using System.ComponentModel;
using System.Diagnostics;
using System.Drawing;
using System.Runtime.CompilerServices;
using System.Windows.Forms;

namespace EVRITRO.LegoRcx.RoverBotSampleVB
{
public class TrackerForm : Form {
    #region "Fields"

    private Bitmap _trackedBitmap;

    private Graphics _trackedGraphics;

    private Graphics _screenGraphics;

    private Point _currentPoint;

    private Point _oldPoint;

    private Rcx _rcx;

    private double _speedPerNotch;

    private double _angle;

    private bool _updateArrow;

    private Point _oldArrowSide1;

    private Point _oldArrowSide2;

    private IContainer components;

    private Timer __timer;

    /// <summary>
    /// The Rcx passed to the constructor is disposed here even when disposing is false, so the
    /// caller must not use it after the form is disposed.
    /// </summary>
    protected override void Dispose(bool disposing) {
        if (_rcx != null) {
            _rcx.Dispose();
        }
        if (disposing) {
            if (components != null) components.Dispose();
            _screenGraphics.Dispose();
            _trackedGraphics.Dispose();
            _trackedBitmap.Dispose();
        }
        base.Dispose(disposing);
    }
    
    #endregion

    #region "Properties"

    /// <summary>
    /// The setter moves the Tick handler from the old timer to the new one, so the assignment in
    /// InitializeComponent is what connects _timer_Tick.
    /// </summary>
    internal virtual Timer _timer {
        get {
            return __timer;
        }
        [MethodImpl(MethodImplOptions.Synchronized)] 
        set {
            if (__timer != null) {
                __timer.Tick -= _timer_Tick;
            }
            __timer = value;
            if (__timer != null) {
                __timer.Tick += _timer_Tick;
            }
        }
    }

    #endregion

    #region "Methods"

    /// <summary>
    /// InitializeComponent must run first: it sets ClientSize to 672x486, which sizes the bitmap
    /// and puts the start point at (336, 243).
    /// </summary>
    public TrackerForm(Rcx rcx) {
        InitializeComponent();

        _rcx = rcx;
        // The path is drawn onto an off-screen bitmap the size of the window, which DrawScreen
        // copies to the window.
        _trackedBitmap = new Bitmap(ClientSize.Width, ClientSize.Height);
        _trackedGraphics = Graphics.FromImage(_trackedBitmap);
        _screenGraphics = CreateGraphics();
        _currentPoint = new Point(ClientSize.Width / 2, ClientSize.Height / 2);
        // Degrees of heading per notch of power difference on each tick.
        _speedPerNotch = 1.0;
    }

    [DebuggerStepThrough()]
    private void InitializeComponent() {
        components = new System.ComponentModel.Container();
        _timer = new Timer(components);

        _timer.Enabled = true;
        _timer.Interval = 200;

        AutoScaleBaseSize = new System.Drawing.Size(5, 13);
        BackColor = System.Drawing.Color.White;
        ClientSize = new System.Drawing.Size(672, 486);
        Name = "TrackerForm";
        Text = "TrackerForm";
    }

    /// <summary>
    /// Clearing and recopying the bitmap wipes the previous arrowhead, so only the path stays on
    /// screen between calls.
    /// </summary>
    public void DrawScreen() {
        _screenGraphics.Clear(Color.White);
        _screenGraphics.DrawImage(_trackedBitmap, 0, 0);

        if (_updateArrow) {
            DrawArrowVector();
        }
    }

    private void TrackerForm_Paint(object sender, PaintEventArgs e) {

    }

    private void _timer_Tick(object sender, EventArgs e) {
        int motorAPower = _rcx.MotorA.Power;
        int motorCPower = _rcx.MotorC.Power;

        if (_rcx.MotorA.Power == 0) motorAPower = 0;
        if (_rcx.MotorC.Power == 0) motorCPower = 0;

        // With each power in -8..8 the difference lies in -16..16; for example A=8, C=-8 gives
        // -16.
        var power = motorCPower - motorAPower;
        if (power != 0) {
            double angleChange = 0.0;

            // The offset of 16 maps the difference onto cases 0..32, and each pair of differences
            // shares one notch: -16 and -15 give -8, and 1 and 2 give 1. Case 16 is not needed
            // because a zero difference skips this block. A difference outside -16..16 throws.
            switch (power + 16) {
                case 0:
                    angleChange = -8 * _speedPerNotch;
                    break;
                case 1:
                    angleChange = -8 * _speedPerNotch;
                    break;
                case 2:
                    angleChange = -7 * _speedPerNotch;
                    break;
                case 3:
                    angleChange = -7 * _speedPerNotch;
                    break;
                case 4:
                    angleChange = -6 * _speedPerNotch;
                    break;
                case 5:
                    angleChange = -6 * _speedPerNotch;
                    break;
                case 6:
                    angleChange = -5 * _speedPerNotch;
                    break;
                case 7:
                    angleChange = -5 * _speedPerNotch;
                    break;
                case 8:
                    angleChange = -4 * _speedPerNotch;
                    break;
                case 9:
                    angleChange = -4 * _speedPerNotch;
                    break;
                case 10:
                    angleChange = -3 * _speedPerNotch;
                    break;
                case 11:
                    angleChange = -3 * _speedPerNotch;
                    break;
                case 12:
                    angleChange = -2 * _speedPerNotch;
                    break;
                case 13:
                    angleChange = -2 * _speedPerNotch;
                    break;
                case 14:
                    angleChange = -1 * _speedPerNotch;
                    break;
                case 15:
                    angleChange = -1 * _speedPerNotch;
                    break;
                case 17:
                    angleChange = 1 * _speedPerNotch;
                    break;
                case 18:
                    angleChange = 1 * _speedPerNotch;
                    break;
                case 19:
                    angleChange = 2 * _speedPerNotch;
                    break;
                case 20:
                    angleChange = 2 * _speedPerNotch;
                    break;
                case 21:
                    angleChange = 3 * _speedPerNotch;
                    break;
                case 22:
                    angleChange = 3 * _speedPerNotch;
                    break;
                case 23:
                    angleChange = 4 * _speedPerNotch;
                    break;
                case 24:
                    angleChange = 4 * _speedPerNotch;
                    break;
                case 25:
                    angleChange = 5 * _speedPerNotch;
                    break;
                case 26:
                    angleChange = 5 * _speedPerNotch;
                    break;
                case 27:
                    angleChange = 6 * _speedPerNotch;
                    break;
                case 28:
                    angleChange = 6 * _speedPerNotch;
                    break;
                case 29:
                    angleChange = 7 * _speedPerNotch;
                    break;
                case 30:
                    angleChange = 7 * _speedPerNotch;
                    break;
                case 31:
                    angleChange = 8 * _speedPerNotch;
                    break;
                case 32:
                    angleChange = 8 * _speedPerNotch;
                    break;
                default:
                    throw new Exception("Bad angle");
            }

            // The change is subtracted, so C stronger than A lowers the angle; the remainder keeps
            // it within -360..360 and may stay negative. Example: A=8, C=-8 gives a change of -8,
            // so the angle goes from 0 to 8.
            _angle = (_angle - angleChange) % 360;
            _updateArrow = true;
        }

        // The step is the mean of the two powers. For 8 and 8 this gives 8, and for 8 and -8 it
        // also gives 8, so turning in place still moves the point.
        var distance = (int)Math.Round((Math.Abs(motorAPower) + Math.Abs(motorCPower)) / 2.0, 0);

        // correct for negative values (backwards)
        if (motorAPower < 0 && motorCPower < 0)
            distance *= -1;

        // A zero distance draws no segment and leaves the point where it is.
        if (distance != 0) {
            var newPoint = new Point(_currentPoint.X, _currentPoint.Y);

            // The angle is in degrees, so it is turned into radians for the trig calls.
            var changeY = distance * Math.Sin(_angle * Math.PI / 180);
            var changeX = distance * Math.Cos(_angle * Math.PI / 180);

            newPoint.Y += (int)Math.Round(changeY, 0);
            newPoint.X += (int)Math.Round(changeX, 0);

            // The segment goes onto the bitmap rather than the window, so it survives every later
            // Clear in DrawScreen.
            _trackedGraphics.DrawLine(Pens.Black, _currentPoint, newPoint);

            _oldPoint = _currentPoint;
            _currentPoint = newPoint;

            DrawScreen();
            // The flag is set after this DrawScreen call, which has just cleared it, so the
            // DrawScreen call at the end of the tick draws the arrow at the new point.
            _updateArrow = true;
        } else {
            var newPoint = new Point(_currentPoint.X, _currentPoint.Y);

            _oldPoint = _currentPoint;
            _currentPoint = newPoint;
        }

        DrawScreen();
    }

    /// <summary>
    /// Draws two 8-pixel red lines from the current point, 45 degrees either side of the heading,
    /// using the same angle scaling as the movement step.
    /// </summary>
    private void DrawArrowVector() {
        // Both sides start at the current point and are offset by -8 along directions 45 degrees
        // either side of the heading, so they point backward and the tip sits at the current
        // point. At angle 0 the sides end near (-6, -6) and (-6, 6) from it.
        var arrowSide1 = new Point(_currentPoint.X, _currentPoint.Y);
        var arrowSide2 = new Point(_currentPoint.X, _currentPoint.Y);

        arrowSide1.X = arrowSide1.X + (int)Math.Round(-8 * Math.Cos((_angle + 45) * Math.PI / 180));
        arrowSide1.Y = arrowSide1.Y + (int)Math.Round(-8 * Math.Sin((_angle + 45) * Math.PI / 180));

        arrowSide2.X = arrowSide2.X + (int)Math.Round(-8 * Math.Cos((_angle - 45) * Math.PI / 180));
        arrowSide2.Y = arrowSide2.Y + (int)Math.Round(-8 * Math.Sin((_angle - 45) * Math.PI / 180));

        _oldArrowSide1 = arrowSide1;
        _oldArrowSide2 = arrowSide2;

        _screenGraphics.DrawLine(Pens.Red, _currentPoint, arrowSide1);
        _screenGraphics.DrawLine(Pens.Red, _currentPoint, arrowSide2);

        // Cleared so that DrawScreen adds no arrow until a turn or a move sets the flag again.
        _updateArrow = false;
    }
    #endregion
}
}
