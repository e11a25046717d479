// A stand-in for SQL Server for this project's tests and runs: T-SQL functions registered on SQLite.
using System;
using System.Globalization;
using Microsoft.Data.Sqlite;

namespace SqlServerStandIn
{
    static class Functions
    {
        /// <summary>
        /// A string not in the dashed yyyy-xx-xx form gives null, so the date functions return NULL
        /// for it. SQL Server instead raises a conversion error, or reads other forms such as
        /// 'yyyymmdd'.
        /// </summary>
        static DateTime? D(object v) => v == null || v == DBNull.Value ? (DateTime?)null : v is string s ? Dates.Parse(s, false) ?? Dates.Parse(s, true) : Tds.ToDate(v);
        static object T(DateTime? d) => d.HasValue ? Dates.Text(d.Value) : (object)DBNull.Value;

        static string Part(object p)
        {
            switch (Convert.ToString(p).ToLowerInvariant())
            {
                case "yy": case "yyyy": case "year": return "year";
                case "qq": case "q": case "quarter": return "quarter";
                case "mm": case "m": case "month": return "month";
                // dayofyear and weekday fold into day, so DATEPART(dy, ...) and DATEPART(dw, ...)
                // give the day of the month here, unlike SQL Server, which gives the day of the
                // year and the weekday number.
                case "dy": case "y": case "dayofyear": case "dd": case "d": case "day": case "dw": case "w": case "weekday": return "day";
                case "wk": case "ww": case "week": return "week";
                case "hh": case "hour": return "hour";
                case "mi": case "n": case "minute": return "minute";
                case "ss": case "s": case "second": return "second";
                case "ms": case "millisecond": return "millisecond";
                default: throw new SqlError(155, "'" + p + "' is not a recognized datepart option.");
            }
        }

        static DateTime Add(string part, double n, DateTime d)
        {
            int k = (int)Math.Truncate(n);
            switch (part)
            {
                case "year": return d.AddYears(k);
                case "quarter": return d.AddMonths(3 * k);
                case "month": return d.AddMonths(k);
                case "week": return d.AddDays(7 * k);
                case "day": return d.AddDays(k);
                case "hour": return d.AddHours(k);
                case "minute": return d.AddMinutes(k);
                case "second": return d.AddSeconds(k);
                default: return d.AddMilliseconds(k);
            }
        }

        // Boundaries crossed between a and b, as DATEDIFF counts them.
        static long Diff(string part, DateTime a, DateTime b)
        {
            long Floor(DateTime x, long unit) => (long)Math.Floor(x.Ticks / (double)unit);
            switch (part)
            {
                case "year": return b.Year - a.Year;
                case "quarter": return b.Year * 4 + (b.Month - 1) / 3 - (a.Year * 4 + (a.Month - 1) / 3);
                case "month": return b.Year * 12 + b.Month - (a.Year * 12 + a.Month);
                case "day": return (b.Date - a.Date).Days;
                case "week": return (long)Math.Floor((b.Date - new DateTime(1900, 1, 7)).Days / 7.0) - (long)Math.Floor((a.Date - new DateTime(1900, 1, 7)).Days / 7.0);
                case "hour": return Floor(b, TimeSpan.TicksPerHour) - Floor(a, TimeSpan.TicksPerHour);
                case "minute": return Floor(b, TimeSpan.TicksPerMinute) - Floor(a, TimeSpan.TicksPerMinute);
                case "second": return Floor(b, TimeSpan.TicksPerSecond) - Floor(a, TimeSpan.TicksPerSecond);
                default: return Floor(b, TimeSpan.TicksPerMillisecond) - Floor(a, TimeSpan.TicksPerMillisecond);
            }
        }

