/*
 * Exposes four registry roots as shared RegistryKey instances. Each is built from its predefined
 * handle in RootKeys and a display name that starts with a backslash.
 */
namespace OpenNETCF.Win32
{
    /// <summary>
    /// Root keys of the registry.
    /// </summary>
    public sealed class Registry
    {
        // Root keys
        public static readonly RegistryKey LocalMachine = new RegistryKey((uint)RootKeys.LocalMachine, "\\HKEY_LOCAL_MACHINE", true, true);

        public static readonly RegistryKey CurrentUser = new RegistryKey((uint)RootKeys.CurrentUser, "\\HKEY_CURRENT_USER", true, true);

        public static readonly RegistryKey ClassesRoot = new RegistryKey((uint)RootKeys.ClassesRoot, "\\HKEY_CLASSES_ROOT", true, true);

        public static readonly RegistryKey Users = new RegistryKey((uint)RootKeys.Users, "\\HKEY_USERS", true, true);

    }
}
