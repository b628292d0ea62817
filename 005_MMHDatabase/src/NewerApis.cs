using System.Globalization;
using Microsoft.EntityFrameworkCore.Infrastructure;

// .NET 6 and EF Core 7 members that Mono 6.8 and EF Core 3.1 lack, in the namespaces where the
// newer frameworks have them, so that callers compile unchanged.
namespace System
{
  /// <summary>
  /// A date without a time of day (.NET 6's DateOnly, only the members used here); stored in SQLite
  /// as "yyyy-MM-dd" text.
  /// </summary>
  public readonly struct DateOnly
  {
    private readonly DateTime _date;
    private DateOnly(DateTime date) { _date = date.Date; }
    public static DateOnly FromDateTime(DateTime dateTime) => new DateOnly(dateTime);
    public static DateOnly Parse(string s) => new DateOnly(DateTime.ParseExact(s, "yyyy-MM-dd", CultureInfo.InvariantCulture));
    public DateTime ToDateTime(TimeOnly time) => _date + time.ToTimeSpan();
    public override string ToString() => _date.ToString("yyyy-MM-dd", CultureInfo.InvariantCulture);
  }

  /// <summary>A time of day (.NET 6's TimeOnly, only the members used here).</summary>
  public readonly struct TimeOnly
  {
    private readonly TimeSpan _time;
    private TimeOnly(TimeSpan time) { _time = time; }
    public static TimeOnly Parse(string s) => new TimeOnly(TimeSpan.Parse(s, CultureInfo.InvariantCulture));
    public TimeSpan ToTimeSpan() => _time;
  }
}

namespace Microsoft.EntityFrameworkCore
{
  public static class DatabaseFacadeExecuteSqlExtensions
  {
    /// <summary>EF Core 7's ExecuteSql: the interpolated values are sent as parameters.</summary>
    public static int ExecuteSql(this DatabaseFacade database, System.FormattableString sql) => database.ExecuteSqlInterpolated(sql);
  }
}
