/*
 * Gives Marshal-style helpers over native calls: allocating, resizing and freeing CoTaskMem and
 * local heap blocks, making and reading BSTRs, converting between .NET values and VARIANTs, and
 * turning failing HRESULTs into .NET exceptions. The VARIANT code writes vt at offset 0 and the
 * payload at offset 8, using ComDecimal for currency, ComDateTime for dates and StringToBSTR for
 * strings. GetObjectForNativeVariant reads the same layout back, with PtrToStringBSTR for strings
 * and a recursive call for VT_VARIANT. Pointers are read and written as 32-bit integers
 * throughout. Memory from the Alloc and StringTo methods belongs to the caller, who frees it with
 * the matching Free method.
 */
using System.Runtime.InteropServices;
using System;

namespace InTheHand.Runtime.InteropServices
{
    public sealed class ComMarshal
    {
        #region Api calls
        /// <summary>
        /// Native entry points; the public wrappers below add the null checks and turn failed
        /// allocations into exceptions.
        /// </summary>
        [DllImport("oleaut32.dll", EntryPoint = "CoTaskMemAlloc", SetLastError = true)]
        private static extern IntPtr CoTaskMemAlloc(int cb);

        [DllImport("coredll.dll", EntryPoint = "LocalAlloc")]
        private static extern IntPtr LocalAlloc(uint uFlags, int uBytes);

        [DllImport("oleaut32.dll", EntryPoint = "SysFreeString", SetLastError = true)]
        private static extern int SysFreeString(IntPtr bstr);

        [DllImport("oleaut32.dll", EntryPoint = "CoTaskMemFree", SetLastError = true)]
        private static extern void CoTaskMemFree(IntPtr ptr);

        [DllImport("coredll.dll", EntryPoint = "LocalFree", SetLastError = true)]
        private static extern IntPtr LocalFree(IntPtr hMem);

        [DllImport("oleaut32.dll", EntryPoint = "SysStringLen", SetLastError = true)]
        private static extern int SysStringLen(IntPtr bstr);

        [DllImport("oleaut32.dll", EntryPoint = "CoTaskMemRealloc", SetLastError = true)]
        private static extern IntPtr CoTaskMemRealloc(IntPtr pv, int cb);

        [DllImport("coredll.dll", EntryPoint = "LocalReAlloc", SetLastError = true)]
        private static extern IntPtr LocalReAlloc(IntPtr hMem, int uBytes, int fuFlags);

        [DllImport("oleaut32.dll", EntryPoint = "SysAllocString", SetLastError = true)]
        private static extern IntPtr SysAllocString(string s);
        #endregion

        private ComMarshal()
        { }
        /// <summary>
        /// A null pointer from the native allocator becomes OutOfMemoryException; the block is
        /// released with FreeCoTaskMem.
        /// </summary>
        public static IntPtr AllocCoTaskMem(int cb)
        {
            IntPtr ptr = CoTaskMemAlloc(cb);
            if (ptr == IntPtr.Zero)
                throw new OutOfMemoryException("There is insufficient memory to allocate CoTaskMem block.");
            return ptr;
        }

        /// <summary>
        /// LPTR asks for a fixed, zero-filled block, which StringToHGlobalUni relies on for its
        /// terminator; a size of zero or less throws ArgumentException before any native call. The
        /// block is released with FreeHGlobal.
        /// </summary>
        public static IntPtr AllocHGlobal(int cb)
        {
            if (cb > 0)
                return LocalAlloc(0x40 /* LPTR */, cb);
            else
                throw new ArgumentException("Size passed to AllocHGlobal must be greater than zero");
        }

        /// <summary>
        /// A zero pointer throws ArgumentNullException instead of reaching SysFreeString, whose
        /// result is discarded.
        /// </summary>
        public static void FreeBSTR(IntPtr ptr)
        {
            if (ptr != IntPtr.Zero)
                SysFreeString(ptr);
            else
                throw new ArgumentNullException("Null pointer passed to FreeBSTR");
        }

        /// <summary>
        /// Like FreeBSTR and FreeHGlobal, a zero pointer throws ArgumentNullException rather than
        /// being ignored.
        /// </summary>
        public static void FreeCoTaskMem(IntPtr ptr)
        {
            if (ptr == IntPtr.Zero)
                throw new ArgumentNullException("Pointer to be freed is a null reference.");
            else
                CoTaskMemFree(ptr);
        }

