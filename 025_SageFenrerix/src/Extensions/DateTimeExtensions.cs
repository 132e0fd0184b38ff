namespace Sage.Fenrerix.Extensions
{
    using System;

    /// <summary>
    /// DateTime utilities.
    /// </summary>
    public static class DateTimeExtensions
    {
        private static readonly DateTime _epoch = new DateTime(1970, 1, 1, 0, 0, 0);

        /// <summary>
        /// Converts a local date to an integer seconds since we like it better that way.
        /// </summary>
        /// <param name="value">The local date to convert.</param>
        /// <returns>An integer representing number of seconds since the <see cref="_epoch"/>.  </returns>
        public static int ToIntTimespan(this DateTime value)
        {
            // Converts to UTC before subtracting, so local input yields Unix seconds; the epoch
            // itself has Unspecified kind and is used only for its ticks. The int cast truncates,
            // so dates after early 2038 overflow to wrong values.
            return (int)((value.ToUniversalTime().Ticks - _epoch.Ticks) / TimeSpan.TicksPerSecond);
        }
    }
}
