/*
 * Turns combined flag values for weeks of the month, months, days of the month and weekdays into
 * readable, comma-separated text. Each method tests the flags one at a time with HasFlag and
 * collects a localized or derived label for each match. The labels are joined with ", ". If
 * nothing matches, the result is an empty string. The methods share no state and can be called in
 * any order.
 */
using System;
using System.Collections.Generic;
using System.Linq;
using System.Text;
using BELREVEX.Sanktionslisten.Core.Shared.DateRelated;

namespace BELREVEX.Sanktionslisten.Core.Resources
{
    public static class StringResourceHelper
    {
        /// <summary>
        /// Labels are added in the fixed order First, Second, Third, Fourth, Last. For example,
        /// First combined with Last yields the first and last resource strings separated by ", ".
        /// </summary>
        public static string WeekOfMonthName(WeeksOfMonth wom)
        {
            var list = new List<string>();

            if (wom.HasFlag(WeeksOfMonth.First))
            {
                list.Add(StringResources.first);
            }

            if (wom.HasFlag(WeeksOfMonth.Second))
            {
                list.Add(StringResources.second);
            }

            if (wom.HasFlag(WeeksOfMonth.Third))
            {
                list.Add(StringResources.third);
            }

            if (wom.HasFlag(WeeksOfMonth.Fourth))
            {
                list.Add(StringResources.fourth);
            }

            if (wom.HasFlag(WeeksOfMonth.Last))
            {
                list.Add(StringResources.last);
            }

            return string.Join(", ", list);
        }

        public static string MonthName(Months months)
        {
            var list = new List<string>();
            
            // Month i is tested as bit i-1, so March (i = 3) tests value 4. The resource key
            // "Month{i}" is looked up for every month, but the name is added only when that
            // month's flag is set.
            for (int i = 1; i <= 12; i++)
            {
                Months testValueMonth = (Months)(int)Math.Pow(2, i - 1);
                var monthName = StringResources.ResourceManager.GetString($"Month{i}");
                if (months.HasFlag(testValueMonth))
                {
                    list.Add(monthName);
                }
            }

            return string.Join(", ", list);
        }
        
        public static string DayOfMonthName(DaysOfMonth dom)
        {
            var list = new List<string>();

            // Day i is tested as bit i-1, so day 10 tests 512. The loop stops at 31, which makes
            // 2^30 the highest value tested.
            for (int i = 1; i <= 31; i++)
            {
                DaysOfMonth testValueDay = (DaysOfMonth)(uint)Math.Pow(2, i - 1);
                
                if (dom.HasFlag(testValueDay))
                {
                    // The label is the enum member's text with "DaysOfMonth" removed and a period
                    // appended.
                    list.Add(testValueDay.ToString().Replace("DaysOfMonth", string.Empty) + ".");
                }
            }

            // Last is checked after the loop, so its label follows all the numbered days.
            if (dom.HasFlag(DaysOfMonth.Last))
            {
                list.Add(StringResources.last);
            }

            return string.Join(", ", list);
        }
        
        /// <summary>
        /// Labels follow Monday-to-Sunday order no matter how the flags were combined.
        /// </summary>
        public static string WeekdaysName(WeekDays weekday)
        {
            var list = new List<string>();

            if (weekday.HasFlag(WeekDays.Monday))
            {
                list.Add(StringResources.WeekdayMonday);
            }
            
            if (weekday.HasFlag(WeekDays.Tuesday))
            {
                list.Add(StringResources.WeekdayTuesday);
            }
            
            if (weekday.HasFlag(WeekDays.Wednesday))
            {
                list.Add(StringResources.WeekdayWednesday);
            }

            if (weekday.HasFlag(WeekDays.Thursday))
            {
                list.Add(StringResources.WeekdayThursday);
            }

            if (weekday.HasFlag(WeekDays.Friday))
            {
                list.Add(StringResources.WeekdayFriday);
            }

            if (weekday.HasFlag(WeekDays.Saturday))
            {
                list.Add(StringResources.WeekdaySaturday);
            }

            if (weekday.HasFlag(WeekDays.Sunday))
            {
                list.Add(StringResources.WeekdaySunday);
            }

            return string.Join(", ", list);
        }
    }
}
