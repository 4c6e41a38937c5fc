/*
 * Wraps a raw COM interface pointer and calls its methods by vtable byte offset through
 * DispCallFunc. Each argument is packed into a 16-byte VARIANT whose value sits at offset 8, and
 * each result is read from offset 8 of a returned VARIANT. An instance gets its pointer either
 * directly or by creating an in-process object from a ProgID or CLSID, requested as IUnknown.
 * Derived classes build typed properties on PropertyGet and PropertySet, which marshal values by
 * VarEnum and turn failed HRESULTs into exceptions. Pointers are handled as 32-bit values
 * throughout. Dispose and the finalizer share one path that calls Release once and clears the
 * pointer, after which Invoke throws ObjectDisposedException.
 */
using System;
using System.Runtime.InteropServices;
using InTheHand.Runtime.InteropServices;
using InTheHand.Runtime.InteropServices.ComTypes;
using VarEnum = InTheHand.Runtime.InteropServices.VarEnum;

namespace InTheHand
{
    public class ComObject : IDisposable
    {
        /// <summary>
        /// CoCreateInstance fills ppv with the new interface pointer and returns an HRESULT.
        /// </summary>
        [DllImport("ole32.dll", SetLastError=true)]
        static extern int CoCreateInstance(ref Guid rclsid, IntPtr pUnkOuter,
            int dwClsContext, ref Guid riid, ref IntPtr ppv);
        /// <summary>
        /// Restricts creation to servers loaded into this process as a DLL.
        /// </summary>
        const int CLSCTX_INPROC_SERVER = 1;

        /// <summary>
        /// DispCallFunc calls the function at byte offset oVft in the vtable of pvInstance. It
        /// passes cActuals arguments, each given by a VarEnum type and a pointer to its VARIANT,
        /// and writes the result VARIANT into pvargResult.
        /// </summary>
        [DllImport("oleaut32.dll", SetLastError = true)]
        static extern int DispCallFunc(IntPtr pvInstance, int oVft,
            CALLCONV CallConv, VarEnum vtReturn, int cActuals, VarEnum[] prgvt,
            IntPtr[] prgpvarg, byte[] pvargResult);

        /// <summary>
        /// Looks up the CLSID registered for a ProgID.
        /// </summary>
        [DllImport("ole32.dll")]
        static extern int CLSIDFromProgID(
         [MarshalAs(UnmanagedType.LPWStr)] string lpsz,
         ref Guid pclsid);

        /// <summary>
        /// mClsid stays empty because no class is known here. Dispose calls Release on this
        /// pointer, so the instance takes over one reference to it.
        /// </summary>
        protected internal ComObject(IntPtr pointer)
        {
            mClsid = Guid.Empty;
            mPointer = pointer;
        }

        /// <summary>
        /// CLSIDFromProgID fills mClsid before creation, and a failed lookup throws before any
        /// object is created, so mPointer is never set.
        /// </summary>
        protected internal ComObject(string progid)
        {
            int hr = CLSIDFromProgID(progid, ref mClsid);
            ComMarshal.ThrowExceptionForHR(hr);
            mPointer = CreateInstance(mClsid);
        }

        /// <summary>
        /// The class ID is kept in mClsid and the object is created from it directly.
        /// </summary>
        protected internal ComObject(Guid clsid)
        {
            mClsid = clsid;
            mPointer = CreateInstance(mClsid);
        }

        /// <summary>
        /// The returned pointer is an IUnknown, whose vtable begins with QueryInterface, AddRef and
        /// Release at byte offsets 0, 4 and 8. These are the offsets used by QueryInterface, AddRef
        /// and Dispose below.
        /// </summary>
        protected IntPtr CreateInstance(Guid Clsid)
        {
            IntPtr ptr = IntPtr.Zero;
            Guid IID_IUnknown = new Guid("00000000-0000-0000-C000-000000000046");
            // A failed creation throws the exception its result maps to, as an unknown ProgID does.
            int hr = CoCreateInstance(ref Clsid, IntPtr.Zero, CLSCTX_INPROC_SERVER,
                ref IID_IUnknown, ref ptr);
            ComMarshal.ThrowExceptionForHR(hr);
            return ptr;
        }

