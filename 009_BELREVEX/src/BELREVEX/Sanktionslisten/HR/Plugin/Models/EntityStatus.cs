/*
 * Four status values numbered -1 to 2, where Ungeprueft is 0 and so the default.
 */
namespace BELREVEX.Sanktionslisten.HR.Plugin.Models
{
	public enum EntityStatus
	{
		Sicher = -1,
		Ungeprueft,
		Unsicher,
		Gesperrt
	}
}
