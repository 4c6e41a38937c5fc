namespace InTheHand.Runtime.InteropServices
{
    /// <summary>
    /// The OLE VARIANT type tags used by ComObject and ComMarshal, with their standard VARENUM
    /// values. The underlying type is int, so a VarEnum[] reaches native code as 32-bit entries.
    /// </summary>
    public enum VarEnum
    {
        VT_EMPTY = 0,
        VT_NULL = 1,
        VT_I2 = 2,
        VT_I4 = 3,
        VT_R4 = 4,
        VT_R8 = 5,
        VT_CY = 6,
        VT_DATE = 7,
        VT_BSTR = 8,
        VT_DISPATCH = 9,
        VT_ERROR = 10,
        VT_BOOL = 11,
        VT_VARIANT = 12,
        VT_UNKNOWN = 13,
        VT_DECIMAL = 14,
        VT_I1 = 16,
        VT_UI1 = 17,
        VT_UI2 = 18,
        VT_UI4 = 19,
        VT_I8 = 20,
        VT_UI8 = 21,
        VT_CLSID = 72
    }
}