        /// <summary>
        /// Calls the second IUnknown slot, at offset 4, and returns the new reference count read
        /// from the result VARIANT.
        /// </summary>
        protected int AddRef()
        {
            return this.Invoke(0x4);
        }

        /// <summary>
        /// Works on any pointer, not only one held by a ComObject; 2 * 4 selects the third vtable
        /// slot with 4-byte entries. Returns the remaining reference count, while a zero pointer
        /// throws ArgumentNullException.
        /// </summary>
        internal static int Release(IntPtr pIUnknown)
        {
            if (pIUnknown != IntPtr.Zero)
            {
                // Receives the result VARIANT, whose 4-byte VT_I4 value lies at offset 8, where
                // BitConverter reads it.
                byte[] returnValue = new byte[16];
                int hr = DispCallFunc(
                    pIUnknown,
                    2 * 4,
                    CALLCONV.CC_CDECL,
                    VarEnum.VT_I4,
                    0,
                    null,
                    null,
                    returnValue);
                ComMarshal.ThrowExceptionForHR(hr);
                // Get the return value out of the array.
                return BitConverter.ToInt32(returnValue, 8);
            }
            throw new ArgumentNullException();
        }

        /// <summary>
        /// The raw pointer, which is zero once the instance has been disposed.
        /// </summary>
        internal IntPtr Handle
        {
            get { return mPointer; }
        }

        #region IDispatch

        /// <summary>
        /// Calls a method that takes no arguments.
        /// </summary>
        protected int Invoke(int ofs)
        {
            return this.Invoke(ofs, null, null);
        }

        /// <summary>
        /// ofs is a byte offset into the vtable, so slot n is 4 * n. types and values must have
        /// equal length, and each entry of values points to a VARIANT; a null types passes zero
        /// arguments. The returned int is the called method's own 32-bit result, which for property
        /// accessors is their HRESULT.
        /// </summary>
        protected int Invoke(int ofs, VarEnum[] types, IntPtr[] values)
        {
            if (mPointer != IntPtr.Zero)
            {
                byte[] retVal = new byte[16];
                int args = 0;
                if (types != null)
                    args = types.Length;
                DispCallFunc(mPointer, ofs, CALLCONV.CC_CDECL, VarEnum.VT_I4,
                    args, types, values, retVal);

                return BitConverter.ToInt32(retVal, 8);
            }
            else
                throw new ObjectDisposedException(null,"COM Object has been released");
        }

        /// <summary>
        /// One 32-byte block holds both the argument VARIANT, in its first 16 bytes, and the slot
        /// the callee writes, in its last 16. The argument carries the slot's address as VT_I4. The
        /// value is decoded by type before the HRESULT is checked, and the block is freed whether
        /// or not that check throws. Types not listed return null.
        /// </summary>
        protected object PropertyGet(int ofs, VarEnum type)
        {
            object prop = null;

            IntPtr[] values = new IntPtr[1];
            values[0] = ComMarshal.AllocHGlobal(32);

            // For a block at 0x1000, the output slot is at 0x1010, and that address is stored at
            // 0x1008, the argument VARIANT's value field.
            IntPtr output = (IntPtr)(values[0].ToInt32()+16);
            // write out the location of the return value
            Marshal.WriteInt32(values[0], 8, output.ToInt32());
                
            int hr = this.Invoke(ofs, new VarEnum[1] { VarEnum.VT_I4}, values);

