/*
 * Attribute that keeps an UnmanagedType set only by the constructor and read through Value, plus
 * settable public fields for array subtypes, custom marshaling and sizes, named as in the
 * framework's MarshalAsAttribute.
 */
using System;
using System.Runtime.InteropServices;

namespace InTheHand.Runtime.InteropServices
{
    public class ComMarshalAsAttribute : Attribute
    {
        private UnmanagedType m_type;
        public UnmanagedType ArraySubType;
        public string MarshalCookie;
        public string MarshalType;
        public Type MarshalTypeRef;
        public VarEnum SafeArraySubType;
        public Type SafeArrayUserDefinedSubType;
        public int SizeConst;
        public short SizeParamIndex;

        public ComMarshalAsAttribute(UnmanagedType unmanagedType)
        {
            this.m_type = unmanagedType;
        }

        public UnmanagedType Value
        {
            get
            {
                return this.m_type;
            }
        }
    }
}
