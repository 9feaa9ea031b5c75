/*
 * Plain data holder; nullable annotations are enabled for this file, and every property is
 * declared nullable, so any of them may be left absent.
 */
using System.Data.Odbc;
#nullable enable
namespace Belrevex.HR.Core.Models.Employee
{
    public class Land
    {
        public int? Id
        {
            get;
            set;
        }
        public string? Nationality
        {
            get;
            set;
        }
        public string? Name
        {
            get;
            set;
        }
        public string? IsoCode
        {
            get;
            set;
        }
        public string? CombinedKey
        {
            get;
            set;
        }
        /// <summary>
        /// A nullable bool, so it can hold unknown as well as true and false.
        /// </summary>
        public bool? EULand
        {
            get;
            set;
        }
    }
}