        public static void FreeHGlobal(IntPtr hlocal)
        {
            if (hlocal != IntPtr.Zero)
                LocalFree(hlocal);
            else
                throw new ArgumentNullException("Null pointer passed to FreeHGlobal");
        }

        /// <summary>
        /// Writes vt at offset 0 and the value at offset 8 (a DECIMAL fills all 16 bytes), the layout
        /// of a 32-bit VARIANT. A null object or pointer writes nothing and leaves the destination
        /// unchanged.
        /// </summary>
        public static void GetNativeVariantForObject(object obj, IntPtr pDstNativeVariant)
        {
            if (obj == null || pDstNativeVariant == IntPtr.Zero)
            {
                return;
            }
            // Wrappers select a COM type that a plain value cannot express, such as a decimal as
            // currency; they are matched by exact type, so a subclass of one reports
            // TypeCode.Object below and throws.
            if (obj.GetType() == typeof(CurrencyWrapper))
            {
                Marshal.WriteInt16(pDstNativeVariant, 0, (short)VarEnum.VT_CY);
                // Currency is the decimal times 10000 as an Int64, e.g. 1.25m becomes 12500 at
                // offset 8.
                long val = ComDecimal.ToOACurrency(((CurrencyWrapper)obj).WrappedObject);
                Marshal.StructureToPtr(val, new IntPtr(pDstNativeVariant.ToInt32() + 8), false);
            }
            else if (obj.GetType() == typeof(ErrorWrapper))
            {
                Marshal.WriteInt16(pDstNativeVariant, 0, (short)VarEnum.VT_ERROR);
                // Only the 32-bit code is written; GetObjectForNativeVariant turns it back into a
                // ComException, not an ErrorWrapper.
                Marshal.WriteInt32(pDstNativeVariant, 8, ((ErrorWrapper)obj).ErrorCode);
            }
            else if (obj.GetType() == typeof(DispatchWrapper))
            {
                Marshal.WriteInt16(pDstNativeVariant, 0, (short)VarEnum.VT_DISPATCH);
                // The wrapped ComObject's Handle is stored as the interface pointer as it is; a
                // null ComObject throws NullReferenceException here.
                Marshal.WriteInt32(pDstNativeVariant, 8, ((ComObject)((DispatchWrapper)obj).WrappedObject).Handle.ToInt32());
            }
            else if (obj.GetType() == typeof(UnknownWrapper))
            {
                Marshal.WriteInt16(pDstNativeVariant, 0, (short)VarEnum.VT_UNKNOWN);
                Marshal.WriteInt32(pDstNativeVariant, 8, ((ComObject)((UnknownWrapper)obj).WrappedObject).Handle.ToInt32());
            }
            else if (obj.GetType() == typeof(IntPtr))
            {
                // IntPtr has TypeCode.Object, so it needs this check before the switch; it is
                // written as VT_I4 and reads back as an int, not an IntPtr.
                Marshal.WriteInt16(pDstNativeVariant, 0, (short)VarEnum.VT_I4);
                Marshal.WriteInt32(pDstNativeVariant, 8, ((IntPtr)obj).ToInt32());
            }
            else
            {
                // Everything else goes by TypeCode; a type with no case, such as char or any class
                // other than string and DBNull, throws InvalidOleVariantTypeException.
                switch (Type.GetTypeCode(obj.GetType()))
                {
                    case TypeCode.DBNull:
                        // DBNull.Value becomes VT_NULL with no payload, which
                        // GetObjectForNativeVariant maps back to DBNull.Value.
                        Marshal.WriteInt16(pDstNativeVariant, 0, (short)VarEnum.VT_NULL);
                        break;
                    case TypeCode.Int16:
                        Marshal.WriteInt16(pDstNativeVariant, 0, (short)VarEnum.VT_I2);
                        Marshal.WriteInt16(pDstNativeVariant, 8, (short)obj);
                        break;
                    case TypeCode.Int32:
                        Marshal.WriteInt16(pDstNativeVariant, 0, (short)VarEnum.VT_I4);
                        Marshal.WriteInt32(pDstNativeVariant, 8, (int)obj);
                        break;
                    case TypeCode.Single:
                        Marshal.WriteInt16(pDstNativeVariant, 0, (short)VarEnum.VT_R4);
                        Marshal.StructureToPtr(obj, new IntPtr(pDstNativeVariant.ToInt32() + 8), false);
                        break;
                    case TypeCode.Double:
                        Marshal.WriteInt16(pDstNativeVariant, 0, (short)VarEnum.VT_R8);
                        Marshal.StructureToPtr(obj, new IntPtr(pDstNativeVariant.ToInt32() + 8), false);
                        break;
                    case TypeCode.Decimal:
                        // A DECIMAL fills the whole variant: vt over its reserved word, then scale,
                        // sign, Hi32 and Lo64, which GetBits holds as flags, hi, then lo and mid.
                        int[] bits = decimal.GetBits((decimal)obj);
                        Marshal.Copy(new int[] { bits[3], bits[2], bits[0], bits[1] }, 0, pDstNativeVariant, 4);
                        // vt must be written after the copy, because the copy's first int, the
                        // flags, covers bytes 0 to 3; for 1.5m GetBits gives lo 15 and flags
                        // 0x00010000, so byte 2 holds scale 1, byte 3 sign 0 and bytes 8 to 11
                        // hold 15.
                        Marshal.WriteInt16(pDstNativeVariant, 0, (short)VarEnum.VT_DECIMAL);
                        break;
                    case TypeCode.DateTime:
                        Marshal.WriteInt16(pDstNativeVariant, 0, (short)VarEnum.VT_DATE);
                        // DateTime.MinValue goes out as ToOADate's special value, and any other
                        // date before year 100 throws OverflowException here.
                        double time = ComDateTime.ToOADate((DateTime)obj);
                        Marshal.StructureToPtr(time, new IntPtr(pDstNativeVariant.ToInt32() + 8), false);
                        break;
                    case TypeCode.String:
                        {
                            // SysAllocString makes a new BSTR that this method does not free; it
                            // lives on in the variant until released with FreeBSTR.
                            IntPtr bstr = StringToBSTR(obj.ToString());
                            Marshal.WriteInt16(pDstNativeVariant, 0, (short)VarEnum.VT_BSTR);
                            Marshal.WriteInt32(pDstNativeVariant, 8, bstr.ToInt32());
                        }
                        break;
                    case TypeCode.Boolean:
                        Marshal.WriteInt16(pDstNativeVariant, 0, (short)VarEnum.VT_BOOL);
                        // VARIANT_TRUE is -1, so true fills bytes 8 to 11 with 0xFF; the reader
                        // checks only the low 16 bits.
                        Marshal.WriteInt32(pDstNativeVariant, 8, ((bool)obj) ? -1 : 0);
                        break;
                    case TypeCode.SByte:
                        Marshal.WriteInt16(pDstNativeVariant, 0, (short)VarEnum.VT_I1);
                        Marshal.StructureToPtr(obj, new IntPtr(pDstNativeVariant.ToInt32() + 8), false);
                        break;
                    case TypeCode.Byte:
                        Marshal.WriteInt16(pDstNativeVariant, 0, (short)VarEnum.VT_UI1);
                        // Only one byte is written; the rest of the payload area keeps its old
                        // contents, which VT_UI1 does not read.
                        Marshal.WriteByte(pDstNativeVariant, 8, (byte)obj);
                        break;
                    case TypeCode.UInt16:
                        Marshal.WriteInt16(pDstNativeVariant, 0, (short)VarEnum.VT_UI2);
                        Marshal.StructureToPtr(obj, new IntPtr(pDstNativeVariant.ToInt32() + 8), false);
                        break;
                    case TypeCode.UInt32:
                        Marshal.WriteInt16(pDstNativeVariant, 0, (short)VarEnum.VT_UI4);
                        Marshal.StructureToPtr(obj, new IntPtr(pDstNativeVariant.ToInt32() + 8), false);
                        break;
                    case TypeCode.Int64:
                        Marshal.WriteInt16(pDstNativeVariant, 0, (short)VarEnum.VT_I8);
                        Marshal.StructureToPtr(obj, new IntPtr(pDstNativeVariant.ToInt32() + 8), false);
                        break;
                    case TypeCode.UInt64:
                        Marshal.WriteInt16(pDstNativeVariant, 0, (short)VarEnum.VT_UI8);
                        Marshal.StructureToPtr(obj, new IntPtr(pDstNativeVariant.ToInt32() + 8), false);
                        break;
                    default:
                        throw new InvalidOleVariantTypeException("Type of obj not supported");
                }
            }
        }

