/*
 * Weekday flags from Monday (1) to Sunday (64), one bit each, combined with |.
 */
using System;

namespace BELREVEX.Sanktionslisten.Core.Shared.DateRelated
{
    [Flags]
    public enum WeekDays
    {
        Monday = 1,
        Tuesday = 2,
        Wednesday = 4,
        Thursday = 8,
        Friday = 16,
        Saturday = 32,
        Sunday = 64
    }
}
