/*
 * xUnit tests that pin down the library's observable results. They check the exact numbers of the
 * date and currency conversions, which HRESULTs throw and which exception types they become,
 * native block and BSTR layouts, the VARIANT encoding of each supported type, and the reference
 * counting and disposal of a native component. The component tests rely on the native class
 * "CeStub.Value" being available. Each test frees the native memory it allocates, using the
 * function that matches the allocator.
 */
using System;
using InTheHand;
using InTheHand.Example;
using InTheHand.Runtime.InteropServices;
using InTheHand.Win32;
using Xunit;
using Marshal = System.Runtime.InteropServices.Marshal;
using VarEnum = InTheHand.Runtime.InteropServices.VarEnum;

namespace InTheHand.Tests
{
    public class LibraryTests
    {
        static readonly Guid IID_IUnknown = new Guid("00000000-0000-0000-C000-000000000046");

        [Fact]
        public void DateConvertsToAndFromOleDate()
        {
            DateTime date = new DateTime(2024, 5, 6, 18, 0, 0);
            Assert.Equal(45418.75, ComDateTime.ToOADate(date));
            Assert.Equal(date, ComDateTime.FromOADate(45418.75));
        }

        [Fact]
        public void DateBefore1899KeepsItsTimeOfDayAsAPositiveFraction()
        {
            DateTime date = new DateTime(1776, 7, 4, 18, 0, 0);
            // Before the 1899-12-30 epoch, the integer part counts days backwards, but the
            // fraction still adds time forwards. So -45103.75 means 45103 days back, then 18:00,
            // and -0.5 is noon on the epoch day itself.
            Assert.Equal(-45103.75, ComDateTime.ToOADate(date));
            Assert.Equal(date, ComDateTime.FromOADate(-45103.75));
            Assert.Equal(new DateTime(1899, 12, 30, 12, 0, 0), ComDateTime.FromOADate(-0.5));
        }

        [Fact]
        public void MinValueIsASentinelAndEarlierYearsOverflow()
        {
            // DateTime.MinValue is not converted by its real distance from the epoch; it maps to
            // the fixed value 949998 and back.
            Assert.Equal(949998d, ComDateTime.ToOADate(DateTime.MinValue));
            Assert.Equal(DateTime.MinValue, ComDateTime.FromOADate(949998d));
            Assert.Throws<OverflowException>(() => ComDateTime.ToOADate(new DateTime(99, 12, 31)));
        }

        [Fact]
        public void DecimalConvertsToAndFromCurrency()
        {
            Assert.Equal(12345678L, ComDecimal.ToOACurrency(1234.5678m));
            Assert.Equal(-1234.5678m, ComDecimal.FromOACurrency(-12345678L));
        }

        [Fact]
        public void HResultThrowsMappedException()
        {
            // A mapped HRESULT becomes a .NET exception whose InnerException is a ComException
            // carrying the original code.
            var e = Assert.Throws<InvalidCastException>(() => ComMarshal.ThrowExceptionForHR(unchecked((int)0x80004002)));
            Assert.Equal(unchecked((int)0x80004002), ((ComException)e.InnerException).ErrorCode);
        }

        [Fact]
        public void ThreeCodesReturnAndUnmappedCodesThrowComException()
        {
            // A success code and these three failure codes all return without throwing.
            foreach (uint hr in new uint[] { 0, 0x80004004, 0x80070006, 0x80070578 })
                ComMarshal.ThrowExceptionForHR((int)hr);
            var e = Assert.Throws<ComException>(() => ComMarshal.ThrowExceptionForHR(unchecked((int)0x80020005)));
            Assert.Equal(unchecked((int)0x80020005), e.ErrorCode);
        }

        [Fact]
        public void ErrorCodeIsReadThroughTheBaseException()
        {
            // The code is read through an ExternalException reference, so ComException must store
            // it in the base class.
            System.Runtime.InteropServices.ExternalException e = new ComException("Error", unchecked((int)0x80020005));
            Assert.Equal(unchecked((int)0x80020005), e.ErrorCode);
        }

