// Stand-in for the RCX library (EVRITRO.LegoRcx) and for the RCX brick with its infrared tower,
// none of which is here. The stand-in brick writes each command that it gets as one plain line
// on standard output.
using System;

namespace EVRITRO.LegoRcx
{
	public enum RcxPort { Usb1 }

	public enum RcxSensorType { Touch }

	public class Rcx : IDisposable
	{
		private readonly RcxMotor _motorA = new RcxMotor("A");
		private readonly RcxMotor _motorC = new RcxMotor("C");
		private readonly RcxSensor _sensor1 = new RcxSensor(1);
		private readonly RcxSensor _sensor3 = new RcxSensor(3);
		private bool _open;

		/// <summary>
		/// Opens the link on the default port.
		/// </summary>
		public Rcx()
		{
			Connect(RcxPort.Usb1);
		}

		public RcxMotor MotorA { get { return _motorA; } }
		public RcxMotor MotorC { get { return _motorC; } }
		public RcxSensor Sensor1 { get { return _sensor1; } }
		public RcxSensor Sensor3 { get { return _sensor3; } }

		public void Connect(RcxPort port)
		{
			_open = true;
			Console.WriteLine("RCX link opened on " + port);
		}

		/// <summary>
		/// Plays a tone of the given frequency in Hz for duration hundredths of a second.
		/// </summary>
		public void PlayTone(int frequency, int duration)
		{
			Console.WriteLine("RCX tone " + frequency + " Hz for " + duration);
		}

		/// <summary>
		/// Closes the link; a link that is closed already stays closed.
		/// </summary>
		public void Dispose()
		{
			if (!_open) return;
			_open = false;
			Console.WriteLine("RCX link closed");
		}
	}

	public class RcxMotor
	{
		private readonly string _name;
		private int _power;

		internal RcxMotor(string name)
		{
			_name = name;
		}

		/// <summary>
		/// From -8 to 8: the sign is the direction and 0 stops the motor.
		/// </summary>
		public int Power
		{
			get { return _power; }
			set
			{
				_power = value;
				Console.WriteLine("RCX motor " + _name + " power " + value);
			}
		}
	}

	public class RcxSensor
	{
		private readonly int _number;
		private RcxSensorType _sensorType;
		private int _value;

		public event EventHandler<RcxSensorValueChangedEventArgs> ValueChanged;

		internal RcxSensor(int number)
		{
			_number = number;
		}

		public RcxSensorType SensorType
		{
			get { return _sensorType; }
			set
			{
				_sensorType = value;
				Console.WriteLine("RCX sensor " + _number + " type " + value);
			}
		}

		/// <summary>
		/// A touch sensor reads 1 pressed and 0 released. No brick is here to press one, so the
		/// sensors read released, and only the test projects can set a reading.
		/// </summary>
		public int Value
		{
			get { return _value; }
			internal set
			{
				if (_value == value) return;
				_value = value;
				EventHandler<RcxSensorValueChangedEventArgs> handler = ValueChanged;
				if (handler != null) handler(this, new RcxSensorValueChangedEventArgs());
			}
		}
	}

	public class RcxSensorValueChangedEventArgs : EventArgs
	{
	}
}
