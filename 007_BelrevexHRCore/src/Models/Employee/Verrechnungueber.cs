/*
 * Plain data holder: its two int fields default to 0 and its three strings default to null.
 */
namespace Belrevex.HR.Core.Models.Employee
{
    public class Verrechnungueber
    {
        public int Id { get; set; }
        public int MdNr { get; set; }
        public string AccountNr { get; set; }
        public string BankCode { get; set; }
        public string BankName { get; set; }
    }
}
