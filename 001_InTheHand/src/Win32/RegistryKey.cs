namespace InTheHand.Win32
{
    /// <summary>
    /// A registry key as Registry describes its root keys: the key's handle and name. Nothing here
    /// opens, reads or writes the registry.
    /// </summary>
    public sealed class RegistryKey
    {
        private uint mHandle;
        private string mName;

        /// <summary>
        /// Registry passes true for both flags on every root key; they are taken and not kept,
        /// because nothing reads them.
        /// </summary>
        internal RegistryKey(uint handle, string name, bool writable, bool systemKey)
        {
            mHandle = handle;
            mName = name;
        }

        public uint Handle
        {
            get { return mHandle; }
        }

        public string Name
        {
            get { return mName; }
        }

        public override string ToString()
        {
            return mName;
        }
    }
}
