/*
 * Carries the piano note an event reports; it is set once and cannot change.
 */
namespace EVRITRO.LegoRcx.MusicSampleCS
{
	public class PianoKeyPressedEventArgs
	{
		private RcxNote _key;
		public RcxNote Key {
			get {
				return _key;
			}
		}

		public PianoKeyPressedEventArgs(RcxNote key) {
			_key = key;
		}
	}

}
