/*
 * Finds the current time by querying several time sources at once and taking whichever answers
 * first. GetServers builds the source list from two fixed defaults, the Windows time service
 * registry settings and, when UseDnsServers is set, the IPv4 DNS servers of every network
 * interface. InvokeInternal starts one HTTP HEAD or NTP UDP query per source on the thread pool
 * and ends with the first one to finish. GetDateTime waits for that with dispatcher pumping, then
 * returns the time, falls back to the PC clock or rethrows. The two public flags are the only
 * per-instance state and are read on every call.
 */
using System;
using System.Collections.Generic;
using System.Linq;
using System.Net;
using System.Net.Http;
using System.Net.NetworkInformation;
using System.Net.Sockets;
using System.Runtime.InteropServices;
using System.Threading.Tasks;
using Microsoft.Win32;
using Sage.Ntp.Time.Interfaces;

namespace Sage.Ntp.Time
{
    [ClassInterface(ClassInterfaceType.AutoDual)]
    [ComDefaultInterface(typeof(IInternetTime))]
    [Guid("C581605E-AE0D-49DF-95AA-2FC5B6ED5219")]
    [ComVisible(true)]
    public class InternetTime : IInternetTime
    {
        /// <summary>
        /// Private field to store the UsePcTimeOnFailure property.
        /// </summary>
        private bool _usePcTimeOnFailure;

        /// <summary>
        /// Private field to store the UseDnsServers property.
        /// </summary>
        private bool _useDnsServers;

        /// <summary>
        /// Constant for the U.S. government time.
        /// </summary>
        internal static string GovernmentTime = "http://www.time.gov";

        /// <summary>
        /// Constant for the Windows time.
        /// </summary>
        internal static string WindowsTime = "time.windows.com";

        /// <summary>
        /// Constant to set the maximum send and receive time-out period.
        /// </summary>
        private const int MaxSendReceive = 60000;

        /// <summary>
        /// Figures out if this is a Domain-connected machine that can be synced with the Domain server.
        /// </summary>
        /// <returns>Returns true if this PC is a Domain-joined machine that can be synced with the Domain server.</returns>
        private static bool CanUseDnsServers()
        {
            // Any exception raised while opening or reading the key makes this return true, so DNS
            // servers are added on that path.
            try
            {
                using (RegistryKey registryKey = Registry.LocalMachine.OpenSubKey(@"SYSTEM\CurrentControlSet\services\W32Time\Parameters"))
                {
                    if (registryKey != null)
                    {
                        string type = registryKey.GetValue("Type", string.Empty) as string;
                        // Only an exact, case-sensitive "NT5DS" returns true; an empty or missing
                        // value, or any other type, gives false.
                        return !string.IsNullOrEmpty(type) && type.Equals("NT5DS", StringComparison.Ordinal);
                    }
                }
            }
            catch (Exception)
            {
                return true;
            }
            // Reached only when the key itself does not exist.
            return false;
        }

        /// <summary>
        /// Retrieves the list of external NTP servers.
        /// </summary>
        /// <returns>Returns the list of external NTP servers.</returns>
        private static IEnumerable<string> GetExternalNtp()
        {
            // The two defaults always come first and stay even when the registry can't be read, so
            // the list is never empty.
            List<string> addresses = new List<string> { GovernmentTime, WindowsTime };
            try
            {
                using (RegistryKey registryKey = Registry.LocalMachine.OpenSubKey(@"SYSTEM\CurrentControlSet\services\W32Time\Parameters"))
                {
                    if (registryKey == null)
                    {
                        return addresses;
                    }
                    // A missing NtpServer value falls back to the Windows default, which the
                    // Contains check below then skips as already present.
                    var values = registryKey.GetValue("NtpServer", WindowsTime) as string;
                    if (string.IsNullOrEmpty(values))
                    {
                        return addresses;
                    }
                    // The value holds space-separated entries, each a host optionally followed by
                    // a comma and more text; only the host part is kept. Example: "HostA,flag
                    // hostb" yields "hosta" and "hostb", appended after the defaults. An entry
                    // made only of commas splits into no parts and is dropped.
                    var entries = values.Split(new[] { ' ' }, StringSplitOptions.RemoveEmptyEntries);
                    foreach (string[] valueAddress in
                        from entry in entries
                        select entry.Split(new[] { ',' }, StringSplitOptions.RemoveEmptyEntries)
                            into parts
                            where parts.Length != 0
                            select parts)
                    {
                        // Lowercasing makes the duplicate check ignore case, so "HOSTA" and
                        // "hosta" are added once.
                        string address = valueAddress[0].ToLower();
                        if (!addresses.Contains(address))
                        {
                            addresses.Add(address);
                        }
                    }

                    return addresses;
                }
            }
            catch (Exception)
            {
                // A failure partway through still returns the defaults plus any entries added
                // before it.
                return addresses;
            }
        }

