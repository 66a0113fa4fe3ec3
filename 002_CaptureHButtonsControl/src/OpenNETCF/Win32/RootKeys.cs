namespace OpenNETCF.Win32
{
    /// <summary>
    /// Predefined Win32 root key handles, cast to uint when the roots are built.
    /// </summary>
    internal enum RootKeys : uint
    {
        ClassesRoot = 0x80000000,
        CurrentUser = 0x80000001,
        LocalMachine = 0x80000002,
        Users = 0x80000003
    }

}
