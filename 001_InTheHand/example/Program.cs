/*
 * Runs the library's interop helpers in sequence and prints what each step returns. It covers OLE
 * date and currency conversion, HRESULT mapping, native memory and BSTRs, VARIANT round trips, a
 * native component wrapped by ValueObject, and the predefined registry root keys. Steps that may
 * throw go through Show, which prints the exception instead of ending the run, so later steps
 * still execute. Native blocks are freed with the function that matches their allocator. The
 * component is created before the VARIANT loop because two of the wrappers in that loop hold it.
 */
using System;
using System.Globalization;
using InTheHand;
using InTheHand.Runtime.InteropServices;
using InTheHand.Win32;
using Marshal = System.Runtime.InteropServices.Marshal;
using VarEnum = InTheHand.Runtime.InteropServices.VarEnum;

namespace InTheHand.Example
{
    /// <summary>
    /// The native class "CeStub.Value": IUnknown's three slots, then the getter (offset 12) and
    /// setter (offset 16) of an int property.
    /// </summary>
    public class ValueObject : ComObject
    {
        public ValueObject(string progid) : base(progid) { }
        public ValueObject(Guid clsid) : base(clsid) { }

        public Guid Clsid { get { return mClsid; } }
        public IntPtr Pointer { get { return mPointer; } }
        /// <summary>
        /// Exposes the base class's AddRef, which returns the new reference count; the tests expect
        /// 2 right after construction.
        /// </summary>
        public int AddReference() { return AddRef(); }
        /// <summary>
        /// Returns a new interface pointer that carries its own reference, which the caller must
        /// give back with ComMarshal.Release.
        /// </summary>
        public IntPtr Query(Guid iid) { return QueryInterface(iid); }

        public int Value
        {
            get { return (int)PropertyGet(12, VarEnum.VT_I4); }
            set { PropertySet(16, VarEnum.VT_I4, value); }
        }
    }

    static class Program
    {
        /// <summary>
        /// These are the standard interface IDs of IUnknown and IDispatch, used below to query the
        /// component.
        /// </summary>
        static readonly Guid IID_IUnknown = new Guid("00000000-0000-0000-C000-000000000046");
        static readonly Guid IID_IDispatch = new Guid("00020400-0000-0000-C000-000000000046");