            switch (type)
            {
                case VarEnum.VT_I2:
                    prop = Marshal.ReadInt16(values[0], 16);
                    break;
                case VarEnum.VT_I4:
                case VarEnum.VT_ERROR:
                    prop = Marshal.ReadInt32(values[0], 16);
                    break;
                case VarEnum.VT_BOOL:
                    // Any nonzero 16-bit value counts as true, so both -1 and 1 read as true.
                    short i = Marshal.ReadInt16(values[0], 16);
                    prop = (i != 0 ? true : false);
                    break;
                case VarEnum.VT_VARIANT:
                    // The whole 16-byte slot is read as a VARIANT, not only its value bytes.
                    prop = ComMarshal.GetObjectForNativeVariant(output);
                    break;
                case VarEnum.VT_DISPATCH:
                case VarEnum.VT_UNKNOWN:
                     // The raw interface pointer is returned as an IntPtr, without a ComObject
                     // around it.
                     prop = (IntPtr)Marshal.ReadInt32(values[0], 16);
                     break;
                case VarEnum.VT_BSTR:
                    // The string is copied into managed memory and the getter's BSTR is freed
                    // here; a null BSTR gives an empty string.
                    IntPtr ptr = (IntPtr)Marshal.ReadInt32(values[0], 16);
                    if (ptr != IntPtr.Zero)
                    {
                        prop = ComMarshal.PtrToStringBSTR(ptr);
                        ComMarshal.FreeBSTR(ptr);
                    }
                    else
                        prop = "";
                    break;
                case VarEnum.VT_R4:
                    prop = (float)Marshal.PtrToStructure(output, typeof(float));
                break;
                case VarEnum.VT_R8:
                    prop = (double)Marshal.PtrToStructure(output, typeof(double));
                    break;
                // .net date handling
                case VarEnum.VT_DATE:
                    // The OLE Automation date is stored as a double count of days and is converted
                    // to a DateTime.
                    double dateOriginal = (double)Marshal.PtrToStructure(output, typeof(double));
                    prop = ComDateTime.FromOADate(dateOriginal);
                    break;
                // .net currency handling
                case VarEnum.VT_CY:
                    // VT_CY is a 64-bit integer scaled by 10,000, so for example 12345 becomes
                    // 1.2345.
                    long curOriginal = (long)Marshal.PtrToStructure(output, typeof(long));
                    prop = ComDecimal.FromOACurrency(curOriginal);
                    break;
                default:
                    break;
            }

            try
            {
                ComMarshal.ThrowExceptionForHR(hr);
            }
            finally
            {
                   ComMarshal.FreeHGlobal(values[0]);
            }
            return prop;
        }

        /// <summary>
        /// Passes the value itself as a single argument of the given type, in a 16-byte VARIANT
        /// with the value at offset 8. For types not listed, the buffer is passed as allocated.
        /// </summary>
        protected void PropertySet(int ofs, VarEnum type, object newvalue)
        {

            IntPtr[] values = new IntPtr[1];
            values[0] = ComMarshal.AllocHGlobal(16);
            // write out the parameter
            switch (type)
            {
                case VarEnum.VT_I2:
                    Marshal.WriteInt16(values[0], 8, (short)newvalue);
                    break;
                case VarEnum.VT_I4:
                case VarEnum.VT_ERROR:
                    Marshal.WriteInt32(values[0], 8, (int)newvalue);
                    break;
                case VarEnum.VT_BOOL:
                    // True is written as -1, the VARIANT_TRUE value, and false as 0.
                    Marshal.WriteInt32(values[0], 8, ((bool)newvalue) ? -1 : 0);
                    break;
                case VarEnum.VT_DISPATCH:
                case VarEnum.VT_UNKNOWN:
                    // Only the address is passed, and no AddRef is made here for the callee.
                    Marshal.WriteInt32(values[0], 8, ((IntPtr)newvalue).ToInt32());
                    break;
                case VarEnum.VT_BSTR:
                    // The BSTR allocated here is read back from offset 8 and freed in the finally
                    // block after the call.
                    IntPtr str = ComMarshal.StringToBSTR((string)newvalue);
                    Marshal.WriteInt32(values[0], 8, str.ToInt32());
                    break;
                case VarEnum.VT_R4:
                    Marshal.StructureToPtr((float)newvalue,
                        (IntPtr)(values[0].ToInt32() + 8), false);
                    break;
                case VarEnum.VT_R8:
                    Marshal.StructureToPtr((double)newvalue,
                        (IntPtr)(values[0].ToInt32() + 8), false);
                    break;
                // .net date handling
                case VarEnum.VT_DATE:
                    double dateOriginal = ComDateTime.ToOADate((DateTime)newvalue);
                    Marshal.StructureToPtr(dateOriginal,
                        (IntPtr)(values[0].ToInt32() + 8), false);
                    break;
                // .net currency handling
                case VarEnum.VT_CY:
                    long curOriginal = ComDecimal.ToOACurrency((decimal)newvalue);
                    Marshal.StructureToPtr(curOriginal,
                        (IntPtr)(values[0].ToInt32() + 8), false);
                    break;
                case VarEnum.VT_VARIANT:
                    // Here the converter fills the whole VARIANT, type tag included, not just the
                    // value field.
                    ComMarshal.GetNativeVariantForObject(newvalue, values[0]);
                    break;
                default:
                    break;
            }
            // The VarEnum passed is the property's own type, unlike PropertyGet, which passes a
            // pointer as VT_I4.
            int hr = this.Invoke(ofs,new VarEnum[1] {type}, values);

            try
            {
                ComMarshal.ThrowExceptionForHR(hr);
            }
            finally
            {
                // free the BSTR allocation
                if (type == VarEnum.VT_BSTR)
                {
                    ComMarshal.FreeBSTR((IntPtr)Marshal.ReadInt32(values[0], 8));
                }
                ComMarshal.FreeHGlobal(values[0]);
            }
        }

