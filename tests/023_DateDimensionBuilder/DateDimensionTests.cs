using System;
using DateDimensionBuilder;
using FENVELIN.Tests;
using Xunit;

namespace DateDimensionBuilder.Tests
{
    public class DateDimensionTests
    {
        static void Exec(Repository repo, string sql)
        {
            using (var cn = new System.Data.Odbc.OdbcConnection(repo.ConnectionString))
            {
                cn.Open();
                using (var cmd = new System.Data.Odbc.OdbcCommand(sql, cn)) cmd.ExecuteNonQuery();
            }
        }

        static long Count(Repository repo, string where = "") =>
            Convert.ToInt64(repo.Scalar("SELECT COUNT(*) FROM alch_date_dim" + where));

        static ALDateDimGenerator Generator(Repository repo, int years, bool drop) =>
            new ALDateDimGenerator(repo.ConnectionString, "alch_date_dim", new DateTime(2024, 3, 1), years, drop, false, "public_holiday", false);

        [Fact]
        public void GenerateTwoYears_GivesEveryDayWithItsPeriodsAndHolidays()
        {
            using (var repo = new Repository())
            {
                Exec(repo, "INSERT INTO public_holiday (name, day, month, years) VALUES ('Christmas Day', 25, 12, '0'), ('Founders Day', 2, 3, '2025')");
                Generator(repo, 2, false).Generate();

                Assert.Equal(730, Count(repo));
                var first = new ALDateDim(repo.ConnectionString, "alch_date_dim");
                Assert.True(first.GetByID(20240301));
                Assert.Equal(new DateTime(2024, 3, 1), first.Datevalue);
                Assert.Equal(new object[] { 2025, 1, "P01", 1, "Q1", 1, 1, "Friday", "Y", "N" },
                    new object[] { first.FinYear, first.FinMonth, first.FinMonthTxt, first.FinQuarter, first.FinQuarterTxt, first.FinDayOfYear, first.CalendarQuarter, first.DayName, first.IsWeekDay, first.PublicHoliday });

                var last = new ALDateDim(repo.ConnectionString, "alch_date_dim");
                Assert.True(last.GetByID(20260228));
                Assert.Equal(new object[] { 2026, 12, 4, 365, 53, "Saturday", "N" },
                    new object[] { last.FinYear, last.FinMonth, last.FinQuarter, last.FinDayOfYear, last.FinWeekOfYear, last.DayName, last.IsWeekDay });

                Assert.Equal(2, Count(repo, " WHERE public_holiday = 'Y' AND public_holiday_name = 'Christmas Day'"));
                Assert.Equal("Y", repo.Scalar("SELECT public_holiday FROM alch_date_dim WHERE date_key = 20250302"));
                Assert.Equal("N", repo.Scalar("SELECT public_holiday FROM alch_date_dim WHERE date_key = 20240302"));
                Assert.Equal(730, new ALDateDim(repo.ConnectionString, "alch_date_dim").GetListOf().Count);
            }
        }

        [Fact]
        public void GeneratingAgain_ReplacesTheDaysOrDropsTheTable()
        {
            using (var repo = new Repository())
            {
                Generator(repo, 2, false).Generate();
                Generator(repo, 1, false).Generate();
                Assert.Equal(730, Count(repo));
                Generator(repo, 1, true).Generate();
                Assert.Equal(365, Count(repo));
            }
        }
    }
}

namespace DateDimensionBuilder.Tests
{
    public class HolidayTabTests
    {
        [Fact]
        public void AddingAndDeletingAHolidayOnTheSelectedTab_KeepsTheGridAndStoresBoth()
        {
            using (var repo = new Repository())
            {
                repo.Scalar("INSERT INTO public_holiday (name, day, month, years) VALUES ('Christmas Day', 25, 12, '0'), ('Boxing Day', 26, 12, '0')");
                using (var form = new frmDateDimBuilder("alch_date_dim", true) { ConnectionString = repo.ConnectionString })
                {
                    form.Show();
                    form.TabControl1.SelectedTab = form.tabHolidays;
                    System.Windows.Forms.Application.DoEvents();
                    var grid = (IXTABEX.UcDataGrid)form.pnlHolidays.Controls[0];
                    Assert.Equal(2, grid.RowCount);
                    Assert.Equal("Christmas Day", grid.GetCellValue(0, 0));

                    // A new row puts the grid into edit: focus entering the page must not rebuild it.
                    form.btnAdd.PerformClick();
                    Assert.Same(grid, form.pnlHolidays.Controls[0]);
                    Assert.False(grid.IsDisposed);
                    Assert.Equal(3, grid.RowCount);
                    Assert.Equal(new[] { "1", "1" }, new[] { grid.GetCellValue(2, 1), grid.GetCellValue(2, 2) });

                    grid.DeleteRecord(0);
                    Assert.Equal(2L, Convert.ToInt64(repo.Scalar("SELECT COUNT(*) FROM public_holiday")));
                    Assert.Equal(0L, Convert.ToInt64(repo.Scalar("SELECT COUNT(*) FROM public_holiday WHERE name = 'Christmas Day'")));
                }
            }
        }
    }
}
