namespace OpenNETCF.Win32
{
    /// <summary>
    /// Predefined root handles, counting up from 0x80000000, passed as uint to RegistryKey.
    /// </summary>
    internal enum RootKeys : uint
    {
        ClassesRoot = (uint)0x80000000,
        CurrentUser = (uint)0x80000001,
        LocalMachine = (uint)0x80000002,
        Users = (uint)0x80000003
    }

}