        /// <summary>
        /// Retrieves the list of servers to check for NTP.
        /// </summary>
        /// <returns>Returns the list of servers to check for NTP.</returns>
        private IEnumerable<string> GetServers()
        {
            // The order is defaults, then registry entries, then DNS addresses.
            List<string> addresses = new List<string>(GetExternalNtp());

            // The flag is read at each call, so changing it through COM after construction takes
            // effect on the next query.
            if (!_useDnsServers)
            {
                return addresses;
            }

            NetworkInterface[] interfaces = NetworkInterface.GetAllNetworkInterfaces();
            foreach (NetworkInterface networkInterface in interfaces)
            {
                IPInterfaceProperties properties = networkInterface.GetIPProperties();
                IPAddressCollection dnses = properties.DnsAddresses;
                if (dnses.Count > 0)
                {
                    // Only IPv4 DNS addresses are used.
                    IEnumerable<string> servers = from dns in dnses
                                                  where dns.AddressFamily.Equals(AddressFamily.InterNetwork)
                                                  select dns.ToString();

                    // An address shared by several interfaces, or already in the list, is added
                    // once; addresses are compared as text.
                    foreach (string address in from address in servers
                                               where !addresses.Contains(address)
                                               select address)
                    {
                        addresses.Add(address);
                    }
                }
            }

            return addresses;
        }

        /// <summary>
        /// Queries every server in parallel and returns a task whose result comes from whichever
        /// query finishes first, whether it succeeded or failed. The timeout is in milliseconds; a
        /// negative value sets no overall limit.
        /// </summary>
        private static Task<DateTime> InvokeInternal(IEnumerable<string> servers, int timeout)
        {
            return Task.Run(() =>
            {
                // The token source bounds the whole wait: with timeout 5000 it cancels after 5 s,
                // with 0 it is cancelled at once, and with a negative timeout it never cancels on
                // its own.
                var cancel = timeout >= 0 ? new System.Threading.CancellationTokenSource(timeout) : new System.Threading.CancellationTokenSource();
                var tasks = new List<Task<DateTime>>();
                // Sockets are collected so the finally block can close the ones still waiting for
                // a reply.
                var sockets = new List<Socket>();

                foreach (string server in servers)
                {
                    if (server.StartsWith("http://", StringComparison.OrdinalIgnoreCase))
                    {
                        tasks.Add(Task.Run(async () =>
                        {
                            using (var client = new HttpClient())
                            {
                                // A HEAD request is enough because only the response's Date
                                // header, with one-second resolution, is used.
                                var request = new HttpRequestMessage(HttpMethod.Head, server);
                                HttpResponseMessage response = await client.SendAsync(request, cancel.Token);
                                if (!response.Headers.Date.HasValue)
                                {
                                    throw new ApplicationException("Failed to get Date value from server.");
                                }
                                // UtcDateTime gives a DateTime of Kind Utc, so the later local
                                // conversion is exact.
                                return response.Headers.Date.Value.UtcDateTime;
                            }
                        }, cancel.Token));
                    }
                    else
                    {
                        // Host names are resolved synchronously here, so a slow lookup delays
                        // starting the remaining queries and is not bound by the timeout. An
                        // address is taken as it is, without a reverse lookup, and a server that
                        // cannot be resolved is skipped so the others are still queried.
                        IPAddress[] addresses;
                        try
                        {
                            addresses = Dns.GetHostAddresses(server);
                        }
                        catch (SocketException)
                        {
                            continue;
                        }
                        if (addresses.Length >= 1)
                        {
                            // Only the first resolved address is queried, on the standard NTP port
                            // 123.
                            IPEndPoint ipEndPoint = new IPEndPoint(addresses[0], 123);

                            var socket = new Socket(ipEndPoint.AddressFamily, SocketType.Dgram, ProtocolType.Udp);
                            sockets.Add(socket);

                            tasks.Add(Task.Run(() =>
                            {
                                // The 48-byte buffer is a bare NTP packet whose first byte 0x1B
                                // sets leap indicator 0, version 3 and client mode 3; the same
                                // buffer then receives the reply.
                                byte[] sendReceiveBuffer = new byte[48];
                                sendReceiveBuffer[0] = 0x1B;
                                // Send and receive each wait up to timeout milliseconds, or 60
                                // seconds when timeout is negative; a timeout of 0 leaves the
                                // socket waits unlimited, so only the overall token ends that
                                // case.
                                socket.ReceiveTimeout = socket.SendTimeout = timeout < 0 ? MaxSendReceive : timeout;
                                socket.Connect(ipEndPoint);
                                socket.Send(sendReceiveBuffer);
                                socket.Receive(sendReceiveBuffer);
                                socket.Close();
                                // Bytes 40 to 47 hold the server's transmit timestamp in network
                                // byte order: 32 bits of whole seconds since the NTP epoch built
                                // below, then 32 bits of binary fraction.
                                ulong seconds = ((ulong)sendReceiveBuffer[40] << 24 | (ulong)sendReceiveBuffer[41] << 16 | (ulong)sendReceiveBuffer[42] << 8 | (ulong)sendReceiveBuffer[43]);
                                ulong fraction = ((ulong)sendReceiveBuffer[44] << 24 | (ulong)sendReceiveBuffer[45] << 16 | (ulong)sendReceiveBuffer[46] << 8 | (ulong)sendReceiveBuffer[47]);
                                // The fraction counts units of 1/2^32 second. Example: seconds
                                // 3,900,000,000 and fraction 0x80000000 give 3,900,000,000,000 +
                                // 500 ms. fraction * 1000 cannot overflow because fraction is
                                // below 2^32.
                                ulong miliseconds = (seconds * 1000) + ((fraction * 1000) / 0x100000000L);
                                // This DateTime has Kind Unspecified, which ToLocalTime treats as
                                // UTC.
                                var dateTime = new DateTime(1900, 1, 1);
                                dateTime = dateTime.AddMilliseconds((long)miliseconds);
                                return dateTime;
                            }, cancel.Token));
                        }
                    }
                }
                try
                {
                    // WaitAny returns the index of the first query to finish, success or failure;
                    // if the token fires first it throws OperationCanceledException instead,
                    // faulting the returned task.
                    int first = Task.WaitAny(tasks.ToArray(), cancel.Token);
                    var task = tasks[first];
                    if (task.IsFaulted)
                    {
                        if (task.Exception == null)
                        {
                            throw new ApplicationException("Unknown exception in InvokeInternal.");
                        }
                        // Unwrapping the AggregateException lets callers see the query's own
                        // exception, for example a SocketException when a receive times out.
                        throw task.Exception.InnerException ?? task.Exception;
                    }
                    return task.Result;
                }
                finally
                {
                    // Closing every socket makes still-pending Receive calls in slower queries end
                    // with an exception instead of blocking until their own timeout; errors from
                    // closing are ignored so every socket gets its turn.
                    foreach (Socket s in sockets)
                    {
                        try { s.Close(); } catch { }
                    }
                }
            });
        }

