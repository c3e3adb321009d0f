/*
 * Extension methods that treat null, empty or whitespace-only strings as missing and substitute
 * "00" or expand a two-digit year.
 */
using System;

namespace ExtensionMethods
{
    public static class MyExtensions
    {
        public static Boolean isNothing(this String str)
        {
            return ((String.IsNullOrEmpty(str) || String.IsNullOrWhiteSpace(str)));
        }

        public static String emptyTo00(this String str)
        {
            return (str.isNothing() ? "00" : str);
        }

        public static String To4keta(this String str)
        {
            // Missing input yields the current local year.
            if (str.isNothing())
            {
                return (DateTime.Now.ToString("yyyy"));
            }

            Int32 i = 0;
            if (Int32.TryParse(str, out i))
            {
                // Years 80 to 99 become 19xx and 0 to 79 become 20xx, so "7" gives "2007";
                // anything else throws.
                if (i >= 80 & i <= 99) return ("19" + str);
                if (i >= 0 && i <= 79) return ("20" + i.ToString("00"));
                throw new ArgumentException("日付の形式が不明です。");
            }

            throw new ArgumentException("日付の形式が不明です。");
        }
    }
}
