using System;
using System.Collections.Generic;
using System.Drawing;
using System.Reflection;
using EVRITRO.LegoRcx.RoverBotSampleVB;
using Xunit;

namespace EVRITRO.LegoRcx.Tests
{
	public class RoverBotTests
	{
		/// <summary>
		/// GetField gives null for a name the type lacks, so a renamed field fails here with a
		/// NullReferenceException.
		/// </summary>
		private static object Field(object owner, string name)
		{
			return owner.GetType().GetField(name, BindingFlags.Instance | BindingFlags.NonPublic).GetValue(owner);
		}

		[Fact]
		public void RoverTurnsAwayFromThePressedTouchSensor()
		{
			using (var output = new RcxOutput())
			{
				var rover = new RoverBot();
				var motors = new List<string>();
				// The steps run once the loop is idle, after Run has opened the link, set both
				// sensors to touch and started both motors, as the first assertion checks.
				Gui.RunThenClose(rover.Run, () => {
					var rcx = (Rcx)Field(rover, "_rcx");
					Assert.Equal(new[] { "RCX link opened on Usb1", "RCX sensor 1 type Touch", "RCX sensor 3 type Touch", "RCX motor A power 8", "RCX motor C power 8" }, output.Take());
					foreach (var press in new[] { rcx.Sensor1, rcx.Sensor3 })
					{
						press.Value = 1;
						motors.Add(output.Motors());
					}
					foreach (var release in new[] { rcx.Sensor1, rcx.Sensor3 })
					{
						release.Value = 0;
						motors.Add(output.Motors());
					}
				});

				// Pressing sensor 1 gives A 8, C -8, and pressing 3 while 1 is held writes the
				// same again. Releasing 1 with 3 held gives A -8, C 8, and releasing both drives
				// straight on.
				Assert.Equal(new[] { "A 8, C -8", "A 8, C -8", "A -8, C 8", "A 8, C 8" }, motors);
			}
		}

		[Fact]
		public void TrackerStepsAlongTheHeadingAndTurnsWithTheMotors()
		{
			using (new RcxOutput())
			using (var rcx = new Rcx())
			using (var tracker = new TrackerForm(rcx))
			{
				Func<Point> at = () => (Point)Field(tracker, "_currentPoint");
				Func<Size[]> arrow = () => new[] { (Size)(Point)Field(tracker, "_oldArrowSide1") - (Size)at(), (Size)(Point)Field(tracker, "_oldArrowSide2") - (Size)at() };
				var middle = new Point(tracker.ClientSize.Width / 2, tracker.ClientSize.Height / 2);
				rcx.MotorA.Power = 8;
				rcx.MotorC.Power = 8;
				Gui.Tick(tracker);
				// Heading 0 points right, so one tick at power 8 moves 8 pixels right, and the
				// track passes through the pixel 4 to the right of the middle.
				Assert.Equal(new Point(middle.X + 8, middle.Y), at());
				Assert.Equal(Color.Black.ToArgb(), ((Bitmap)Field(tracker, "_trackedBitmap")).GetPixel(middle.X + 4, middle.Y).ToArgb());
				Size[] firstHeading = arrow();

				// Spinning on the spot turns the heading 8 degrees a tick and steps 8 pixels along it.
				rcx.MotorC.Power = -8;
				for (int tick = 1; tick <= 45; tick++)
				{
					Point from = at();
					// After tick n the heading is 8n degrees; for tick 1 the step is (8cos8°,
					// 8sin8°) = (7.92, 1.11), rounded to (8, 1). Forty-five ticks make 360
					// degrees, bringing the arrow back to its first offsets.
					double heading = 8 * tick * Math.PI / 180;
					Gui.Tick(tracker);
					Assert.Equal(new Point(from.X + (int)Math.Round(8 * Math.Cos(heading)), from.Y + (int)Math.Round(8 * Math.Sin(heading))), at());
				}
				Assert.Equal(firstHeading, arrow());
			}
		}
	}
}
