/*
 * Flag values for the days of a month stored in a uint, where days 1 to 31 use bits 0 to 30 and
 * Last uses bit 31. All 32 bits are taken, which is why the enum needs the unsigned base type.
 */
using System;

namespace BELREVEX.Sanktionslisten.Core.Shared.DateRelated
{
    /// <summary>
    /// Days of a monthly schedule; bit i-1 stands for day i, the highest bit for the last day.
    /// </summary>
    [Flags]
    public enum DaysOfMonth : uint
    {
        /// <summary>
        /// Days are combined with |; for example, DaysOfMonth1 | DaysOfMonth15 gives 1 + 16384 =
        /// 16385.
        /// </summary>
        DaysOfMonth1 = 1u << 0,
        DaysOfMonth2 = 1u << 1,
        DaysOfMonth3 = 1u << 2,
        DaysOfMonth4 = 1u << 3,
        DaysOfMonth5 = 1u << 4,
        DaysOfMonth6 = 1u << 5,
        DaysOfMonth7 = 1u << 6,
        DaysOfMonth8 = 1u << 7,
        DaysOfMonth9 = 1u << 8,
        DaysOfMonth10 = 1u << 9,
        DaysOfMonth11 = 1u << 10,
        DaysOfMonth12 = 1u << 11,
        DaysOfMonth13 = 1u << 12,
        DaysOfMonth14 = 1u << 13,
        DaysOfMonth15 = 1u << 14,
        DaysOfMonth16 = 1u << 15,
        DaysOfMonth17 = 1u << 16,
        DaysOfMonth18 = 1u << 17,
        DaysOfMonth19 = 1u << 18,
        DaysOfMonth20 = 1u << 19,
        DaysOfMonth21 = 1u << 20,
        DaysOfMonth22 = 1u << 21,
        DaysOfMonth23 = 1u << 22,
        DaysOfMonth24 = 1u << 23,
        DaysOfMonth25 = 1u << 24,
        DaysOfMonth26 = 1u << 25,
        DaysOfMonth27 = 1u << 26,
        DaysOfMonth28 = 1u << 27,
        DaysOfMonth29 = 1u << 28,
        DaysOfMonth30 = 1u << 29,
        DaysOfMonth31 = 1u << 30,
        /// <summary>
        /// 1u &lt;&lt; 31 is 2147483648, which does not fit in an int.
        /// </summary>
        Last = 1u << 31
    }
}