        /// <summary>
        /// Reads vt from offset 0 and the payload from offset 8, the reverse of
        /// GetNativeVariantForObject, though not always to the same type: currency comes back as a
        /// plain decimal, VT_ERROR as a ComException and interface pointers as raw IntPtr values. A
        /// zero pointer throws ArgumentNullException.
        /// </summary>
        public static object GetObjectForNativeVariant(IntPtr pSrcNativeVariant)
        {
            object oVal = null;
            if (pSrcNativeVariant != System.IntPtr.Zero)
            {
                VarEnum vt = (VarEnum)Marshal.ReadInt16(pSrcNativeVariant, 0);
                IntPtr ptr;

                switch (vt)
                {
                    case VarEnum.VT_EMPTY:
                        // VT_EMPTY gives null, while VT_NULL gives DBNull.Value, so callers can
                        // tell the two apart.
                        oVal = null;
                        break;
                    case VarEnum.VT_NULL:
                        oVal = DBNull.Value;
                        break;
                    case VarEnum.VT_I2:
                        oVal = Marshal.ReadInt16(pSrcNativeVariant, 8);
                        break;
                    case VarEnum.VT_I4:
                        oVal = Marshal.ReadInt32(pSrcNativeVariant, 8);
                        break;
                    case VarEnum.VT_R4:
                        oVal = Marshal.PtrToStructure(new IntPtr(pSrcNativeVariant.ToInt32() + 8),
                            typeof(System.Single));
                        break;
                    case VarEnum.VT_R8:
                        oVal = Marshal.PtrToStructure(new IntPtr(pSrcNativeVariant.ToInt32() + 8),
                            typeof(System.Double));
                        break;
                    case VarEnum.VT_CY:
                        long iCy = (long)Marshal.PtrToStructure(new IntPtr(pSrcNativeVariant.ToInt32() + 8),
                            typeof(System.Int64));
                        // The Int64 is divided by 10000, e.g. 12500 becomes 1.25m, returned as a
                        // decimal rather than a CurrencyWrapper.
                        oVal = ComDecimal.FromOACurrency(iCy);
                        break;
                    case VarEnum.VT_DATE:
                        double d = (double)Marshal.PtrToStructure(new IntPtr(pSrcNativeVariant.ToInt32() + 8),
                            typeof(double));
                        // FromOADate maps its special value back to DateTime.MinValue, so a
                        // MinValue written above round-trips.
                        oVal = ComDateTime.FromOADate(d);
                        break;
                    case VarEnum.VT_BSTR:
                        ptr = new IntPtr(Marshal.ReadInt32(pSrcNativeVariant, 8));
                        // A zero BSTR is the COM form of an empty string, so it maps to
                        // String.Empty rather than reaching PtrToStringBSTR, which would throw.
                        if (ptr == IntPtr.Zero)
                            oVal = String.Empty;
                        else
                            oVal = ComMarshal.PtrToStringBSTR(ptr);
                        break;
                    case VarEnum.VT_DISPATCH:
                        // The interface pointer comes back as a raw IntPtr, not wrapped, so a
                        // DispatchWrapper written above does not read back as one.
                        oVal = (IntPtr)Marshal.ReadInt32(pSrcNativeVariant, 8);
                        break;
                    case VarEnum.VT_ERROR:
                        int errorCode = Marshal.ReadInt32(pSrcNativeVariant, 8);
                        // The error is returned as a ComException value, not thrown.
                        oVal = new ComException("Error", errorCode);
                        break;
                    case VarEnum.VT_BOOL:
                        short val = Marshal.ReadInt16(pSrcNativeVariant, 8);
                        // Any nonzero 16-bit value counts as true, not only VARIANT_TRUE (-1).
                        oVal = (val == 0) ? false : true;
                        break;
                    case VarEnum.VT_VARIANT:
                        // Offset 8 holds a pointer to another VARIANT, read by a recursive call; a
                        // zero pointer there makes that call throw ArgumentNullException.
                        IntPtr ByRefVariant = new IntPtr(Marshal.ReadInt32(pSrcNativeVariant, 8));
                        oVal = ComMarshal.GetObjectForNativeVariant(ByRefVariant);
                        break;
                    case VarEnum.VT_UNKNOWN:
                        oVal = (IntPtr)Marshal.ReadInt32(pSrcNativeVariant, 8);
                        break;
                    case VarEnum.VT_DECIMAL:
                        int[] ints = new int[4];
                        // The DECIMAL fills the variant: scale at byte 2, sign at byte 3, then Hi32
                        // and Lo64, the layout GetNativeVariantForObject writes.
                        Marshal.Copy(pSrcNativeVariant, ints, 0, 4);
                        // The decimal constructor takes lo, mid, hi, sign and scale, hence ints 2,
                        // 3, 1; for -1.5m the first int is 0x8001000E, so the sign test is true
                        // and the shift gives 0xFFFF8001, whose low byte is scale 1.
                        oVal = new decimal(ints[2], ints[3], ints[1], ints[0] < 0, (byte)(ints[0] >> 16));
                        break;
                    case VarEnum.VT_I1:
                        oVal = Marshal.PtrToStructure(new IntPtr(pSrcNativeVariant.ToInt32() + 8),
                            typeof(System.SByte));
                        break;
                    case VarEnum.VT_UI1:
                        oVal = Marshal.ReadByte(pSrcNativeVariant, 8);
                        break;
                    case VarEnum.VT_UI2:
                        oVal = Marshal.PtrToStructure(new IntPtr(pSrcNativeVariant.ToInt32() + 8),
                            typeof(System.UInt16));
                        break;
                    case VarEnum.VT_UI4:
                        oVal = Marshal.PtrToStructure(new IntPtr(pSrcNativeVariant.ToInt32() + 8),
                            typeof(System.UInt32));
                        break;
                    case VarEnum.VT_I8:
                        oVal = Marshal.PtrToStructure(new IntPtr(pSrcNativeVariant.ToInt32() + 8),
                            typeof(System.Int64));
                        break;
                    case VarEnum.VT_UI8:
                        oVal = Marshal.PtrToStructure(new IntPtr(pSrcNativeVariant.ToInt32() + 8),
                            typeof(System.UInt64));
                        break;
                    case VarEnum.VT_CLSID:
                        byte[] guidBytes = new byte[16];
                        // VT_CLSID holds a pointer to the 16 GUID bytes rather than the bytes
                        // themselves; they are copied out and passed to the Guid byte-array
                        // constructor.
                        IntPtr ptrguid = (IntPtr)Marshal.ReadInt32(pSrcNativeVariant, 8);
                        Marshal.Copy(ptrguid, guidBytes, 0, 16);
                        oVal = new Guid(guidBytes);
                        break;
                    default:
                        // A vt with no case, including one carrying the VT_ARRAY or VT_BYREF flag
                        // bits, ends here.
                        throw new InvalidOleVariantTypeException("Variant contains an invalid or unsupported type");
                }
                return oVal;
            }
            throw new ArgumentNullException("GetObjectForNativeVariant requires a valid pointer");
        }

