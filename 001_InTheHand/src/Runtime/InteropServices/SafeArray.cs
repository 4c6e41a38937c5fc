/*
 * Holds a one-dimensional safe-array header as sequential fields, filled either from native memory
 * or by the default constructor. The element bytes live in an HGlobal buffer that the Data setter
 * allocates and Dispose frees. Bytes come out through the Data getter or through a 24-byte native
 * copy of the header made by ToHLocal.
 */
using System;
using System.Runtime.InteropServices;

namespace InTheHand.Runtime.InteropServices
{
    [StructLayout(LayoutKind.Sequential)]
    internal class SafeArray : IDisposable
    {
        /// <summary>
        /// The four shorts take 2 bytes each at offsets 0 to 6. handle and pvData follow at 8 and
        /// 12, and the single bound's cElements and lBound at 16 and 20, making 24 bytes in all.
        /// </summary>
        short cDims;
        short fFeatures;
        short cbElements;
        short cLocks;
        int handle;
        int pvData;
        int cElements;
        int lBound;

        /// <summary>
        /// Describes one dimension of 1-byte elements with no data yet.
        /// </summary>
        public SafeArray()
        {
            cDims = 1;
            fFeatures = 0;
            cbElements = 1;
            cLocks = 0;
            handle = 0;
            pvData = 0;
            cElements = 0;
            lBound = 0;
        }

        /// <summary>
        /// Copies the header from native memory into this instance's fields in their declared
        /// order.
        /// </summary>
        public SafeArray(IntPtr safePtr)
        {
            Marshal.PtrToStructure(safePtr, this);
        }

        public int Length
        {
            get
            {
                return cElements;
            }
        }

        /// <summary>
        /// Copies cElements bytes starting at pvData; with no elements the result is empty.
        /// </summary>
        public byte[] Data
        {
            get
            {
                byte[] data = new byte[this.Length];
                for (int loop = 0; loop < this.Length; loop++)
                {
                    data[loop] = Marshal.ReadByte(pvData, loop);
                }
                return data;
            }
            set
            {
                // A null value throws NullReferenceException. The new buffer is owned by this
                // instance and freed by Dispose, or here when Data is set again.
                this.cElements = value.Length;
                // The new buffer is allocated before the old one is freed. For a 3-byte value,
                // cElements becomes 3 and three bytes are copied.
                int old = pvData;
                this.pvData = ComMarshal.AllocHGlobal(cElements).ToInt32();
                if (old != 0)
                    ComMarshal.FreeHGlobal(old);
                for (int loop = 0; loop < this.cElements; loop++)
                {
                    Marshal.WriteByte(pvData, loop, value[loop]);
                }
            }
        }

        public override string ToString()
        {
            return ("SafeArray{"+cElements.ToString()+"}");
        }

        /// <summary>
        /// Writes the 24-byte header into a new HGlobal block, which the caller must free. The
        /// block shares pvData, so it stays valid only until Dispose or the next Data set.
        /// </summary>
        public IntPtr ToHLocal()
        {
            IntPtr safe = ComMarshal.AllocHGlobal(24);
            Marshal.WriteInt16(safe, 0, cDims);
            Marshal.WriteInt16(safe, 2, fFeatures);
            Marshal.WriteInt16(safe, 4, cbElements);
            Marshal.WriteInt16(safe, 6, cLocks);
            Marshal.WriteInt32(safe, 8, handle);
            Marshal.WriteInt32(safe, 12, pvData);
            Marshal.WriteInt32(safe, 16, cElements);
            Marshal.WriteInt32(safe, 20, lBound);
            return safe;
        }

        #region IDisposable Members

        /// <summary>
        /// Frees the data buffer and zeroes pvData, so a second call does nothing.
        /// </summary>
        public void Dispose()
        {
            if (pvData != IntPtr.Zero)
            {
                ComMarshal.FreeHGlobal(pvData);
                pvData = 0;
            }
            GC.SuppressFinalize(true);
        }

        #endregion
    }
}