        [Fact]
        public void NativeMemoryIsAllocatedResizedAndRead()
        {
            IntPtr mem = ComMarshal.AllocHGlobal(8);
            Assert.Equal(0L, Marshal.ReadInt64(mem));
            Marshal.WriteInt32(mem, 0, 0x1234);
            // Growing to 4096 bytes may move the block, but the first int keeps its value.
            mem = ComMarshal.ReAllocHGlobal(mem, 4096);
            Assert.Equal(0x1234, Marshal.ReadInt32(mem));

            IntPtr task = ComMarshal.AllocCoTaskMem(16);
            Marshal.WriteInt32(task, 12, 77);
            task = ComMarshal.ReAllocCoTaskMem(task, 4096);
            Assert.Equal(77, Marshal.ReadInt32(task, 12));
            Marshal.WriteInt32(mem, 4, task.ToInt32());
            Assert.Equal(task, ComMarshal.ReadIntPtr(mem, 4));
            ComMarshal.FreeCoTaskMem(task);
            ComMarshal.FreeHGlobal(mem);

            IntPtr uni = ComMarshal.StringToHGlobalUni("abc");
            Assert.Equal("abc", Marshal.PtrToStringUni(uni));
            ComMarshal.FreeHGlobal(uni);
        }

        [Fact]
        public void ABlockThatCannotGrowThrowsAndStays()
        {
            IntPtr mem = ComMarshal.AllocHGlobal(8);
            Marshal.WriteInt32(mem, 0, 0x1234);
            // A request that cannot be satisfied throws OutOfMemoryException and leaves the
            // original block valid and unchanged, so it still has to be freed.
            Assert.Throws<OutOfMemoryException>(() => ComMarshal.ReAllocHGlobal(mem, int.MaxValue));
            Assert.Equal(0x1234, Marshal.ReadInt32(mem));
            ComMarshal.FreeHGlobal(mem);
        }

        [Fact]
        public void NonAsciiBstrRoundTrips()
        {
            IntPtr bstr = ComMarshal.StringToBSTR("Grüße 😀");
            // "Grüße 😀" is 8 UTF-16 units, because the emoji is a surrogate pair; at 2 bytes each,
            // the prefix is 16.
            Assert.Equal(16, Marshal.ReadInt32(bstr, -4));
            Assert.Equal("Grüße 😀", ComMarshal.PtrToStringBSTR(bstr));
            ComMarshal.FreeBSTR(bstr);
        }

        [Fact]
        public void VariantIsWrittenAndRead()
        {
            IntPtr variant = ComMarshal.AllocHGlobal(16);
            ComMarshal.GetNativeVariantForObject(3.25, variant);
            Assert.Equal((short)VarEnum.VT_R8, Marshal.ReadInt16(variant));
            Assert.Equal(3.25, ComMarshal.GetObjectForNativeVariant(variant));
            ComMarshal.FreeHGlobal(variant);
        }

