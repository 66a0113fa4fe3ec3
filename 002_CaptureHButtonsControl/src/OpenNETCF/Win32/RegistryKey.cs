namespace OpenNETCF.Win32
{
    /// <summary>
    /// A key of the registry, read through the framework's own registry (Microsoft.Win32).
    /// </summary>
    public sealed class RegistryKey
    {
        private Microsoft.Win32.RegistryKey key;

        /// <summary>
        /// The root handle picks the root key: RootKeys and Microsoft.Win32.RegistryHive share their
        /// values.
        /// </summary>
        internal RegistryKey(uint handle, string name, bool writable, bool isRoot)
        {
            key = Microsoft.Win32.RegistryKey.OpenBaseKey((Microsoft.Win32.RegistryHive)handle, Microsoft.Win32.RegistryView.Default);
        }

        private RegistryKey(Microsoft.Win32.RegistryKey key)
        {
            this.key = key;
        }

        /// <summary>
        /// Returns null where the subkey does not exist.
        /// </summary>
        public RegistryKey OpenSubKey(string name, bool writable)
        {
            Microsoft.Win32.RegistryKey subKey = key.OpenSubKey(name, writable);
            if (subKey == null)
            {
                return null;
            }
            return new RegistryKey(subKey);
        }

        public string[] GetSubKeyNames()
        {
            return key.GetSubKeyNames();
        }

        public int SubKeyCount
        {
            get { return key.SubKeyCount; }
        }

        public void Close()
        {
            key.Close();
        }
    }
}