        #endregion

        #region IUnknown

        /// <summary>
        /// Calls slot 0 with two VT_I4 arguments: a pointer to a 16-byte copy of the IID and a
        /// pointer to a 4-byte slot that receives the interface. The slot is read and every buffer
        /// freed before the HRESULT is checked, so a failure still frees them. The returned pointer
        /// is not wrapped, and it is not released here.
        /// </summary>
        protected IntPtr QueryInterface(Guid iid)
        {
            IntPtr ptr = IntPtr.Zero;
            VarEnum[] vars = new VarEnum[] { VarEnum.VT_I4, VarEnum.VT_I4 };
            IntPtr[] ar = new IntPtr[2];
            IntPtr guidPtr = ComMarshal.AllocHGlobal(16);
            Marshal.Copy(iid.ToByteArray(), 0, guidPtr,16);
            ar[0] = ComMarshal.AllocHGlobal(16);
            Marshal.WriteInt32(ar[0], 8, guidPtr.ToInt32());
            IntPtr interfacePtr = ComMarshal.AllocHGlobal(4);
            ar[1] = ComMarshal.AllocHGlobal(16);
            Marshal.WriteInt32(ar[1], 8, interfacePtr.ToInt32());
            int hr = Invoke(0, vars, ar);
            ptr = (IntPtr)Marshal.ReadInt32(interfacePtr);
            ComMarshal.FreeHGlobal(guidPtr);
            ComMarshal.FreeHGlobal(interfacePtr);
            ComMarshal.FreeHGlobal(ar[0]);
            ComMarshal.FreeHGlobal(ar[1]);
            ComMarshal.ThrowExceptionForHR(hr);
            return ptr;

        }

        #endregion

        /// <summary>
        /// Raised from Dispose just after the pointer is released. It fires at most once per
        /// pointer, and may fire during finalization when Dispose was never called.
        /// </summary>
        public event EventHandler Disposed;

        /// <summary>
        /// Release at offset 8 runs only while the pointer is nonzero, and the pointer is cleared
        /// right after, so later calls do nothing. The disposing flag is not consulted, so the
        /// finalizer path releases too.
        /// </summary>
        protected virtual void Dispose(bool disposing)
        {
            if (this.mPointer != IntPtr.Zero)
            {
                this.Invoke(0x8);
                this.mPointer = IntPtr.Zero;
                if (Disposed != null)
                    Disposed(this, new EventArgs());
            }
            GC.KeepAlive(mPointer);
        }

        /// <summary>
        /// Finalization is suppressed because the reference has already been released.
        /// </summary>
        public void Dispose()
        {
            this.Dispose(true);
            GC.SuppressFinalize(this);
        }


        /// <summary>
        /// Releases the reference when Dispose was never called.
        /// </summary>
        ~ComObject()
        {
            Dispose(false);
        }

        protected bool IsDisposed
        {
            get { return (this.mPointer == IntPtr.Zero); }
        }

        /// <summary>
        /// Guid.Empty when the instance was built from a raw pointer.
        /// </summary>
        protected Guid mClsid;
        /// <summary>
        /// Zero marks the instance as disposed, for IsDisposed and Invoke.
        /// </summary>
        protected IntPtr mPointer;
    }
}
