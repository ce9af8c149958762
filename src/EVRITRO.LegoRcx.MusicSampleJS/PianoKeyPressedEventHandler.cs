/*
 * Signature for PianoKeyPressed subscribers, receiving the sender and the pressed note.
 */
namespace EVRITRO.LegoRcx.MusicSampleJS
{
	public delegate void PianoKeyPressedEventHandler(object sender, LegoRcx.MusicSampleJS.PianoKeyPressedEventArgs e);
}