        /// <summary>
        /// Constructor for the InternetTime class.
        /// </summary>
        public InternetTime()
        {
            // The default comes from the registry through the property; COM clients can override
            // it before querying.
            UseDnsServers = CanUseDnsServers();
        }

        [ComVisible(true)]
        public DateTime GetDateTime(int timeout)
        {
            IEnumerable<string> servers = GetServers();

            Task<DateTime> task = InvokeInternal(servers, timeout);
            // Waits by running a nested dispatcher frame on the calling thread, so messages keep
            // being processed until the query task completes in any state.
            task.WaitWithPumping();
            if (!task.IsFaulted)
            {
                return task.Result;
            }
            // With the fallback on, any failure, including the overall timeout, returns the PC
            // clock in UTC instead of throwing.
            if (_usePcTimeOnFailure)
            {
                return DateTime.UtcNow;
            }
            if (task.Exception == null)
            {
                throw new ApplicationException("Unknown exception in GetDateTime.");
            }
            // Without the fallback the underlying error is rethrown, unwrapped from the
            // AggregateException when it has an inner exception.
            throw task.Exception.InnerException ?? task.Exception;
        }

        [ComVisible(true)]
        public DateTime GetLocalDateTime(int timeout)
        {
            // ToLocalTime converts both the Utc results and the Unspecified NTP result as UTC, so
            // every source shifts by the same local offset.
            return GetDateTime(timeout).ToLocalTime();
        }

        [ComVisible(true)]
        public string GetDateString(string format, bool localTime, int timeout)
        {
            // Both branches format with DateTime.ToString, so a null or empty format gives the
            // current culture's general pattern.
            if (!localTime)
            {
                DateTime utc = GetDateTime(timeout);
                return utc.ToString(format);
            }
            return GetLocalDateTime(timeout).ToString(format);
        }

        [ComVisible(true)]
        public bool UsePcTimeOnFailure
        {
            get { return _usePcTimeOnFailure; }
            set { _usePcTimeOnFailure = value; }
        }

        [ComVisible(true)]
        public bool UseDnsServers
        {
            get { return _useDnsServers; }
            set { _useDnsServers = value; }
        }
    }
}
