// Stand-in for System.Management (WMI), which Mono does not implement: compiled into TorviTec on
// Linux only. It answers "SELECT * FROM Win32_PnPEntity" from the device registry, as Windows
// does: one entry per device instance under SYSTEM\CurrentControlSet\Enum.
using System.Collections.Generic;
using Microsoft.Win32;

namespace System.Management
{
    public class ManagementObject
    {
        readonly Dictionary<string, object> properties = new Dictionary<string, object>();

        public object this[string propertyName]
        {
            // Reading a property name that was never set gives null in this stub, unlike
            // System.Management, which throws a ManagementException for an unknown property.
            get { return properties.ContainsKey(propertyName) ? properties[propertyName] : null; }
            set { properties[propertyName] = value; }
        }
    }

    public class ManagementObjectSearcher
    {
        readonly string query;

        public ManagementObjectSearcher(string queryString)
        {
            query = queryString;
        }

        public IEnumerable<ManagementObject> Get()
        {
            // Any query other than this exact one throws NotSupportedException in this stub, while
            // real WMI runs any valid WQL query.
            if (!query.Trim().Equals("SELECT * FROM Win32_PnPEntity", StringComparison.OrdinalIgnoreCase))
                throw new NotSupportedException(query);
            var devices = new List<ManagementObject>();
            using (RegistryKey enumKey = Registry.LocalMachine.OpenSubKey(@"SYSTEM\CurrentControlSet\Enum"))
            {
                foreach (string enumerator in enumKey.GetSubKeyNames())
                    using (RegistryKey enumeratorKey = enumKey.OpenSubKey(enumerator))
                        foreach (string device in enumeratorKey.GetSubKeyNames())
                            using (RegistryKey deviceKey = enumeratorKey.OpenSubKey(device))
                                foreach (string instance in deviceKey.GetSubKeyNames())
                                    using (RegistryKey instanceKey = deviceKey.OpenSubKey(instance))
                                    {
                                        var entry = new ManagementObject();
                                        entry["Name"] = instanceKey.GetValue("FriendlyName") ?? instanceKey.GetValue("DeviceDesc");
                                        entry["ClassGuid"] = instanceKey.GetValue("ClassGUID");
                                        entry["DeviceID"] = (enumerator + @"\" + device + @"\" + instance).ToUpperInvariant();
                                        devices.Add(entry);
                                    }
            }
            return devices;
        }
    }
}
