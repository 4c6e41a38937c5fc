/*
 * Exposes four predefined registry roots as shared RegistryKey instances built from the standard
 * Win32 predefined handle values, 0x80000000 for HKEY_CLASSES_ROOT up to 0x80000003 for
 * HKEY_USERS, each paired with its root name. The private constructor keeps the class from being
 * instantiated.
 */
using System.Security.Permissions;
using Microsoft.Win32;

namespace InTheHand.Win32
{
    public sealed class Registry
    {
        private Registry()
        {
        }

        public static readonly RegistryKey LocalMachine = new
            RegistryKey(0x80000002u, @"\HKEY_LOCAL_MACHINE", true, true);

        public static readonly RegistryKey CurrentUser = new
            RegistryKey(0x80000001u, @"\HKEY_CURRENT_USER", true, true);

        public static readonly RegistryKey ClassesRoot = new
            RegistryKey(0x80000000u, @"\HKEY_CLASSES_ROOT", true, true);

        public static readonly RegistryKey Users = new
            RegistryKey(0x80000003u, @"\HKEY_USERS", true, true);
    }
}