        [Fact]
        public void EachTypeFamilyRoundTrips()
        {
            IntPtr variant = ComMarshal.AllocHGlobal(16);
            // AllocHGlobal returns zeroed memory, so the tag is 0 (VT_EMPTY) and reads back as
            // null.
            Assert.Null(ComMarshal.GetObjectForNativeVariant(variant));
            foreach (object value in new object[] { (short)-2, -7, (sbyte)-5, (byte)200, (ushort)60000, 4000000000u,
                long.MinValue, ulong.MaxValue, 1.5f, 79228162514264337593543950335m, new DateTime(2020, 1, 2, 3, 0, 0),
                true, DBNull.Value, "Grüße" })
            {
                ComMarshal.GetNativeVariantForObject(value, variant);
                // Assert.Equal compares the boxed values, so each value must come back as its own
                // CLR type; a short must not return as an int.
                Assert.Equal(value, ComMarshal.GetObjectForNativeVariant(variant));
            }
            // Only the last value, the string, left a BSTR at offset 8 to free.
            ComMarshal.FreeBSTR(ComMarshal.ReadIntPtr(variant, 8));

            ComMarshal.GetNativeVariantForObject(new CurrencyWrapper(-1.2345m), variant);
            Assert.Equal(-1.2345m, ComMarshal.GetObjectForNativeVariant(variant));
            ComMarshal.GetNativeVariantForObject(new ErrorWrapper(unchecked((int)0x80070005)), variant);
            // An ErrorWrapper reads back as a ComException, and a CurrencyWrapper reads back as a
            // plain decimal.
            Assert.Equal(unchecked((int)0x80070005), ((ComException)ComMarshal.GetObjectForNativeVariant(variant)).ErrorCode);
            using (ValueObject obj = new ValueObject("CeStub.Value"))
            {
                ComMarshal.GetNativeVariantForObject(new DispatchWrapper(obj), variant);
                Assert.Equal((short)VarEnum.VT_DISPATCH, Marshal.ReadInt16(variant));
                // VT_DISPATCH and VT_UNKNOWN read back as the raw interface pointer, the same
                // value as obj.Pointer.
                Assert.Equal(obj.Pointer, ComMarshal.GetObjectForNativeVariant(variant));
                ComMarshal.GetNativeVariantForObject(new UnknownWrapper(obj), variant);
                Assert.Equal((short)VarEnum.VT_UNKNOWN, Marshal.ReadInt16(variant));
                Assert.Equal(obj.Pointer, ComMarshal.GetObjectForNativeVariant(variant));
            }
            ComMarshal.FreeHGlobal(variant);
        }

        [Fact]
        public void DecimalIsLaidOutInsideTheVariant()
        {
            IntPtr variant = ComMarshal.AllocHGlobal(16);
            ComMarshal.GetNativeVariantForObject(-1.25m, variant);
            byte[] bytes = new byte[16];
            Marshal.Copy(variant, bytes, 0, 16);
            // The tag (14) occupies the DECIMAL's reserved first 2 bytes. They are followed by
            // scale 2, sign 0x80, Hi32 0 and Lo64 125, so the value is -125 / 10^2.
            Assert.Equal(new byte[] { 14, 0, 2, 0x80, 0, 0, 0, 0, 125, 0, 0, 0, 0, 0, 0, 0 }, bytes);
            Marshal.WriteInt32(variant, 4, 1);    // Hi32 1 and Lo64 0, as native code stores 2^64
            Marshal.WriteInt64(variant, 8, 0);
            // With a mantissa of 2^64 = 18446744073709551616, scale 2 and the sign still set, the
            // value reads as -184467440737095516.16.
            Assert.Equal(-184467440737095516.16m, ComMarshal.GetObjectForNativeVariant(variant));
            ComMarshal.FreeHGlobal(variant);
        }

        [Fact]
        public void BooleanIsASixteenBitVariantBool()
        {
            IntPtr variant = ComMarshal.AllocHGlobal(16);
            ComMarshal.GetNativeVariantForObject(true, variant);
            // true is stored as -1 in a 16-bit field at offset 8.
            Assert.Equal((short)-1, Marshal.ReadInt16(variant, 8));
            ComMarshal.GetNativeVariantForObject(0x10000, variant);
            Marshal.WriteInt16(variant, 0, (short)VarEnum.VT_BOOL);    // native code stores false over it
            Marshal.WriteInt16(variant, 8, 0);
            // 0x10000 leaves a bit set above the low 16 bits, so reading false shows that only 16
            // bits are read for VT_BOOL.
            Assert.Equal(false, ComMarshal.GetObjectForNativeVariant(variant));
            ComMarshal.FreeHGlobal(variant);
        }

