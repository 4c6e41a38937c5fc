/*
 * Exception that the ComMarshal variant conversions throw when a .NET type or a variant's vt code
 * has no case in their switches.
 */
using System;
using System.Runtime.InteropServices;

namespace InTheHand.Runtime.InteropServices
{
    public class InvalidOleVariantTypeException : SystemException
    {
        public InvalidOleVariantTypeException()
        { }

        public InvalidOleVariantTypeException(string message)
            : base(message)
        { }

        public InvalidOleVariantTypeException(string message, Exception inner)
            : base(message, inner)
        { }

    }
}
