using System;
using System.Net;
using System.Net.NetworkInformation;
using System.Net.Sockets;
using System.Threading.Tasks;

namespace bradavel.foundation.network
{
    public class clsNetwork
    {
        /// <summary>
        /// Host that is asked whether the internet can be reached.
        /// </summary>
        private const string private_CheckHost = "www.google.com";

        /// <summary>
        /// Milliseconds each step (name lookup, connect) may take.
        /// </summary>
        private const int private_CheckTimeout = 2000;

        /// <summary>
        /// True when a network is up, the name of private_CheckHost resolves and a connection to its
        /// port 80 opens, each within private_CheckTimeout milliseconds.
        /// </summary>
        public static bool HasInternetConnection()
        {
            try
            {
                if (!NetworkInterface.GetIsNetworkAvailable())
                {
                    return false;
                }

                Task<IPAddress[]> _Lookup = Dns.GetHostAddressesAsync(private_CheckHost);
                if (!_Lookup.Wait(private_CheckTimeout) || _Lookup.Result.Length == 0)
                {
                    return false;
                }

                using (TcpClient _TcpClient = new TcpClient(_Lookup.Result[0].AddressFamily))
                {
                    Task _Connect = _TcpClient.ConnectAsync(_Lookup.Result[0], 80);
                    return _Connect.Wait(private_CheckTimeout) && _TcpClient.Connected;
                }
            }
            catch (Exception)
            {
                return false;
            }
        }
    }
}
