/*
 * Holds the RcxNote chosen by a piano key press, set once at construction.
 */
namespace EVRITRO.LegoRcx.MusicSampleJS
{
	public class PianoKeyPressedEventArgs
	{
		private RcxNote _key;

		public RcxNote Key
		{
			get
			{
				return this._key;
			}
		}

		public PianoKeyPressedEventArgs(RcxNote key)
		{
			_key = key;
		}
	}
}