        /// <summary>
        /// SysStringLen gives the length in characters, so exactly that many UTF-16 characters are
        /// read and embedded nulls are kept; a zero pointer throws.
        /// </summary>
        public static string PtrToStringBSTR(IntPtr ptr)
        {
            if (ptr != IntPtr.Zero)
            {
                int len = SysStringLen(ptr);
                return Marshal.PtrToStringUni(ptr, len);
            }
            throw new ArgumentNullException("Pointer passed to PtrToStringBSTR is Null");
        }

        /// <summary>
        /// A zero result throws OutOfMemoryException; a failed CoTaskMemRealloc leaves pv
        /// allocated, so the caller still owns it and must free it.
        /// </summary>
        public static IntPtr ReAllocCoTaskMem(IntPtr pv, int cb)
        {
            IntPtr ret = CoTaskMemRealloc(pv, cb);
            if (ret == IntPtr.Zero)
                throw new OutOfMemoryException("There is insufficient memory to satisfy the request.");
            return ret;
        }

        public static IntPtr ReAllocHGlobal(IntPtr pv, int cb)
        {
            // LMEM_MOVEABLE | LMEM_ZEROINIT: a fixed block that cannot grow in place is moved. On
            // failure the old block stays valid.
            IntPtr ret = LocalReAlloc(pv, cb, 0x42);
            if (ret == IntPtr.Zero)
                throw new OutOfMemoryException("There is insufficient memory to satisfy the request.");
            return ret;
        }
        /// <summary>
        /// Delegates to ComObject.Release and returns its result unchanged.
        /// </summary>
        public static int Release(IntPtr pUnk)
        {
            return ComObject.Release(pUnk);
        }

