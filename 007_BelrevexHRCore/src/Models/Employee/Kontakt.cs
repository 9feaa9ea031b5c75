/*
 * Plain holder of three string properties, each null until assigned.
 */
namespace Belrevex.HR.Core.Models.Employee
{
    public class Kontakt
    {
        public string Telefon { get; set; }
        public string Mobil { get; set; }
        public string EMail { get; set; }
    }
}
