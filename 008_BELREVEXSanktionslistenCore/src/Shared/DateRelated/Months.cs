using System;

namespace BELREVEX.Sanktionslisten.Core.Shared.DateRelated
{
    /// <summary>
    /// Months of a monthly schedule; bit i-1 stands for month i.
    /// </summary>
    [Flags]
    public enum Months
    {
        January = 1,
        February = 1 << 1,
        March = 1 << 2,
        April = 1 << 3,
        May = 1 << 4,
        June = 1 << 5,
        July = 1 << 6,
        August = 1 << 7,
        September = 1 << 8,
        October = 1 << 9,
        November = 1 << 10,
        December = 1 << 11
    }
}
