namespace pvxdax.Constants
{
    /// <summary>
    /// The relative date choices of DateFilter, numbered in list order, with their descriptions.
    /// </summary>
    public static class DateOperands
    {
        public const int Yesterday = 0;
        public const int Today = 1;
        public const int Tomorrow = 2;
        public const int LastWeek = 3;
        public const int LastMonth = 4;
        public const int LastYear = 5;
        public const int ThisWeek = 6;
        public const int ThisMonth = 7;
        public const int ThisYear = 8;
        public const int NextWeek = 9;
        public const int NextMonth = 10;
        public const int NextYear = 11;
        public const int Next7Days = 12;
        public const int Next30Days = 13;
        public const int Next60Days = 14;
        public const int Next90Days = 15;
        public const int Next120Days = 16;
        public const int Last7Days = 17;
        public const int Last30Days = 18;
        public const int Last60Days = 19;
        public const int Last90Days = 20;
        public const int Last120Days = 21;

        public static readonly string[] Values =
        {
            "Yesterday", "Today", "Tomorrow",
            "Last Week", "Last Month", "Last Year",
            "This Week", "This Month", "This Year",
            "Next Week", "Next Month", "Next Year",
            "Next 7 Days", "Next 30 Days", "Next 60 Days", "Next 90 Days", "Next 120 Days",
            "Last 7 Days", "Last 30 Days", "Last 60 Days", "Last 90 Days", "Last 120 Days"
        };

        /// <summary>A value outside the list becomes Today.</summary>
        public static int RangeCheck(int value) => value is >= Yesterday and <= Last120Days ? value : Today;
    }
}