        /// <summary>
        /// Reads 4 bytes, so the pointer is taken as 32 bits, as everywhere else in this class.
        /// </summary>
        public static IntPtr ReadIntPtr(IntPtr ptr)
        {
            return (IntPtr)Marshal.ReadInt32(ptr);
        }

        public static IntPtr ReadIntPtr(IntPtr ptr, int ofs)
        {
            return (IntPtr)Marshal.ReadInt32(ptr, ofs);
        }

        /// <summary>
        /// The returned BSTR belongs to the caller and is released with FreeBSTR;
        /// GetNativeVariantForObject uses this for string values.
        /// </summary>
        public static IntPtr StringToBSTR(string s)
        {
            return SysAllocString(s);
        }

        /// <summary>
        /// Null and empty strings give IntPtr.Zero rather than a buffer. Otherwise "ab" gets a
        /// 6-byte block: 4 bytes of characters are copied and the last 2 stay zero as the
        /// terminator, because AllocHGlobal zero-fills; the block is released with FreeHGlobal.
        /// </summary>
        public static IntPtr StringToHGlobalUni(string s)
        {
            if (s != null && s.Length > 0)
            {
                // copy 1 extra for a trailing null
                IntPtr ptrW = AllocHGlobal((s.Length + 1) * 2);
                Marshal.Copy(s.ToCharArray(), 0, ptrW, s.Length);
                return ptrW;
            }
            else
                return IntPtr.Zero;
        }