        static object DatePart(string part, DateTime d)
        {
            switch (part)
            {
                case "year": return (long)d.Year;
                case "quarter": return (long)((d.Month - 1) / 3 + 1);
                case "month": return (long)d.Month;
                case "day": return (long)d.Day;
                case "week": return (long)CultureInfo.InvariantCulture.Calendar.GetWeekOfYear(d, CalendarWeekRule.FirstDay, DayOfWeek.Sunday);
                case "hour": return (long)d.Hour;
                case "minute": return (long)d.Minute;
                case "second": return (long)d.Second;
                default: return (long)d.Millisecond;
            }
        }

        static object Convert2(object type, object v)
        {
            if (v == null || v == DBNull.Value) return DBNull.Value;
            var t = Convert.ToString(type).ToLowerInvariant();
            if (t.Contains("date") || t.Contains("time")) return T(v is string s ? Dates.Parse(s, true) ?? Dates.Parse(s, false) : Tds.ToDate(v));
            if (t == "bit") return Tds.ToLong(v) != 0 ? 1L : 0L;
            if (t.Contains("int")) return v is string s2 ? (long)double.Parse(s2.Trim(), CultureInfo.InvariantCulture) : (long)Math.Truncate(Convert.ToDouble(v, CultureInfo.InvariantCulture));
            // Precision and scale are ignored: CONVERT(decimal(5,2), 1.234) gives 1.234 here,
            // where SQL Server rounds to 1.23.
            if (t.StartsWith("float") || t.StartsWith("real") || t.StartsWith("dec") || t.StartsWith("num") || t.Contains("money")) return Convert.ToDouble(v, CultureInfo.InvariantCulture);
            if (t.Contains("binary") || t == "image") return v is byte[] ? v : System.Text.Encoding.UTF8.GetBytes(Tds.ToText(v));
            return Tds.ToText(v);
        }

        public static void Register(SqliteConnection c)
        {
            c.CreateFunction("getdate", () => Dates.Text(DateTime.Now), false);
            c.CreateFunction("getutcdate", () => Dates.Text(DateTime.UtcNow), false);
            c.CreateFunction("newid", () => Guid.NewGuid().ToString().ToUpperInvariant(), false);
            c.CreateFunction("dateadd", (object p, object n, object d) => n == DBNull.Value || D(d) == null ? DBNull.Value : T(Add(Part(p), Convert.ToDouble(n, CultureInfo.InvariantCulture), D(d).Value)), true);
            c.CreateFunction("datediff", (object p, object a, object b) => D(a) == null || D(b) == null ? DBNull.Value : (object)Diff(Part(p), D(a).Value, D(b).Value), true);
            c.CreateFunction("datepart", (object p, object d) => D(d) == null ? DBNull.Value : DatePart(Part(p), D(d).Value), true);
            c.CreateFunction("year", (object d) => D(d) == null ? DBNull.Value : (object)(long)D(d).Value.Year, true);
            c.CreateFunction("month", (object d) => D(d) == null ? DBNull.Value : (object)(long)D(d).Value.Month, true);
            c.CreateFunction("day", (object d) => D(d) == null ? DBNull.Value : (object)(long)D(d).Value.Day, true);
            c.CreateFunction("tsql_convert", (object t, object v) => Convert2(t, v), true);
            // The style argument is ignored, unlike SQL Server, where it picks the text format of
            // a date.
            c.CreateFunction("tsql_convert", (object t, object v, object style) => Convert2(t, v), true);
            foreach (var (name, sample, root) in new[] { ("stdev", true, true), ("stdevp", false, true), ("var", true, false), ("varp", false, false) })
                c.CreateAggregate(name, (0.0, 0.0, 0.0), ((double n, double mean, double m2) a, object v) =>
                {
                    if (v == null || v == DBNull.Value) return a;
                    double x = Convert.ToDouble(v, CultureInfo.InvariantCulture), n = a.n + 1, delta = x - a.mean, mean = a.mean + delta / n;
                    return (n, mean, a.m2 + delta * (x - mean));
                }, a =>
                {
                    double den = sample ? a.Item1 - 1 : a.Item1;
                    if (den <= 0) return (double?)null;
                    return root ? Math.Sqrt(a.Item3 / den) : a.Item3 / den;
                }, true);
        }
    }
}
