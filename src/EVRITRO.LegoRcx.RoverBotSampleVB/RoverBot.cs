/*
 * Drives a rover from two touch sensors and shows its estimated path. Run creates the Rcx and the
 * TrackerForm that shares it, sets sensors 1 and 3 to touch, and hooks both sensors' changes to
 * UpdateMovement. It then runs a message loop with no main form, which ends only when the window's
 * Closed handler calls Application.Exit.
 */
using System;
using System.Windows.Forms;

namespace EVRITRO.LegoRcx.RoverBotSampleVB
{
public class RoverBot {
    #region "Fields"

    private Rcx _rcx;

    private TrackerForm _trackerForm;

    #endregion

    #region "Methods"

    [STAThread()]
    public static void Main() {
        var app = new RoverBot();

        app.Run();
    }

    public RoverBot()
    {
    }

    public void Run() {
        _rcx = new Rcx();
        _trackerForm = new TrackerForm(_rcx);
        _trackerForm.Closed += _trackerForm_Closed;

        _trackerForm.Show();

        _rcx.Sensor1.SensorType = RcxSensorType.Touch;
        _rcx.Sensor3.SensorType = RcxSensorType.Touch;

        _rcx.Sensor1.ValueChanged += Sensor1_ValueChanged;
        _rcx.Sensor3.ValueChanged += Sensor3_ValueChanged;

        // Sets the motor powers once at start, because the handlers run only when a sensor value
        // changes.
        UpdateMovement();

        Application.Run();
    }

    private void _trackerForm_Closed(object sender, EventArgs e) {
        Application.Exit();
    }

    /// <summary>
    /// Sensor 1 is checked first, so it wins when both are pressed and the rover spins with A=8,
    /// C=-8; sensor 3 alone gives A=-8, C=8; otherwise both are 8.
    /// </summary>
    private void UpdateMovement() {
        if (_rcx.Sensor1.Value == 1) {
            _rcx.MotorA.Power = 8;
            _rcx.MotorC.Power = -8;
        } else if (_rcx.Sensor3.Value == 1) {
            _rcx.MotorA.Power = -8;
            _rcx.MotorC.Power = 8;
        } else {
            _rcx.MotorA.Power = 8;
            _rcx.MotorC.Power = 8;
        }
    }

    private void Sensor1_ValueChanged(object sender, RcxSensorValueChangedEventArgs e) {
        UpdateMovement();
    }

    private void Sensor3_ValueChanged(object sender, RcxSensorValueChangedEventArgs e) {
        UpdateMovement();
    }

    #endregion
}
}
