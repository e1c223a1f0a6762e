/*
 * Extends WebClient so every request it creates gets a connect timeout and a read/write timeout
 * taken from a value in seconds.
 */
namespace ST.Common.ToolsHelper
{
    using System;
    using System.Net;
    using System.Runtime.CompilerServices;

    public class WebClientEx : WebClient
    {
        private int _timeOut = 6;

        public WebClientEx(int timeOut)
        {
            this.Timeout = timeOut;
        }

        protected override WebRequest GetWebRequest(Uri address)
        {
            HttpWebRequest request = (HttpWebRequest) base.GetWebRequest(address);
            // Seconds become milliseconds here, so 30 becomes 30000; the cast above requires an
            // HTTP or HTTPS address.
            request.Timeout = 0x3e8 * this.Timeout;
            request.ReadWriteTimeout = 0x3e8 * this.Timeout;
            return request;
        }

        public int Timeout
        {
            get
            {
                return this._timeOut;
            }
            set
            {
                // A value of zero or below falls back to 6, so for example 0 or -5 both give 6
                // seconds.
                this._timeOut = (value > 0) ? value : 6;
            }
        }
    }
}
