/*
 * Tests DateConverter's unpadded month/day/year writing and reading, its refusal of bad text, and
 * batch normalization that tries cultures in turn, rewriting the given array or giving null.
 */
using System;
using Converter;
using Xunit;

public class DateConverterTests
{
    [Fact]
    public void LocaleToDBWritesMonthDayYearUnpaddedAndDBtoLocaleReadsItBack()
    {
        var date = new DateTime(2024, 3, 3);
        Assert.Equal("3/3/2024", DateConverter.LocaleToDB(date));
        Assert.Equal(date, DateConverter.DBtoLocale("3/3/2024"));
        Assert.Equal(new DateTime(2024, 12, 25), DateConverter.DBtoLocale(DateConverter.LocaleToDB(new DateTime(2024, 12, 25))));
    }

    [Theory]
    [InlineData("3/3")]
    [InlineData("3/x/2024")]
    [InlineData("2/30/2024")]
    public void DBtoLocaleRefusesAShortNonNumericOrInvalidDate(string text)
    {
        Assert.ThrowsAny<Exception>(() => DateConverter.DBtoLocale(text));
    }

    [Fact]
    public void NormalizeRewritesTheBatchInPlaceInTheFirstCultureThatReadsItAll()
    {
        // "13.05.2024" is read by ru-RU, so the whole batch is read day-first.
        var dates = new[] { "13.05.2024", "01.06.2024" };
        var result = DateConverter.Normalize(dates);
        // Same means the returned array is the caller's own array, rewritten in place.
        Assert.Same(dates, result);
        Assert.Equal(new[] { "5/13/2024", "6/1/2024" }, result);
    }

    [Fact]
    public void NormalizeReadsAnAmbiguousBatchDayFirst()
    {
        // "03/04/2024" fits either order, so expecting "4/3/2024" shows day-first is tried before
        // month-first.
        Assert.Equal(new[] { "4/3/2024" }, DateConverter.Normalize(new[] { "03/04/2024" }));
    }

    [Fact]
    public void NormalizeFallsBackToALaterCultureWhenAnEarlierOneFails()
    {
        // 12/25/2024 has no 25th month for ru-RU, so en-US reads the batch month-first.
        Assert.Equal(new[] { "12/25/2024", "1/2/2025" }, DateConverter.Normalize(new[] { "12/25/2024", "1/2/2025" }));
    }

    [Fact]
    public void NormalizeGivesNullWhenNoCultureReadsEveryDate()
    {
        // One unreadable entry fails every culture, so no partial result comes back.
        Assert.Null(DateConverter.Normalize(new[] { "3/3/2024", "not a date" }));
    }
}
