using System;

namespace InTheHand
{
    public sealed class ComDateTime
    {
        private ComDateTime()
        { }
        //In .NET an empty date is the lowest date possible so we need to build this in
        //otherwise OA calls to stuff with empty dates fails horribly
        public static double ToOADate(DateTime dt)
        {
            System.DateTime MinDate = new DateTime(100, 1, 1);
            // DateTime.MinValue maps to this sentinel, and FromOADate maps it back, so empty dates
            // round-trip.
            if (dt == DateTime.MinValue)
                return 949998d;
            // Any date before year 100 other than MinValue cannot be expressed and throws.
            if (dt < MinDate)
                throw new OverflowException("The value of this instance cannot be represented as an OLE Automation Date. Dates must be greater than 01/01/100 00:00");

            double dtVal = 0.0;
            System.DateTime dtEmptyDate = new DateTime(1899, 12, 30);
            // Days since 30 Dec 1899 with the time as a fraction, e.g. 31 Dec 1899 12:00 gives
            // 1.5. Before it the whole part counts the days back and the time of day stays a positive
            // fraction, e.g. 29 Dec 1899 06:00 gives -1.25.
            dtVal = (dt - dtEmptyDate).TotalDays;
            if (dtVal < 0)
                dtVal = (dt.Date - dtEmptyDate).TotalDays - dt.TimeOfDay.TotalDays;
            return dtVal;
        }

        public static System.DateTime FromOADate(double d)
        {
            // Reverses the MinValue sentinel written by ToOADate.
            if (d == 949998d)
                return DateTime.MinValue;
            System.DateTime date = new DateTime(1899, 12, 30);
            // Negative values go before 30 Dec 1899: their whole part counts the days back and their
            // fraction is the time of day. Values too large for DateTime make AddDays throw.
            date = d < 0 ? date.AddDays(Math.Truncate(d)).AddDays(-(d % 1)) : date.AddDays(d);
            return date;
        }
    }
}
