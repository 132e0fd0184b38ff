namespace Sage.Fenrerix.Extensions
{
    using System;

    /// <summary>
    /// utilities.
    /// </summary>
    public static class IntExtensions
    {
        private static readonly DateTime _epoch = new DateTime(1970, 1, 1, 0, 0, 0);

        /// <summary>
        /// Converts UTC seconds to LocalTime.
        /// </summary>
        /// <param name="value"></param>
        /// <returns></returns>
        public static DateTime ToDateTime(this int value)
        {
            // Treats the value as seconds since 1970-01-01 UTC, for example 86400 becomes
            // 1970-01-02 00:00 UTC, then converts it to local time.
            var dt = new DateTime(_epoch.Ticks + value*TimeSpan.TicksPerSecond, DateTimeKind.Utc);
            return dt.ToLocalTime();
        }
    }
}