        /// <summary>
        /// Success codes, zero or positive, return without throwing. A failure is first wrapped in
        /// a ComException whose message holds the code in decimal, e.g. 0x80004002 gives
        /// HRESULT:-2147467262, and most cases below throw a matching .NET exception with that
        /// ComException as inner exception.
        /// </summary>
        public static void ThrowExceptionForHR(int errorCode)
        {
            if (errorCode < 0)
            {
                ComException comException = new ComException("COM Error encountered, HRESULT:" + errorCode.ToString(), errorCode);
                switch (errorCode)
                {
                    // These three codes break out of the switch, so the method returns without
                    // throwing for them.
                    case unchecked((int)0x80004004):
                    case unchecked((int)0x80070006):
                    case unchecked((int)0x80070578):
                        break;
                    case unchecked((int)0x80040154):
                        throw new TypeLoadException("Class not registered.", comException);
                    case unchecked((int)0x800401F8):
                        throw new TypeLoadException("DLL for class not found.", comException);
                    case unchecked((int)0x8007007E):
                        throw new TypeLoadException("The specified module could not be found.", comException);
                    case unchecked((int)0x80004002):
                        throw new InvalidCastException("No such interface supported", comException);
                    case unchecked((int)0x80020010):
                        throw new InvalidOperationException("Invalid callee.", comException);
                    case unchecked((int)0x80004003):
                        throw new InvalidOperationException("Invalid pointer.", comException);
                    case unchecked((int)0x80070005):
                        throw new System.Security.SecurityException("Access denied.", comException);
                    case unchecked((int)0x800401F3):
                        throw new TypeLoadException("Invalid class string", comException);
                    case unchecked((int)0x8002000E):
                        throw new ArgumentException("Invalid number of parameters", comException);
                    case unchecked((int)0x8002000A):
                        // This case and the file-not-found case throw without the ComException as
                        // inner exception, so the HRESULT is not attached.
                        throw new ArgumentOutOfRangeException("Argument out of present range.");
                    case unchecked((int)0x80070008):
                        throw new OutOfMemoryException("Not enough storage is available to process this command.", comException);
                    case unchecked((int)0x8007000E):
                        throw new OutOfMemoryException("Not enough storage is available to complete this operation.", comException);
                    case unchecked((int)0x80070057):
                        throw new ArgumentException("The parameter is incorrect", comException);
                    case unchecked((int)0x80020007):
                        throw new ArgumentException("No named arguments.", comException);
                    case unchecked((int)0x80070002):
                        throw new System.IO.FileNotFoundException("The system cannot find the file specified.");
                    case unchecked((int)0x80004001):
                        throw new NotSupportedException("The Method or Property is not supported.", comException);
                    case unchecked((int)0x800A0BB9):
                        throw new ArgumentException("The parameter is incorrect.", comException);
                    case unchecked((int)0x80004005):
                        throw new ExternalException("Unspecified Error", comException);
                    case unchecked((int)0x800700B7):
                        throw new System.IO.IOException("Cannot create a file when that file already exists.", comException);
                    default:
                        // A code with no case throws the ComException itself, its ErrorCode
                        // holding the HRESULT.
                        throw comException;
                }
            }
        }
    }
}