        [Fact]
        public void UnsupportedTypeIsRefusedBothWays()
        {
            IntPtr variant = ComMarshal.AllocHGlobal(16);
            // Both directions reject what they cannot map: char when writing, and the VT_BYREF tag
            // when reading.
            Assert.Throws<InvalidOleVariantTypeException>(() => ComMarshal.GetNativeVariantForObject('x', variant));
            Marshal.WriteInt16(variant, 0, 0x4003);    // VT_BYREF | VT_I4
            Assert.Throws<InvalidOleVariantTypeException>(() => ComMarshal.GetObjectForNativeVariant(variant));
            ComMarshal.FreeHGlobal(variant);
        }

        [Fact]
        public void SafeArrayIsReadBackFromItsNativeHeader()
        {
            // SafeArray is not public, so the test reaches it through reflection. It writes a
            // native header from Data, then builds a second instance from that header to read the
            // bytes back.
            Type type = typeof(ComMarshal).Assembly.GetType("InTheHand.Runtime.InteropServices.SafeArray");
            IDisposable written = (IDisposable)Activator.CreateInstance(type);
            type.GetProperty("Data").SetValue(written, new byte[] { 1, 2, 3 });
            IntPtr header = (IntPtr)type.GetMethod("ToHLocal").Invoke(written, null);
            object read = Activator.CreateInstance(type, header);
            Assert.Equal(new byte[] { 1, 2, 3 }, type.GetProperty("Data").GetValue(read));
            ComMarshal.FreeHGlobal(header);
            written.Dispose();
        }

        [Fact]
        public void ComponentIsCreatedCalledAndDisposed()
        {
            ValueObject obj = new ValueObject("CeStub.Value");
            obj.Value = 42;
            Assert.Equal(42, obj.Value);
            // Construction holds one reference, so AddRef returns 2. Querying IUnknown returns the
            // same pointer and adds one more (3), and the two Releases bring the count back to 2
            // and then 1.
            Assert.Equal(2, obj.AddReference());
            IntPtr unknown = obj.Query(IID_IUnknown);
            Assert.Equal(obj.Pointer, unknown);
            Assert.Equal(2, ComMarshal.Release(unknown));
            Assert.Equal(1, ComMarshal.Release(obj.Pointer));

            using (ValueObject byClsid = new ValueObject(obj.Clsid))
                Assert.Equal(0, byClsid.Value);

            int disposed = 0;
            obj.Disposed += delegate { disposed++; };
            obj.Dispose();
            obj.Dispose();
            // The Disposed event fires only once, even though Dispose is called twice.
            Assert.Equal(1, disposed);
            Assert.Throws<ObjectDisposedException>(() => obj.Value);
        }

        [Fact]
        public void UnknownClassAndMissingInterfaceThrow()
        {
            var e = Assert.Throws<TypeLoadException>(() => new ValueObject("No.Such.Class"));
            // An unknown ProgID throws TypeLoadException, with a ComException carrying the HRESULT
            // as its inner exception.
            Assert.Equal(unchecked((int)0x800401F3), ((ComException)e.InnerException).ErrorCode);
            using (ValueObject obj = new ValueObject("CeStub.Value"))
                Assert.Throws<InvalidCastException>(() => obj.Query(new Guid("00020400-0000-0000-C000-000000000046")));
        }

        [Fact]
        public void RootKeysCarryTheirHandlesAndNames()
        {
            Assert.Equal(0x80000000u, Registry.ClassesRoot.Handle);
            Assert.Equal(0x80000001u, Registry.CurrentUser.Handle);
            Assert.Equal(0x80000002u, Registry.LocalMachine.Handle);
            Assert.Equal(0x80000003u, Registry.Users.Handle);
            // The root key names start with a backslash.
            Assert.Equal(@"\HKEY_LOCAL_MACHINE", Registry.LocalMachine.Name);
        }
    }
}