        static void Main()
        {
            // Makes doubles and decimals print with a '.' separator whatever the machine's culture
            // is, so the output stays the same everywhere.
            CultureInfo.CurrentCulture = CultureInfo.InvariantCulture;

            // Dates to and from OLE Automation dates
            DateTime date = new DateTime(2024, 5, 6, 18, 0, 0);
            // The tests expect 45418.75 here: 45418 whole days, plus .75 of a day for 18:00.
            // DateTime.MinValue converts to the fixed value 949998, and FromOADate(949998) gives
            // MinValue back.
            double oa = ComDateTime.ToOADate(date);
            Console.WriteLine("ComDateTime: {0:yyyy-MM-dd HH:mm} -> {1} -> {2:yyyy-MM-dd HH:mm}; MinValue -> {3} -> {4}",
                date, oa, ComDateTime.FromOADate(oa), ComDateTime.ToOADate(DateTime.MinValue), ComDateTime.FromOADate(949998d) == DateTime.MinValue ? "MinValue" : "another date");
            // The tests expect year 99 to throw OverflowException, so the conversion runs inside
            // Show.
            Show("   0099-12-31 ->", () => ComDateTime.ToOADate(new DateTime(99, 12, 31)));

            // Decimals to and from OLE currency
            long cy = ComDecimal.ToOACurrency(1234.5678m);
            // Currency is the amount times 10,000 held in a long, so 1234.5678 becomes 12345678.
            Console.WriteLine("ComDecimal: 1234.5678 -> {0} -> {1}", cy, ComDecimal.FromOACurrency(cy));

            // HRESULT to exception
            foreach (uint hr in new uint[] { 0x80004002, 0x80040154, 0x80004004, 0x80020005 })
                Show(string.Format("ThrowExceptionForHR(0x{0:X8}) ->", hr), () => { ComMarshal.ThrowExceptionForHR((int)hr); return "returned"; });

            // Native memory and BSTRs
            IntPtr mem = ComMarshal.AllocHGlobal(8);
            // A fresh block reads as zero, according to the tests.
            Console.Write("AllocHGlobal(8) at 0x{0:X8} holds {1};", mem.ToInt64(), Marshal.ReadInt64(mem));
            Marshal.WriteInt32(mem, 0, 0x1234);
            // The block may move when it grows, so mem must take the returned address; the int
            // written at offset 0 is kept.
            mem = ComMarshal.ReAllocHGlobal(mem, 64);
            IntPtr task = ComMarshal.AllocCoTaskMem(16);
            // Stores the co-task block's address at offset 4, where ReadIntPtr(mem, 4) reads it
            // back below.
            Marshal.WriteInt32(mem, 4, task.ToInt32());
            Console.WriteLine(" ReAllocHGlobal(64) at 0x{0:X8} keeps 0x{1:X}; ReadIntPtr(+4) -> 0x{2:X8} (AllocCoTaskMem)",
                mem.ToInt64(), Marshal.ReadInt32(mem), ComMarshal.ReadIntPtr(mem, 4).ToInt64());
            // ReAllocCoTaskMem returns the block's possibly moved address, and the old value of
            // task must not be used after it.
            task = ComMarshal.ReAllocCoTaskMem(task, 256);
            Console.WriteLine("   ReAllocCoTaskMem(256) at 0x{0:X8}", task.ToInt64());
            ComMarshal.FreeCoTaskMem(task);
            ComMarshal.FreeHGlobal(mem);
            IntPtr uni = ComMarshal.StringToHGlobalUni("Grüße");
            Console.WriteLine("   StringToHGlobalUni(\"Grüße\") -> \"{0}\"", Marshal.PtrToStringUni(uni));
            ComMarshal.FreeHGlobal(uni);
            IntPtr bstr = ComMarshal.StringToBSTR("Grüße 😀");
            // The prefix 4 bytes before the characters counts bytes, not characters: the emoji is
            // a surrogate pair, so 8 UTF-16 units give 16.
            Console.WriteLine("   StringToBSTR(\"Grüße 😀\"): length prefix {0} bytes -> \"{1}\"", Marshal.ReadInt32(bstr, -4), ComMarshal.PtrToStringBSTR(bstr));
            ComMarshal.FreeBSTR(bstr);

            // A native component (created before the VARIANTs, so that they can wrap it)
            ValueObject obj = new ValueObject("CeStub.Value");
            // Dispose raises this event only once; a second Dispose does not raise it again.
            obj.Disposed += delegate { Console.WriteLine("   Disposed raised"); };

            // VARIANTs
            IntPtr variant = ComMarshal.AllocHGlobal(16);
            foreach (object value in new object[] { (short)-2, 42, 3.25, 12.5m, true, date, "Grüße", DBNull.Value, (byte)200, ulong.MaxValue,
                new CurrencyWrapper(1.2345m), new ErrorWrapper(unchecked((int)0x80070005)), new DispatchWrapper(obj), new UnknownWrapper(obj) })
            {
                ComMarshal.GetNativeVariantForObject(value, variant);
                object back = ComMarshal.GetObjectForNativeVariant(variant);
                Console.WriteLine("variant {0} {1} -> {2} -> {3} {4}", value.GetType().Name, Text(value),
                    (VarEnum)Marshal.ReadInt16(variant), back.GetType().Name, Text(back));
                // Writing a string allocates a BSTR and stores its pointer at offset 8, so it is
                // freed here before the next value overwrites it.
                if (value is string)
                    ComMarshal.FreeBSTR(ComMarshal.ReadIntPtr(variant, 8));
            }
            Show("variant Guid ->", () => { ComMarshal.GetNativeVariantForObject(Guid.Empty, variant); return "written"; });
            ComMarshal.FreeHGlobal(variant);

            Console.WriteLine("ComObject \"CeStub.Value\": CLSID {0}, pointer 0x{1:X8}", obj.Clsid, obj.Pointer.ToInt64());
            obj.Value = 42;
            // AddRef leaves one extra reference, which the second Release on the next line gives
            // back.
            Console.WriteLine("   Value = 42 -> Value {0}; AddRef -> {1}", obj.Value, obj.AddReference());
            IntPtr unknown = obj.Query(IID_IUnknown);
            // Arguments are evaluated left to right, so the queried pointer is released first
            // (count 2) and obj.Pointer second, back to 1.
            Console.WriteLine("   QueryInterface(IUnknown) -> 0x{0:X8}; Release -> {1}; Release -> {2}",
                unknown.ToInt64(), ComMarshal.Release(unknown), ComMarshal.Release(obj.Pointer));
            Show("   QueryInterface(IDispatch) ->", () => obj.Query(IID_IDispatch));
            // A second instance made from the same CLSID is a separate object, so its Value starts
            // at 0 and not at 42.
            using (ValueObject second = new ValueObject(obj.Clsid))
                Console.WriteLine("   by CLSID: pointer 0x{0:X8}, Value {1}", second.Pointer.ToInt64(), second.Value);
            Show("   ProgID \"No.Such.Class\" ->", () => new ValueObject("No.Such.Class"));
            obj.Dispose();
            // After Dispose, using the property throws ObjectDisposedException.
            Show("   Value after Dispose ->", () => obj.Value);

            // The predefined registry root keys
            foreach (RegistryKey key in new RegistryKey[] { Registry.ClassesRoot, Registry.CurrentUser, Registry.LocalMachine, Registry.Users })
                Console.WriteLine("Registry: {0} handle 0x{1:X8}", key.Name, key.Handle);
        }

        /// <summary>
        /// Formats a value for the VARIANT lines: wrappers show their contents, and interface
        /// pointers read back as IntPtr are printed in hex.
        /// </summary>
        static string Text(object value)
        {
            if (value is CurrencyWrapper)
                return ((CurrencyWrapper)value).WrappedObject.ToString();
            if (value is ErrorWrapper)
                return string.Format("0x{0:X8}", ((ErrorWrapper)value).ErrorCode);
            if (value is ComException)
                return string.Format("ErrorCode 0x{0:X8}", ((ComException)value).ErrorCode);
            if (value is DispatchWrapper || value is UnknownWrapper)
                return "CeStub.Value";
            if (value is IntPtr)
                return string.Format("0x{0:X8}", ((IntPtr)value).ToInt64());
            if (value is DateTime)
                return ((DateTime)value).ToString("yyyy-MM-dd HH:mm");
            return value.ToString();
        }

        /// <summary>
        /// Runs job and prints its result, or the exception's type and message, so one failing step
        /// does not stop the run.
        /// </summary>
        static void Show(string what, Func<object> job)
        {
            try
            {
                Console.WriteLine("{0} {1}", what, job());
            }
            catch (Exception e)
            {
                Console.WriteLine("{0} {1}: {2}", what, e.GetType().Name, e.Message);
            }
        }
    }
}
