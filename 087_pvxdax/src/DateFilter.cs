/*
 * Turns a chosen relative date operand, such as yesterday, this month or the last 30 days, into a
 * concrete start and end date, exposed as strings in DateFormat. Setting the operand, setting the
 * override or clearing the override always re-runs ApplyOperand. ApplyOperand recomputes both
 * dates from the override date when one is set, and from the current clock otherwise. The dates
 * are therefore fixed at the moment of the last change and do not follow the clock afterwards.
 * Operands offers the full list of operands for callers to choose from.
 */
using System;
using pvxdax.Constants;

namespace pvxdax
{
    public class DateFilter
    {
        private const string DefaultDateFormat = "yyyyMMdd";
        /// <summary>
        /// DateTime.MinValue means no override; IsOverridden and ApplyOperand both test for a value
        /// greater than it.
        /// </summary>
        private DateTime _override = DateTime.MinValue;
        /// <summary>
        /// Until an operand or override is set, both dates hold the construction time, because the
        /// constructor does not run ApplyOperand.
        /// </summary>
        private DateTime _startDate = DateTime.Now;
        private DateTime _endDate = DateTime.Now;
        private Operand _operand = new Operand(DateOperands.Today);

        /// <summary>
        /// A null, blank or whitespace format falls back to DefaultDateFormat in StartDate and
        /// EndDate.
        /// </summary>
        public string DateFormat { get; set; } = DefaultDateFormat; 
        public OperandCollection Operands { get; } = new();

        public DateFilter() { }

        public void ClearOverride()
        {
            _override = DateTime.MinValue;
            ApplyOperand();
        }

        /// <summary>
        /// An invalid combination such as month 13 or day 30 of February makes the DateTime
        /// constructor throw. The catch then clears the override, so the dates fall back to the
        /// current clock. The finally block recomputes the dates on both paths.
        /// </summary>
        public void SetOverride(int year, int month, int day)
        {
            try
            {
                _override = new DateTime(year, month, day);
            }
            catch
            {
                _override = DateTime.MinValue;
            }
            finally
            {
                ApplyOperand();
            }
        }

        /// <summary>
        /// The setter passes the value through DateOperands.RangeCheck before building the new
        /// Operand, then recomputes the dates. The getter returns the stored operand's Value.
        /// </summary>
        public int Operand
        {
            get => _operand.Value;
            set
            {
                _operand = new Operand(DateOperands.RangeCheck(value));
                ApplyOperand();
            }
        }

        public bool IsOverridden => _override > DateTime.MinValue;
        
        public string EndDate
        {
            get
            {
                return !string.IsNullOrWhiteSpace(DateFormat) ? _endDate.ToString(DateFormat) : _endDate.ToString(DefaultDateFormat);
            }
        }

        public string StartDate
        {
            get
            {
                return !string.IsNullOrWhiteSpace(DateFormat) ? _startDate.ToString(DateFormat) : _startDate.ToString(DefaultDateFormat);
            }
        }

        public bool HasRangeEnd => _operand.HasRangeEnd;
        public bool HasRangeStart => _operand.HasRangeStart;
        public bool IsRange => _operand.IsRange;

        public string OperandDescription => _operand.Description;

