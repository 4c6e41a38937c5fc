/*
 * Converts decimals to and from OLE currency, a 64-bit count of ten-thousandths; ToInt64 truncates
 * any finer digits.
 */
using System;

namespace InTheHand
{
    public sealed class ComDecimal
    {
        private ComDecimal()
        { }
        public static decimal FromOACurrency(long cy)
        {
            return (decimal)cy / 10000;
        }
        public static Int64 ToOACurrency(decimal value)
        {
            return decimal.ToInt64(value * 10000);
        }
    }
}
