// Stand-in for System.Management (WMI), which is Windows-only: Mono's throws NotImplementedException.
// It answers ManagementClass("Win32_NetworkAdapterConfiguration").GetInstances() with one object per
// network interface of this machine, loopback included, holding the items AKNIC reads: Description,
// MACAddress, IPAddress, IPSubnet (masks in the same order; the prefix length for IPv6) and IPEnabled.
// Any other class has no instances.
using System.Collections;
using System.Collections.Generic;
using System.IO;
using System.Linq;
using System.Net;
using System.Net.NetworkInformation;
using System.Net.Sockets;

namespace System.Management
{
    public class ManagementClass
    {
        private readonly string path;

        public ManagementClass(string path)
        {
            this.path = path;
        }

        public ManagementObjectCollection GetInstances()
        {
            var list = new List<ManagementObject>();
            if (path == "Win32_NetworkAdapterConfiguration")
            {
                foreach (var ni in NetworkInterface.GetAllNetworkInterfaces())
                {
                    list.Add(Configuration(ni));
                }
            }
            return new ManagementObjectCollection(list);
        }

        private static ManagementObject Configuration(NetworkInterface ni)
        {
            var ips = new List<string>();
            var masks = new List<string>();
            foreach (var ua in ni.GetIPProperties().UnicastAddresses)
            {
                var ip = new IPAddress(ua.Address.GetAddressBytes());
                ips.Add(ip.ToString());
                masks.Add(ip.AddressFamily == AddressFamily.InterNetwork ? ua.IPv4Mask.ToString() : PrefixLength(ip));
            }
            byte[] mac = ni.GetPhysicalAddress().GetAddressBytes();
            var mo = new ManagementObject();
            mo.Items["Description"] = ni.Description;
            mo.Items["MACAddress"] = string.Join(":", (mac.Length == 0 ? new byte[6] : mac).Select(b => b.ToString("X2")));
            mo.Items["IPAddress"] = ips.Count == 0 ? null : ips.ToArray();
            mo.Items["IPSubnet"] = ips.Count == 0 ? null : masks.ToArray();
            mo.Items["IPEnabled"] = ips.Count > 0;
            return mo;
        }

        // Mono has no UnicastIPAddressInformation.PrefixLength; Linux lists it in /proc/net/if_inet6.
        private static string PrefixLength(IPAddress ip)
        {
            string hex = string.Concat(ip.GetAddressBytes().Select(b => b.ToString("x2")));
            foreach (string line in File.ReadAllLines("/proc/net/if_inet6"))
            {
                string[] f = line.Split(new[] { ' ' }, StringSplitOptions.RemoveEmptyEntries);
                if (f[0] == hex)
                {
                    return Convert.ToInt32(f[2], 16).ToString();
                }
            }
            return "";
        }
    }

    /// <summary>
    /// Unlike the System.Management class, which also has Count, CopyTo and Dispose, this
    /// collection can only be enumerated.
    /// </summary>
    public class ManagementObjectCollection : IEnumerable
    {
        private readonly List<ManagementObject> list;

        internal ManagementObjectCollection(List<ManagementObject> list)
        {
            this.list = list;
        }

        public IEnumerator GetEnumerator()
        {
            return list.GetEnumerator();
        }
    }

    public class ManagementObject
    {
        internal readonly Dictionary<string, object> Items = new Dictionary<string, object>();

        public object this[string propertyName]
        {
            // A property name with no entry throws KeyNotFoundException here, where
            // System.Management throws ManagementException.
            get { return Items[propertyName]; }
        }
    }
}
