/*
 * Flags for the weeks of a month, from First to Fourth, then Last.
 */
using System;

namespace BELREVEX.Sanktionslisten.Core.Shared.DateRelated
{
    [Flags]
    public enum WeeksOfMonth
    {
        First = 1,
        Second = 2,
        Third = 4,
        Fourth = 8,
        Last = 16
    }
}
