/*
 * Defines a COM exception that keeps its HRESULT in its own field, returns it from ErrorCode and
 * puts it in hexadecimal ahead of the base text in ToString.
 */
using System;
using System.Runtime.InteropServices;

namespace InTheHand.Runtime.InteropServices
{
    public sealed class ComException : ExternalException
    {
        private int m_errorCode;

        public ComException()
        {
        }

        public ComException(string message)
            : base(message)
        {
        }

        public ComException(string message, int errorCode)
            : base(message, errorCode)
        {
            m_errorCode = errorCode;
        }

        public ComException(string message, Exception inner)
            : base(message, inner)
        {
        }

        /// <summary>
        /// Only the (message, errorCode) constructor sets the field, so exceptions built by the
        /// other constructors report zero here.
        /// </summary>
        public override int ErrorCode
        {
            get { return m_errorCode; }
        }

        public override string ToString()
        {
            return m_errorCode.ToString("X") + " " + base.ToString();
        }

    }
}
