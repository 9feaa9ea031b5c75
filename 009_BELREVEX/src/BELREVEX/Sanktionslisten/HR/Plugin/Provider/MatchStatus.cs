/*
 * Three match values numbered -1 to 1, where Unknown is 0 and so the default.
 */
namespace BELREVEX.Sanktionslisten.HR.Plugin.Provider
{
	public enum MatchStatus
	{
		FalseMatch = -1,
		Unknown,
		Confirmed
	}
}