        /// <summary>
        /// Picks the reference date n, which is the override if set and the current time otherwise,
        /// then sets both dates for the current operand. The single-day and N-day cases keep n's
        /// time of day. The week, month and year cases produce dates at midnight.
        /// </summary>
        private void ApplyOperand()
        {
            var n = _override > DateTime.MinValue ? _override : DateTime.Now;
            var o = _operand.Value;

            switch (o)
            {
                case DateOperands.Yesterday:
                    _endDate = _startDate = n.AddDays(-1);
                    break;
                case DateOperands.Today:
                    _endDate = _startDate = n;
                    break;
                case DateOperands.Tomorrow:
                    _endDate = _startDate = n.AddDays(1);
                    break;
                // Steps back seven days from the start of the current week, then spans seven days,
                // from that start through start plus 6.
                case DateOperands.LastWeek:
                    _startDate = GetStartDateOfWeek(n);
                    _startDate = _startDate.AddDays(-7);
                    _endDate = _startDate.AddDays(6);
                    break;
                case DateOperands.LastMonth:
                    // January is special-cased because n.Month - 1 would be 0. The end is the day
                    // before the first of the current month, so for a March reference date it is
                    // the last day of February, leap years included.
                    _startDate = n.Month > 1 ? new (n.Year, n.Month - 1, 1) : new DateTime(n.Year - 1, 12, 1);
                    _endDate = n.Month > 1 ? new DateTime(n.Year, n.Month, 1).AddDays(-1) : new DateTime(n.Year, 1, 1).AddDays(-1);
                    break;
                case DateOperands.LastYear:
                    _startDate = new DateTime(n.Year - 1, 1, 1);
                    _endDate = new DateTime(n.Year, 1, 1).AddDays(-1);
                    break;
                case DateOperands.ThisWeek:
                    _startDate = GetStartDateOfWeek(n);
                    _endDate = _startDate.AddDays(6);
                    break;
                case DateOperands.ThisMonth:
                    _startDate = new DateTime(n.Year, n.Month, 1);
                    // December is special-cased because month 13 is invalid. Otherwise the end is
                    // the day before the first of the next month.
                    _endDate = n.Month != 12 ? new DateTime(n.Year, n.Month + 1, 1).AddDays(-1) : new DateTime(n.Year + 1, 1, 1).AddDays(-1);
                    break;
                case DateOperands.ThisYear:
                    _startDate = new DateTime(n.Year, 1, 1);
                    _endDate = new DateTime(n.Year + 1, 1, 1).AddDays(-1);
                    break;
                case DateOperands.NextWeek:
                    _startDate = GetStartDateOfWeek(n);
                    _startDate = _startDate.AddDays(7);
                    _endDate = _startDate.AddDays(6);
                    break;
                case DateOperands.NextMonth:
                    // Month + 2 would pass 12 for November and December, so those two get their
                    // own branches. November yields all of December. December yields all of
                    // January of the next year.
                    if (n.Month < 11)
                    {
                        _startDate = new DateTime(n.Year, n.Month + 1, 1);
                        _endDate = new DateTime(n.Year, n.Month + 2, 1).AddDays(-1);
                    }
                    else if (n.Month == 11)
                    {
                        _startDate = new DateTime(n.Year, n.Month + 1, 1);
                        _endDate = new DateTime(n.Year + 1, 1, 1).AddDays(-1);
                    }
                    else if (n.Month == 12)
                    {
                        _startDate = new DateTime(n.Year + 1, 1, 1);
                        _endDate = new DateTime(n.Year + 1, 2, 1).AddDays(-1);
                    }
                    break;
                case DateOperands.NextYear:
                    _startDate = new DateTime(n.Year + 1, 1, 1);
                    _endDate = new DateTime(n.Year + 2, 1, 1).AddDays(-1);
                    break;
                // The NextNDays cases start N days before n and leave the end open at
                // DateTime.MaxValue, which EndDate then formats as it is.
                case DateOperands.Next7Days:
                    _startDate = n.AddDays(-7);
                    _endDate = DateTime.MaxValue;
                    break;
                case DateOperands.Next30Days:
                    _startDate = n.AddDays(-30);
                    _endDate = DateTime.MaxValue;
                    break;
                case DateOperands.Next60Days:
                    _startDate = n.AddDays(-60);
                    _endDate = DateTime.MaxValue;
                    break;
                case DateOperands.Next90Days:
                    _startDate = n.AddDays(-90);
                    _endDate = DateTime.MaxValue;
                    break;
                case DateOperands.Next120Days:
                    _startDate = n.AddDays(-120);
                    _endDate = DateTime.MaxValue;
                    break;
                // The LastNDays cases leave the start open at DateTime.MinValue and end N days
                // before n.
                case DateOperands.Last7Days:
                    _startDate = DateTime.MinValue;
                    _endDate = n.AddDays(-7);
                    break;
                case DateOperands.Last30Days:
                    _startDate = DateTime.MinValue;
                    _endDate = n.AddDays(-30);
                    break;
                case DateOperands.Last60Days:
                    _startDate = DateTime.MinValue;
                    _endDate = n.AddDays(-60);
                    break;
                case DateOperands.Last90Days:
                    _startDate = DateTime.MinValue;
                    _endDate = n.AddDays(-90);
                    break;
                case DateOperands.Last120Days:
                    _startDate = DateTime.MinValue;
                    _endDate = n.AddDays(-120);
                    break;
                // Any unmatched value resets the operand to Today through the property setter,
                // then sets both dates to n.
                default:
                    Operand = DateOperands.Today;
                    _endDate = _startDate = n;
                    break;
            }
        }

        /// <summary>
        /// Walks back one day at a time from value's date to the nearest day that is the current
        /// culture's first day of the week. It returns value's own date when that date already is
        /// one. With Monday first, a Thursday steps back three days, and at most six steps are ever
        /// taken.
        /// </summary>
        private static DateTime GetStartDateOfWeek(DateTime value)
        {
            var dayOfWeek = System.Globalization.CultureInfo.CurrentCulture.DateTimeFormat.FirstDayOfWeek;
            var result = value.Date;
            while (result.DayOfWeek != dayOfWeek)
                result = result.AddDays(-1);
            return result;
        }
    }
}
