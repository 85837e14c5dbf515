using System;
using System.Net;

namespace BrareNex.Common.Extensions
{
    public static class Utils
    {
        /// <summary>
        /// A WebClient whose requests go relative to Url (as a folder), with the credentials given and, for FTP,
        /// with SSL (explicit FTPS).
        /// </summary>
        public static WebClient NewFtpsWebClient(string Url, string Username, string Password) =>
            new FtpsWebClient { BaseAddress = Url.Trim().EndsWithAdd("/"), Credentials = new NetworkCredential(Username, Password) };

        private class FtpsWebClient : WebClient
        {
            protected override WebRequest GetWebRequest(Uri address)
            {
                WebRequest request = base.GetWebRequest(address);
                if (request is FtpWebRequest ftp) ftp.EnableSsl = true;
                return request;
            }
        }
    }
}
