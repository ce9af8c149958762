// Stand-in for the note names of the RCX library (EVRITRO.LegoRcx), which is not here.
// Each member's value is the key's place on an 88-key piano, A0 being 1; two names of one key
// share its value.
namespace EVRITRO.LegoRcx
{
	public enum RcxNote
	{
		A0 = 1, A0Sharp = 2, B0Flat = 2, B0 = 3,
		C1 = 4, C1Sharp = 5, D1Flat = 5, D1 = 6, D1Sharp = 7, E1Flat = 7, E1 = 8, F1 = 9, F1Sharp = 10, G1Flat = 10, G1 = 11, G1Sharp = 12, A1Flat = 12, A1 = 13, A1Sharp = 14, B1Flat = 14, B1 = 15,
		C2 = 16, C2Sharp = 17, D2Flat = 17, D2 = 18, D2Sharp = 19, E2Flat = 19, E2 = 20, F2 = 21, F2Sharp = 22, G2Flat = 22, G2 = 23, G2Sharp = 24, A2Flat = 24, A2 = 25, A2Sharp = 26, B2Flat = 26, B2 = 27,
		C3 = 28, C3Sharp = 29, D3Flat = 29, D3 = 30, D3Sharp = 31, E3Flat = 31, E3 = 32, F3 = 33, F3Sharp = 34, G3Flat = 34, G3 = 35, G3Sharp = 36, A3Flat = 36, A3 = 37, A3Sharp = 38, B3Flat = 38, B3 = 39,
		C4 = 40, C4Sharp = 41, D4Flat = 41, D4 = 42, D4Sharp = 43, E4Flat = 43, E4 = 44, F4 = 45, F4Sharp = 46, G4Flat = 46, G4 = 47, G4Sharp = 48, A4Flat = 48, A4 = 49, A4Sharp = 50, B4Flat = 50, B4 = 51,
		C5 = 52, C5Sharp = 53, D5Flat = 53, D5 = 54, D5Sharp = 55, E5Flat = 55, E5 = 56, F5 = 57, F5Sharp = 58, G5Flat = 58, G5 = 59, G5Sharp = 60, A5Flat = 60, A5 = 61, A5Sharp = 62, B5Flat = 62, B5 = 63,
		C6 = 64, C6Sharp = 65, D6Flat = 65, D6 = 66, D6Sharp = 67, E6Flat = 67, E6 = 68, F6 = 69, F6Sharp = 70, G6Flat = 70, G6 = 71, G6Sharp = 72, A6Flat = 72, A6 = 73, A6Sharp = 74, B6Flat = 74, B6 = 75,
		C7 = 76, C7Sharp = 77, D7Flat = 77, D7 = 78, D7Sharp = 79, E7Flat = 79, E7 = 80, F7 = 81, F7Sharp = 82, G7Flat = 82, G7 = 83, G7Sharp = 84, A7Flat = 84, A7 = 85, A7Sharp = 86, B7Flat = 86, B7 = 87,
		C8 = 88,
		ASharp4 = A4Sharp, CSharp5 = C5Sharp, DSharp5 = D5Sharp, FSharp5 = F5Sharp, GSharp5 = G5Sharp,
		ASharp5 = A5Sharp, CSharp6 = C6Sharp, DSharp6 = D6Sharp
	}

	public static class RcxNoteConverter
	{
		/// <summary>
		/// The key's equal-tempered frequency in whole Hz, from A4 (the 49th key) at 440 Hz.
		/// </summary>
		public static int ConvertToFrequency(RcxNote note)
		{
			return (int)System.Math.Round(440 * System.Math.Pow(2, ((int)note - 49) / 12.0), System.MidpointRounding.AwayFromZero);
		}
	}
}
