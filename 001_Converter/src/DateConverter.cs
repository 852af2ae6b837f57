/*
 * Rewrites a batch of date strings as month/day/year text, using the first of five cultures that
 * parses every string. Normalize uses LocaleToDB for its output, and DBtoLocale reads that format
 * back.
 */
namespace Converter
{
    using System;
    using System.Globalization;

    public class DateConverter
    {
        public static DateTime DBtoLocale(string date)
        {
            // Expects month/day/year, so "3/14/2024" splits to year list[2], month list[0] and day
            // list[1]. Fewer than three parts throws.
            string[] list = date.Split(new char[] { '/' });
            return new DateTime(Convert.ToInt32(list[2]), Convert.ToInt32(list[0]), Convert.ToInt32(list[1]));
        }

        public static string LocaleToDB(DateTime date)
        {
            // No zero padding, so 5 March 2024 becomes "3/5/2024".
            return date.Month.ToString() + '/' +
                   date.Day.ToString() + '/' +
                   date.Year;
        }

        public static string[] Normalize(string[] dates)
        {
            // Order matters because the first culture that parses all the dates wins: "01/02/2024"
            // is read day-first as 1 February under ru-RU.
            CultureInfo[] cultureInfos =
            {
                new CultureInfo("ru-RU"),
                new CultureInfo("en-US"),
                new CultureInfo("en-GB"),
                new CultureInfo("fr-FR"),
                new CultureInfo("fr-CA")
            };
            int errorStatus = 0;
            CultureInfo currentCulture = null;

            foreach (var cult in cultureInfos)
            {
                errorStatus = 0;
                foreach (var i in dates)
                {
                    try
                    {
                        Convert.ToDateTime(i, cult);
                    }
                    catch (FormatException)
                    {
                        errorStatus = 1;
                        break;
                    }
                    catch (Exception)
                    {
                        errorStatus = 2;
                        break;
                    }
                }
                if (errorStatus == 0)
                {
                    currentCulture = cult;
                    break;
                }
            }

            if (currentCulture != null)
            {
                int counter = 0;
                foreach (var i in dates)
                {
                    // Overwrites the caller's array in place and returns that same array.
                    dates[counter] = LocaleToDB(Convert.ToDateTime(i, currentCulture));
                    counter++;
                }
                return dates;
            }
            // Reached only when no culture parses every date. An empty array instead passes with
            // ru-RU and comes back empty.
            return null;
        }
    }
}
